<%@ Page Language="C#" Inherits="AppBase.Galvanix.FeedBack" %>
<!DOCTYPE html>
<html>
<head>
  <meta charset="utf-8" />
  <title>客户服务</title>
</head>
<body>
  <h1>意见反馈</h1>
  <p class="state"><%= Sucess ? "保存成功。" : "" %></p>
  <form method="post" action="FeedBack.aspx">
    <input type="hidden" name="act" value="true" />
    <input type="hidden" name="id" value="<%= feedback.Id %>" />
    <p><label>标题 <input type="text" name="title" value="<%= HttpUtility.HtmlAttributeEncode(feedback.Title) %>" /></label></p>
    <p><label>内容 <textarea name="content"><%= HttpUtility.HtmlEncode(feedback.Content) %></textarea></label></p>
    <p><input type="submit" value="提交" /></p>
  </form>
  <table id="list">
    <tr><th>标识</th><th>标题</th><th>回复</th><th>时间</th></tr>
<% foreach (var f in pagedata.list) { %>
    <tr><td><a href="FeedBack.aspx?fid=<%= f.Id %>"><%= f.Id %></a></td><td><%= HttpUtility.HtmlEncode(f.Title) %></td><td class="back"><%= f.BackCount %></td><td><%= f.CreateTime %></td></tr>
<% } %>
  </table>
</body>
</html>
