<%@ WebHandler Language="C#" Class="AppBase.Ajax.MemberOdrOption" %>
