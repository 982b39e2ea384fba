<%@ WebService Language="VB" CodeBehind="WS_DB.asmx.vb" Class="GALRAVIK.WS_DB" %>
