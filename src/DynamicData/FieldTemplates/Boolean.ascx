<%@ Control Language="VB" CodeBehind="Boolean.ascx.vb" Inherits="GALRAVIK.BooleanField" %>
<asp:CheckBox ID="CheckBox1" runat="server" Enabled="false" />
