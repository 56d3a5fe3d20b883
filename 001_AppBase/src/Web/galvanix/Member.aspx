<%@ Page Language="C#" Inherits="AppBase.Galvanix.Member" %>
<!DOCTYPE html>
<html>
<head>
  <meta charset="utf-8" />
  <title>人员列表</title>
</head>
<body>
  <h1>人员列表</h1>
  <p class="path"><%= GetPath("<a href=\"Member.aspx?dpid={0}\">{1}</a>", " &gt; ") %></p>
  <p class="state"><%= Sucess ? "保存成功。" : "" %><%= Del == "t" ? "删除成功。" : Del == "f" ? "删除失败。" : "" %></p>
  <form method="post" action="Member.aspx?dpid=<%= deptmentid %>">
    <input type="hidden" name="act" value="true" />
    <input type="hidden" name="Id" value="<%= memberinfo.Id %>" />
    <p><label>帐号 <input type="text" name="Account" value="<%= HttpUtility.HtmlAttributeEncode(memberinfo.Account) %>" /></label></p>
    <p><label>密码 <input type="password" name="PassKey" /></label> <label><input type="checkbox" name="ChangePassword" value="true" /> 修改密码</label></p>
    <p><label>姓名 <input type="text" name="Name" value="<%= HttpUtility.HtmlAttributeEncode(memberinfo.Name) %>" /></label></p>
    <p><label>邮箱 <input type="text" name="Email" value="<%= HttpUtility.HtmlAttributeEncode(memberinfo.Email) %>" /></label></p>
    <p><label>手机 <input type="text" name="Mobile" value="<%= HttpUtility.HtmlAttributeEncode(memberinfo.Mobile) %>" /></label></p>
    <p><label>部门 <input type="text" name="Department" value="<%= memberinfo.Id > 0 ? memberinfo.Department : deptinfo.Id %>" /></label> <%= membdept == null ? "" : HttpUtility.HtmlEncode(membdept.Name) %></p>
    <p><label>角色 <select name="Rolse"><option value="0">无</option>
<% foreach (var r in roleslist) { %>      <option value="<%= r.Id %>"<%= r.Id == memberinfo.Rolse ? " selected=\"selected\"" : "" %>><%= HttpUtility.HtmlEncode(r.Name) %></option>
<% } %>    </select></label></p>
    <p><label>管理菜单 <input type="text" name="MgmtMenu" value="<%= HttpUtility.HtmlAttributeEncode(memberinfo.MgmtMenu.Trim(',')) %>" /></label></p>
    <p><input type="submit" value="保存" /></p>
  </form>
  <ul id="depts">
<% foreach (var d in deptlist) { %>    <li><a href="Member.aspx?dpid=<%= d.Id %>"><%= HttpUtility.HtmlEncode(d.Name) %></a><%= IsChild(d.Id) ? " +" : "" %></li>
<% } %>  </ul>
  <table id="list">
    <tr><th>标识</th><th>帐号</th><th>姓名</th><th>手机</th><th>操作</th></tr>
<% foreach (var m in memberlist) { %>
    <tr><td><%= m.Id %></td><td><%= HttpUtility.HtmlEncode(m.Account) %></td><td><%= HttpUtility.HtmlEncode(m.Name) %></td><td><%= HttpUtility.HtmlEncode(m.Mobile) %></td>
      <td><a href="Member.aspx?id=<%= m.Id %>&amp;dpid=<%= deptmentid %>">编辑</a> <a href="Member.aspx?memberid=<%= m.Id %>&amp;dpid=<%= deptmentid %>">删除</a></td></tr>
<% } %>
  </table>
</body>
</html>
