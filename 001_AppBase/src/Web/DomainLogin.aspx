<%@ Page Language="C#" Inherits="AppBase.Galvanix.DomainLogin" %>
<!DOCTYPE html>
<html>
<head>
  <meta charset="utf-8" />
  <title>域登录</title>
</head>
<body>
  <p><%= State ? "登录成功。" : "登录失败。" %> <a href="login.htm">登录页</a></p>
</body>
</html>
