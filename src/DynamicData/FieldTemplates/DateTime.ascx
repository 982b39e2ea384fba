<%@ Control Language="VB" CodeBehind="DateTime.ascx.vb" Inherits="GALRAVIK.DateTimeField" %>
<asp:Literal ID="Literal1" runat="server" Text="<%# FieldValueString %>" />
