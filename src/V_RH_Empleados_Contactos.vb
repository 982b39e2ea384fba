''' <summary>
''' Like RH_Empleado_Contactos, but with one Nombre in place of its three name properties.
''' </summary>
Public Class V_RH_Empleados_Contactos
    Public Property Id_Contacto As Integer

    Public Property Contacto_NoEmp As String

    Public Property Nombre As String

    Public Property Contacto_TelCasa As String

    Public Property Contacto_TelCelular As String

    Public Property IsValid As Boolean
End Class
