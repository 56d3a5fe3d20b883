<%@ WebHandler Language="C#" Class="AppBase.Ajax.GroupDepment" %>
