<%@ Page Language="C#" Inherits="AppBase.Galvanix.WriteBack" %>
<!DOCTYPE html>
<html>
<head>
  <meta charset="utf-8" />
  <title>反馈回复</title>
</head>
<body>
  <h1>反馈回复：<%= HttpUtility.HtmlEncode(dept.Name) %></h1>
  <form method="get" action="WriteBack.aspx">
    <input type="hidden" name="deptid" value="<%= deptid %>" />
    <p><label>关键字 <input type="text" name="key" value="<%= HttpUtility.HtmlAttributeEncode(key) %>" /></label>
      <label><input type="checkbox" name="back" value="true"<%= back ? " checked=\"checked\"" : "" %> /> 已回复</label>
      <input type="submit" value="查找" /></p>
  </form>
  <table id="list">
    <tr><th>标题</th><th>部门</th><th>回复</th><th>回复内容</th></tr>
<% foreach (var f in pagedata.list) { %>
    <tr><td><%= HttpUtility.HtmlEncode(f.Title) %></td><td><%= HttpUtility.HtmlEncode(deptname(f.Mid)) %></td><td><%= IsBack(f.Id) ? "已回复" : "未回复" %></td>
      <td><form method="post" action="ajax/WriteBack.asmx"><input type="hidden" name="fid" value="<%= f.Id %>" /><input type="text" name="cot" /><input type="submit" value="回复" /></form></td></tr>
<% } %>
  </table>
</body>
</html>
