<%@ Application Language="C#" Inherits="brinolin.global.Global" %>
