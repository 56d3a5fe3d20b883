<%@ WebService Language="C#" Class="AppBase.Service.LoadOaData" %>
