<%@ WebHandler Language="C#" Class="AppBase.Ajax.AccountCheck" %>
