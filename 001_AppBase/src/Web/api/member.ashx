<%@ WebHandler Language="C#" Class="AppBase.Ajax.MemberState" %>
