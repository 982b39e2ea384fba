<%@ Page Title="Empleados" Language="VB" MasterPageFile="~/Site.Master" AutoEventWireup="false" CodeBehind="RH_Empleados_Resumen.aspx.vb" Inherits="GALRAVIK.RH_Empleados_Resumen" %>

<asp:Content ID="BodyContent" ContentPlaceHolderID="MainContent" runat="server">
    <h2>Resumen de empleados</h2>
    <p><asp:Label ID="lbl_count" runat="server" /></p>
    <div id="div_filters" runat="server">
        <asp:Label ID="lbl_buscar" runat="server" Text="Nombre:" />
        <input id="tb_nombre_buscar" type="text" runat="server" />
        <asp:Button ID="btn_buscar" runat="server" Text="Buscar" />
    </div>
    <div id="div_regs" runat="server">
        <asp:GridView ID="GridView1" runat="server" AutoGenerateColumns="False" AllowPaging="True" PageSize="10"
            AllowSorting="True" OnSorting="SortRecords" OnRowDataBound="GridView1_RowDataBound" EmptyDataText="No hay empleados registrados.">
            <Columns>
                <asp:TemplateField HeaderText="Contactos">
                    <ItemTemplate>
                        <asp:GridView ID="GridView2" runat="server" AutoGenerateColumns="False">
                            <Columns>
                                <asp:BoundField DataField="Nombre" HeaderText="Contacto" />
                                <asp:BoundField DataField="Contacto_TelCasa" HeaderText="Teléfono" />
                                <asp:BoundField DataField="Contacto_TelCelular" HeaderText="Celular" />
                            </Columns>
                        </asp:GridView>
                    </ItemTemplate>
                </asp:TemplateField>
                <asp:BoundField DataField="Emp_NoEmp" HeaderText="No. de empleado" SortExpression="Emp_NoEmp" />
                <asp:BoundField DataField="Nombre" HeaderText="Nombre" SortExpression="Nombre" />
                <asp:BoundField DataField="Emp_TelCasa" HeaderText="Teléfono" SortExpression="Emp_TelCasa" />
                <asp:BoundField DataField="Emp_TelCelular" HeaderText="Celular" SortExpression="Emp_TelCelular" />
            </Columns>
        </asp:GridView>
        <asp:GridView ID="gvCustomers" runat="server" />
        <div id="dataEmp" runat="server">
            <asp:GridView ID="gvEmpleados" runat="server" />
        </div>
    </div>
</asp:Content>
