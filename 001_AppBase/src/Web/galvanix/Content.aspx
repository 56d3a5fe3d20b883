<%@ Page Language="C#" Inherits="AppBase.Galvanix.Content" %>
<%@ Import Namespace="AppBase.Accessor" %>
<!DOCTYPE html>
<html>
<head>
  <meta charset="utf-8" />
  <title><%= SetInfo.sitename %></title>
</head>
<body>
  <h1><%= SetInfo.sitename %></h1>
  <p>欢迎，<b id="member"><%= member.Name %></b>（<%= member.Account %>，<%= HttpUtility.HtmlEncode(GetDeptName(member.Department)) %>）
    <a href="ChangePassWord.aspx">修改密码</a> <a href="Logout.aspx">注销</a></p>
  <ul id="menu">
<% foreach (var m in MenuAccessor.GetMenuList(0).Values) { if (!CheckMenu(m.Id)) continue; %>
    <li><a href="<%= m.Href %>"><%= m.Title %></a></li>
<% } %>
  </ul>
  <p><%= SetInfo.copyright %> <%= SetInfo.recordcode %></p>
</body>
</html>
