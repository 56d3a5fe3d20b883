<%@ Page Language="C#" Inherits="AppBase.Galvanix.Logout" %>
<!DOCTYPE html>
<html>
<head>
  <meta charset="utf-8" />
  <title>注销</title>
</head>
<body>
  <p>您已注销。<a href="../login.htm">重新登录</a></p>
</body>
</html>
