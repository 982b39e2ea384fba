Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Web.Script.Services
Imports System.Linq
Imports System.Data.Entity
Imports Syncfusion.JavaScript
Imports Syncfusion.JavaScript.Models

<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<System.ComponentModel.ToolboxItem(False)> _
<System.Web.Script.Services.ScriptService()> _
Public Class WS_DB
    Inherits System.Web.Services.WebService

    <WebMethod()> _
    Public Function HelloWorld() As String
        Return "Hello World"
    End Function

#Region "WS_Syncfusion_GridDB"

#Region "Contactos"

    ''' <summary>
    ''' Serves one page of valid contacts plus the total count, packaged as result and count for a
    ''' Syncfusion DataManager grid doing remote paging.
    ''' </summary>
    <WebMethod()>
    Public Function GetContactos(ByVal value As DataManager)
        Dim context As New RENROLIO_Entities
        Dim data As DbSet(Of V_RH_Empleados_Contactos) = context.V_RH_Empleados_Contactos

        ' The IsValid filter runs in the database, but every matching row is loaded before paging,
        ' so disposing the context afterwards leaves the list usable.
        Dim lista As List(Of V_RH_Empleados_Contactos) = data.Where(Function(x) x.IsValid = True).ToList()
        context.Dispose()

        Dim count As Integer = lista.Count

        ' For example, Skip 20 and Take 10 return rows 21 to 30, while count still holds the full
        ' valid total.
        Dim listapag As List(Of V_RH_Empleados_Contactos) = lista.Skip(value.Skip).Take(value.Take).ToList()

        Return New With {.result = listapag, .count = count}

    End Function

    ''' <summary>
    ''' Returns all valid contacts as one plain list, with no paging and no count wrapper.
    ''' </summary>
    <WebMethod()>
    Public Function GetData_Contactos(ByVal value As DataManager)
        Dim context As New RENROLIO_Entities
        Dim data As DbSet(Of V_RH_Empleados_Contactos) = context.V_RH_Empleados_Contactos
        Dim lista As List(Of V_RH_Empleados_Contactos) = data.Where(Function(x) x.IsValid = True).ToList()
        context.Dispose()
        Return lista
    End Function

#End Region
#End Region

End Class
