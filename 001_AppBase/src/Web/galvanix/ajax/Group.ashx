<%@ WebHandler Language="C#" Class="AppBase.Ajax.Group" %>
