<%@ Application Codebehind="Global.asax.vb" Inherits="GALRAVIK.Global_asax" Language="VB" %>
