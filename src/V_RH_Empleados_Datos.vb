''' <summary>
''' Same reduced shape over RH_Empleados_Datos: key, Emp_NoEmp, one Nombre, both phones, IsValid.
''' </summary>
Public Class V_RH_Empleados_Datos
    Public Property Id_Emp As Integer

    Public Property Emp_NoEmp As String

    Public Property Nombre As String

    Public Property Emp_TelCasa As String

    Public Property Emp_TelCelular As String

    Public Property IsValid As Boolean

End Class
