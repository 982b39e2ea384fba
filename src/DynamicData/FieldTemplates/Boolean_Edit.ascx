<%@ Control Language="VB" CodeBehind="Boolean_Edit.ascx.vb" Inherits="GALRAVIK.Boolean_EditField" %>
<div id="Div1" runat="server">
    <asp:Label ID="Label1" runat="server" AssociatedControlID="CheckBox1" />
    <asp:CheckBox ID="CheckBox1" runat="server" />
</div>
