<%@ WebHandler Language="C#" Class="AppBase.Ajax.MemberChange" %>
