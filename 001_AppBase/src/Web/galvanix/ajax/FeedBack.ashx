<%@ WebHandler Language="C#" Class="AppBase.Ajax.FeedBack" %>
