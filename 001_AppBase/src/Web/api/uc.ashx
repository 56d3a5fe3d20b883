<%@ WebHandler Language="C#" Class="AppBase.Ajax.UCenterAPI" %>
