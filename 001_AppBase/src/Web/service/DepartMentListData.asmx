<%@ WebService Language="C#" Class="AppBase.Service.DepartMentListData" %>
