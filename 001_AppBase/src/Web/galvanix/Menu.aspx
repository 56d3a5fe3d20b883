<%@ Page Language="C#" Inherits="AppBase.Galvanix.Menu" %>
<!DOCTYPE html>
<html>
<head>
  <meta charset="utf-8" />
  <title>后台菜单</title>
</head>
<body>
  <h1>后台菜单</h1>
  <p class="state"><%= Sucess ? "保存成功。" : "" %></p>
  <form method="post" action="Menu.aspx">
    <input type="hidden" name="act" value="true" />
    <input type="hidden" name="Id" value="<%= menuinfo.Id %>" />
    <p><label>名称 <input type="text" name="Name" value="<%= HttpUtility.HtmlAttributeEncode(menuinfo.Name) %>" /></label></p>
    <p><label>标题 <input type="text" name="Title" value="<%= HttpUtility.HtmlAttributeEncode(menuinfo.Title) %>" /></label></p>
    <p><label>地址 <input type="text" name="Href" value="<%= HttpUtility.HtmlAttributeEncode(menuinfo.Href) %>" /></label></p>
    <p><label>打开方式 <input type="text" name="Entity" value="<%= (byte)menuinfo.Entity %>" /></label></p>
    <p><label>宽 <input type="text" name="Width" value="<%= menuinfo.Width %>" /></label> <label>高 <input type="text" name="Height" value="<%= menuinfo.Height %>" /></label></p>
    <p><label>上级菜单 <input type="text" name="Pid" value="<%= Pid == -1 ? menuinfo.ParentId : Pid %>" /></label></p>
    <p><input type="submit" value="保存" /></p>
  </form>
  <table id="list">
    <tr><th>标识</th><th>名称</th><th>标题</th><th>地址</th><th>显示</th></tr>
<% foreach (var m in data) { %>
    <tr><td><%= m.Id %></td><td><a href="Menu.aspx?id=<%= m.Id %>"><%= HttpUtility.HtmlEncode(m.Name) %></a></td><td><%= HttpUtility.HtmlEncode(m.Title) %></td><td><%= HttpUtility.HtmlEncode(m.Href) %></td><td><%= m.Show %></td></tr>
<% } %>
  </table>
</body>
</html>
