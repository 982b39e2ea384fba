<%@ Page Language="VB" AutoEventWireup="true" CodeBehind="Default.aspx.vb" Inherits="GALRAVIK._Default1" %>
<%-- Web Forms model binding (ItemType, SelectMethod) and Dynamic Data field templates: ASP.NET 4.5; Mono opens this page but shows an empty grid. --%>
<!DOCTYPE html>
<html lang="es">
<head runat="server">
    <title>Estados civiles - GALRAVIK</title>
</head>
<body>
    <form id="form1" runat="server">
        <h2>Estados civiles</h2>
        <asp:GridView runat="server" ItemType="GALRAVIK.CAT_RH_EdoCivil" SelectMethod="GetData" AutoGenerateColumns="False">
            <Columns>
                <asp:DynamicField DataField="Id_EdoCivil" HeaderText="Clave" />
                <asp:DynamicField DataField="EdoCivil_Descr" HeaderText="Estado civil" />
                <asp:DynamicField DataField="IsValid" HeaderText="Vigente" />
            </Columns>
        </asp:GridView>
    </form>
</body>
</html>
