<%@ Page Language="C#" Inherits="AppBase.Galvanix.Roles" %>
<!DOCTYPE html>
<html>
<head>
  <meta charset="utf-8" />
  <title>角色管理</title>
</head>
<body>
  <h1>角色管理</h1>
  <p class="state"><%= Sucess ? "保存成功。" : "" %></p>
  <form method="post" action="Roles.aspx">
    <input type="hidden" name="act" value="true" />
    <input type="hidden" name="Id" value="<%= roles.Id %>" />
    <p><label>名称 <input type="text" name="Name" value="<%= HttpUtility.HtmlAttributeEncode(roles.Name) %>" /></label></p>
    <p><label>说明 <input type="text" name="Description" value="<%= HttpUtility.HtmlAttributeEncode(roles.Description) %>" /></label></p>
    <p><label>菜单 <input type="text" name="Menu" value="<%= HttpUtility.HtmlAttributeEncode(string.Join(",", MenuList.ToArray()).Trim(',')) %>" /></label></p>
    <p><input type="submit" value="保存" /></p>
  </form>
  <h2>角色成员</h2>
  <form method="post" action="Roles.aspx">
    <input type="hidden" name="actrolse" value="true" />
    <p><label>角色 <select name="rolseid">
<% foreach (var r in roleslist) { %>      <option value="<%= r.Id %>"><%= HttpUtility.HtmlEncode(r.Name) %></option>
<% } %>    </select></label></p>
    <p><label>成员标识 <input type="text" name="Uid" /></label></p>
    <p><input type="submit" value="设置" /></p>
  </form>
  <table id="list">
    <tr><th>标识</th><th>名称</th><th>说明</th><th>菜单</th><th>操作</th></tr>
<% foreach (var r in roleslist) { %>
    <tr><td><%= r.Id %></td><td><%= HttpUtility.HtmlEncode(r.Name) %></td><td><%= HttpUtility.HtmlEncode(r.Description) %></td><td><%= r.Menu %></td>
      <td><a href="Roles.aspx?id=<%= r.Id %>">编辑</a> <a href="Roles.aspx?rolesid=<%= r.Id %>">删除</a></td></tr>
<% } %>
  </table>
</body>
</html>
