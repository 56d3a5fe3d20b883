<%@ Page Language="C#" Inherits="AppBase.ClassHelper.ClassCreate" %>
<!DOCTYPE html>
<html>
<head>
  <meta charset="utf-8" />
  <title>数据表转模型类</title>
</head>
<body>
  <h1>数据表转模型类</h1>
  <form method="post" action="ClassCreate.aspx">
    <input type="hidden" name="act" value="true" />
    <p><label>命名空间 <input type="text" name="nms" value="AppBase.Model" /></label></p>
    <p><label>数据表 <select name="tabnm"><%= GetTableName() %></select></label></p>
    <p><label>保存目录 <input type="text" name="path" value="<%= HttpUtility.HtmlAttributeEncode(savepath) %>" /></label></p>
    <p><input type="submit" value="生成" /></p>
  </form>
  <p><%= FileSavePath %></p>
  <textarea rows="30" cols="120"><%= HttpUtility.HtmlEncode(modelClass) %></textarea>
</body>
</html>
