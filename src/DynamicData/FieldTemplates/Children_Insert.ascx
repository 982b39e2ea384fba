<%@ Control Language="VB" CodeBehind="Children_Insert.ascx.vb" Inherits="GALRAVIK.Children_InsertField" %>
&nbsp;
