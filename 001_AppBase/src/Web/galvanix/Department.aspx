<%@ Page Language="C#" Inherits="AppBase.Galvanix.Department" %>
<!DOCTYPE html>
<html>
<head>
  <meta charset="utf-8" />
  <title>部门管理</title>
</head>
<body>
  <h1>部门管理</h1>
  <p class="path"><%= GetPath("<a href=\"Department.aspx?dpid={0}\">{1}</a>", " &gt; ") %></p>
  <p class="state"><%= Sucess ? "保存成功。" : "" %></p>
  <form method="post" action="Department.aspx?dpid=<%= deptmentid %>">
    <input type="hidden" name="act" value="true" />
    <input type="hidden" name="Id" value="<%= dept.Id %>" />
    <p><label>名称 <input type="text" name="Name" value="<%= HttpUtility.HtmlAttributeEncode(dept.Name) %>" /></label></p>
    <p><label>简介 <input type="text" name="Description" value="<%= HttpUtility.HtmlAttributeEncode(dept.Description) %>" /></label></p>
    <p><label>上级部门 <select name="ParentId"><option value="0">顶级部门</option><%= (IsMaster ? GetDeptOption(0) : GetAllDeptOption(memberdept.Id)).Replace("value=\"" + dept.ParentId + "\">", "value=\"" + dept.ParentId + "\" selected=\"selected\">") %></select></label></p>
    <p><label>登录页 <input type="text" name="loginpage" value="<%= HttpUtility.HtmlAttributeEncode(dept.LoginPage) %>" /></label></p>
    <p><input type="submit" value="保存" /></p>
  </form>
  <table id="list">
    <tr><th>标识</th><th>名称</th><th>简介</th><th>操作</th></tr>
<% foreach (var d in deptlist.list) { %>
    <tr><td><%= d.Id %></td><td><%= IsChild(d.Id) ? "<a href=\"Department.aspx?dpid=" + d.Id + "\">" + HttpUtility.HtmlEncode(d.Name) + "</a>" : HttpUtility.HtmlEncode(d.Name) %></td><td><%= HttpUtility.HtmlEncode(d.Description) %></td>
      <td><a href="Department.aspx?id=<%= d.Id %>&amp;dpid=<%= deptmentid %>">编辑</a> <a href="Department.aspx?delid=<%= d.Id %>&amp;dpid=<%= deptmentid %>">删除</a></td></tr>
<% } %>
  </table>
</body>
</html>
