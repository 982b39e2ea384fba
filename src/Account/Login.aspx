<%@ Page Title="Iniciar sesión" Language="VB" MasterPageFile="~/Site.Master" AutoEventWireup="false" CodeBehind="Login.aspx.vb" Inherits="GALRAVIK.Login" %>

<asp:Content ID="BodyContent" ContentPlaceHolderID="MainContent" runat="server">
    <h2>Iniciar sesión</h2>
    <p><asp:Literal ID="FailureText" runat="server" /></p>
    Usuario: <asp:TextBox ID="UserName" runat="server" /><br />
    Contraseña: <asp:TextBox ID="Password" runat="server" TextMode="Password" /><br />
    <asp:Button ID="LogInButton" runat="server" Text="Iniciar sesión" />
</asp:Content>
