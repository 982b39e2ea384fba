<%@ Page Title="Registro de empleado" Language="VB" MasterPageFile="~/Site.Master" AutoEventWireup="false" CodeBehind="RH_Datos_Empleado.aspx.vb" Inherits="GALRAVIK.RH_Datos_Empleado" %>

<asp:Content ID="BodyContent" ContentPlaceHolderID="MainContent" runat="server">
    <h2>Registro de empleado</h2>
    <fieldset>
        <legend>Datos del empleado</legend>
        No. de empleado:
        <input id="NoEmp" type="text" runat="server" />
        <asp:RequiredFieldValidator ID="req_NoEmp" runat="server" ControlToValidate="NoEmp" ErrorMessage="No. de empleado: dato requerido." Display="Dynamic" /><br />
        Nombre:
        <input id="Nombre" type="text" runat="server" />
        <asp:RequiredFieldValidator ID="req_Nombre" runat="server" ControlToValidate="Nombre" ErrorMessage="Nombre: dato requerido." Display="Dynamic" /><br />
        Apellido paterno:
        <input id="ApePaterno" type="text" runat="server" />
        <asp:RequiredFieldValidator ID="req_ApePaterno" runat="server" ControlToValidate="ApePaterno" ErrorMessage="Apellido paterno: dato requerido." Display="Dynamic" /><br />
        Apellido materno:
        <input id="ApeMaterno" type="text" runat="server" />
        <asp:RequiredFieldValidator ID="req_ApeMaterno" runat="server" ControlToValidate="ApeMaterno" ErrorMessage="Apellido materno: dato requerido." Display="Dynamic" /><br />
        Edad:
        <input id="Edad" type="text" runat="server" />
        <asp:RequiredFieldValidator ID="req_Edad" runat="server" ControlToValidate="Edad" ErrorMessage="Edad: dato requerido." Display="Dynamic" /><br />
        Dirección:
        <input id="Dir" type="text" runat="server" />
        <asp:RequiredFieldValidator ID="req_Dir" runat="server" ControlToValidate="Dir" ErrorMessage="Dirección: dato requerido." Display="Dynamic" /><br />
        Código postal:
        <input id="CP" type="text" runat="server" />
        <asp:RequiredFieldValidator ID="req_CP" runat="server" ControlToValidate="CP" ErrorMessage="Código postal: dato requerido." Display="Dynamic" /><br />
        Teléfono:
        <input id="Telefono" type="text" runat="server" />
        <asp:RequiredFieldValidator ID="req_Telefono" runat="server" ControlToValidate="Telefono" ErrorMessage="Teléfono: dato requerido." Display="Dynamic" /><br />
        Celular:
        <input id="Celular" type="text" runat="server" />
        <asp:RequiredFieldValidator ID="req_Celular" runat="server" ControlToValidate="Celular" ErrorMessage="Celular: dato requerido." Display="Dynamic" /><br />
        Estado civil:
        <asp:DropDownList ID="ddl_EdoCivil" runat="server" />
        <asp:RequiredFieldValidator ID="RequiredFieldValidator1" runat="server" ControlToValidate="ddl_EdoCivil" InitialValue="SELECCIONE..." ErrorMessage="Estado civil: seleccione una opción." Display="Dynamic" /><br />
        Estado:
        <asp:DropDownList ID="ddl_Estado" runat="server" AutoPostBack="True" />
        <asp:RequiredFieldValidator ID="RequiredFieldValidator2" runat="server" ControlToValidate="ddl_Estado" InitialValue="SELECCIONE..." ErrorMessage="Estado: seleccione una opción." Display="Dynamic" /><br />
        Municipio:
        <asp:DropDownList ID="ddl_Municipio" runat="server" AutoPostBack="True" />
        <asp:RequiredFieldValidator ID="RequiredFieldValidator3" runat="server" ControlToValidate="ddl_Municipio" InitialValue="SELECCIONE..." ErrorMessage="Municipio: seleccione una opción." Display="Dynamic" /><br />
        Localidad:
        <asp:DropDownList ID="ddl_Colonia" runat="server" />
        <asp:RequiredFieldValidator ID="RequiredFieldValidator4" runat="server" ControlToValidate="ddl_Colonia" InitialValue="SELECCIONE..." ErrorMessage="Localidad: seleccione una opción." Display="Dynamic" /><br />
    </fieldset>
    <fieldset>
        <legend>Contacto de emergencia 1</legend>
        Nombre:
        <input id="c1_nombre" type="text" runat="server" />
        <asp:RequiredFieldValidator ID="req_c1_nombre" runat="server" ControlToValidate="c1_nombre" ErrorMessage="Nombre: dato requerido." Display="Dynamic" /><br />
        Apellido paterno:
        <input id="c1_ApePat" type="text" runat="server" />
        <asp:RequiredFieldValidator ID="req_c1_ApePat" runat="server" ControlToValidate="c1_ApePat" ErrorMessage="Apellido paterno: dato requerido." Display="Dynamic" /><br />
        Apellido materno:
        <input id="c1_ApeMat" type="text" runat="server" />
        <asp:RequiredFieldValidator ID="req_c1_ApeMat" runat="server" ControlToValidate="c1_ApeMat" ErrorMessage="Apellido materno: dato requerido." Display="Dynamic" /><br />
        Teléfono:
        <input id="c1_telefono" type="text" runat="server" />
        <asp:RequiredFieldValidator ID="req_c1_telefono" runat="server" ControlToValidate="c1_telefono" ErrorMessage="Teléfono: dato requerido." Display="Dynamic" /><br />
        Celular:
        <input id="c1_celular" type="text" runat="server" />
        <asp:RequiredFieldValidator ID="req_c1_celular" runat="server" ControlToValidate="c1_celular" ErrorMessage="Celular: dato requerido." Display="Dynamic" /><br />
    </fieldset>
    <fieldset>
        <legend>Contacto de emergencia 2</legend>
        Nombre:
        <input id="c2_nombre" type="text" runat="server" /><br />
        Apellido paterno:
        <input id="c2_ApePat" type="text" runat="server" /><br />
        Apellido materno:
        <input id="c2_ApeMat" type="text" runat="server" /><br />
        Teléfono:
        <input id="c2_telefono" type="text" runat="server" /><br />
        Celular:
        <input id="c2_celular" type="text" runat="server" /><br />
    </fieldset>
    <asp:Button ID="InsertButton" runat="server" Text="Guardar" />
    <asp:Button ID="CancelButton" runat="server" Text="Cancelar" CausesValidation="False" />
</asp:Content>
