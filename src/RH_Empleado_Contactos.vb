''' <summary>
''' One contact row, linked only through the Contacto_NoEmp text rather than a navigation property;
''' Add never sets Id_Contacto before saving.
''' </summary>
Public Class RH_Empleado_Contactos
    Public Property Id_Contacto As Integer

    Public Property Contacto_Nombre As String

    Public Property Contacto_ApePaterno As String

    Public Property Contacto_ApeMaterno As String

    Public Property Contacto_TelCasa As String

    Public Property Contacto_TelCelular As String

    Public Property Contacto_NoEmp As String


    Public Property IsValid As Boolean

End Class
