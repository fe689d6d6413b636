<%@ WebService Language="C#" Class="web.Service1" %>
