<%@ Page Title="Contacto" Language="VB" MasterPageFile="~/Site.Master" AutoEventWireup="false" CodeBehind="Contact.aspx.vb" Inherits="GALRAVIK.Contact" %>

<asp:Content ID="BodyContent" ContentPlaceHolderID="MainContent" runat="server">
    <h2>Contacto</h2>
    <p>Departamento de Recursos Humanos.</p>
    <address>
        Correo: <a href="mailto:rh@empresa.example">rh@empresa.example</a>
    </address>
</asp:Content>
