<%@ Control Language="VB" AutoEventWireup="false" CodeBehind="ViewSwitcher.ascx.vb" Inherits="GALRAVIK.ViewSwitcher" %>
<div id="viewSwitcher">
    Vista <%: CurrentView %> | <a href="<%: SwitchUrl %>">Cambiar a vista <%: AlternateView %></a>
</div>
