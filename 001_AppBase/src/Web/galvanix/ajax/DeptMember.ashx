<%@ WebHandler Language="C#" Class="AppBase.Ajax.DeptMember" %>
