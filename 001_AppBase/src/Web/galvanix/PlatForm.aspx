<%@ Page Language="C#" Inherits="AppBase.Galvanix.PlatForm" %>
<!DOCTYPE html>
<html>
<head>
  <meta charset="utf-8" />
  <title>应用平台</title>
</head>
<body>
  <h1>应用平台</h1>
  <p class="state"><%= Sucess ? "保存成功。" : "" %></p>
  <form method="post" action="PlatForm.aspx" enctype="multipart/form-data">
    <input type="hidden" name="act" value="true" />
    <p><label>名称 <input type="text" name="name" /></label></p>
    <p><label>登录页 <input type="text" name="loginpage" /></label> <label>成功页 <input type="text" name="startpage" /></label></p>
    <p><label><input type="checkbox" name="open" value="true" /> 开放</label> <label><input type="checkbox" name="shared" value="true" /> 共享</label></p>
    <p><label>简介 <input type="text" name="description" /></label></p>
    <p><label>标志 <input type="file" name="logo" /></label></p>
    <p><input type="submit" value="添加" /></p>
  </form>
  <table id="list">
    <tr><th>名称</th><th>登录页</th><th>成功页</th><th>标志</th><th>开放</th><th>共享</th></tr>
<% foreach (var p in PlatFormList) { %>
    <tr><td><%= HttpUtility.HtmlEncode(p.Name) %></td><td><%= HttpUtility.HtmlEncode(p.LoginPage) %></td><td><%= HttpUtility.HtmlEncode(p.StartPage) %></td><td><%= HttpUtility.HtmlEncode(p.Logo) %></td><td><%= p.Open %></td><td><%= p.Shared %></td></tr>
<% } %>
  </table>
</body>
</html>
