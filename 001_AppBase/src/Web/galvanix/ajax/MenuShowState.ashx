<%@ WebHandler Language="C#" Class="AppBase.Ajax.MenuShowState" %>
