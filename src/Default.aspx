<%@ Page Title="Inicio" Language="VB" MasterPageFile="~/Site.Master" AutoEventWireup="false" CodeBehind="Default.aspx.vb" Inherits="GALRAVIK._Default" %>

<asp:Content ID="BodyContent" ContentPlaceHolderID="MainContent" runat="server">
    <h1>GALRAVIK</h1>
    <p>Sistema de Recursos Humanos: registro de empleados y sus contactos de emergencia.</p>
</asp:Content>
