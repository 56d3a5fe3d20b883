<%@ Page Language="C#" Inherits="AppBase.Galvanix.Login" %>
<!DOCTYPE html>
<html>
<head>
  <meta charset="utf-8" />
  <title>登录 - 智能办公综合管理平台</title>
</head>
<body>
  <h1>智能办公综合管理平台</h1>
  <p class="err"><%= err %></p>
  <form method="post" action="Login.aspx">
    <input type="hidden" name="exs" value="true" />
    <p><label>帐号 <input type="text" name="key" maxlength="20" value="<%= HttpUtility.HtmlAttributeEncode(account) %>" /></label></p>
    <p><label>密码 <input type="password" name="pwd" /></label></p>
    <p><input type="submit" value="登录" /></p>
  </form>
</body>
</html>
