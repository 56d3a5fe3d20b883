<%@ WebHandler Language="C#" Class="AppBase.Ajax.DeptOdrOption" %>
