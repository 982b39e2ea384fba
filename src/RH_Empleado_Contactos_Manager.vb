''' <summary>
''' Turns separate field values into a new RH_Empleado_Contactos and saves it at once. The context
''' is created with the manager and kept for its lifetime, so SaveChanges also commits any other
''' pending changes that context tracks.
''' </summary>
Public Class RH_Empleado_Contactos_Manager
    Dim DB_Data As RENROLIO_Entities = New RENROLIO_Entities
    Public Sub Add(ByVal Nombre As String, ByVal ApePat As String, ByVal ApeMat As String, ByVal TelCasa As String, ByVal TelCel As String, _
                   ByVal NoEmp As String, ByVal Valid As Boolean)

        Dim DatosNewContact As New RH_Empleado_Contactos

        DatosNewContact.Contacto_Nombre = Nombre
        DatosNewContact.Contacto_ApePaterno = ApePat
        DatosNewContact.Contacto_ApeMaterno = ApeMat
        DatosNewContact.Contacto_TelCasa = TelCasa
        DatosNewContact.Contacto_TelCelular = TelCel
        DatosNewContact.Contacto_NoEmp = NoEmp
        DatosNewContact.IsValid = Valid

        DB_Data.RH_Empleado_Contactos.Add(DatosNewContact)
        DB_Data.SaveChanges()
    End Sub
End Class
