<%@ Page Title="Verificar número de teléfono" Language="VB" MasterPageFile="~/Site.Master" AutoEventWireup="false" CodeBehind="VerifyPhoneNumber.aspx.vb" Inherits="GALRAVIK.VerifyPhoneNumber" %>

<asp:Content ID="BodyContent" ContentPlaceHolderID="MainContent" runat="server">
    <h2>Verificar número de teléfono</h2>
    <p><asp:Literal ID="ErrorMessage" runat="server" /></p>
    <asp:HiddenField ID="PhoneNumber" runat="server" />
    Código: <asp:TextBox ID="Code" runat="server" />
    <asp:Button runat="server" Text="Enviar" OnClick="Code_Click" />
</asp:Content>
