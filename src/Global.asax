<%@ Application Codebehind="Global.asax.vb" Inherits="WebApplication3.Global_asax" Language="VB" %>
