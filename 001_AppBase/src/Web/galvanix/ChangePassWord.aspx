<%@ Page Language="C#" Inherits="AppBase.Galvanix.ChangePassWord" %>
<!DOCTYPE html>
<html>
<head>
  <meta charset="utf-8" />
  <title>修改密码</title>
</head>
<body>
  <h1>修改密码</h1>
  <p class="err"><%= err %></p>
  <p class="state"><%= Sucess ? "密码已修改。" : "" %></p>
  <form method="post" action="ChangePassWord.aspx">
    <input type="hidden" name="act" value="true" />
    <p><label>原密码 <input type="password" name="pwd" /></label></p>
    <p><label>新密码 <input type="password" name="npwd" /></label></p>
    <p><label>确认新密码 <input type="password" name="rnpwd" /></label></p>
    <p><input type="submit" value="修改" /></p>
  </form>
  <p><a href="Content.aspx">返回</a></p>
</body>
</html>
