''' <summary>
''' One row of RH_Empleados_Datos, joined to lookup rows only by its integer Ids. Only
''' CAT_RH_EdoCivil has a navigation property, which Overridable lets EF lazy-load through a proxy
''' when lazy loading is on.
''' </summary>
Public Class RH_Empleados_Datos
    Public Property Id_Emp As Integer

    Public Property Emp_NoEmp As String

    Public Property Emp_Nombre As String

    Public Property Emp_ApePaterno As String

    Public Property Emp_ApeMaterno As String

    Public Property Emp_Edad As Integer

    Public Property Emp_CP As Integer

    Public Property Emp_TelCasa As String

    Public Property Emp_TelCelular As String

    Public Property Emp_Direccion As String

    Public Property IsValid As Boolean

    Public Property Id_EdoCivil As Integer

    Public Property Id_Estado As Integer

    Public Property Id_Municipio As Integer

    Public Property Id_Localidad As Integer

    Public Overridable Property CAT_RH_EdoCivil As CAT_RH_EdoCivil
End Class
