''' <summary>
''' Locality catalog; Id_Municipio ties each row to its municipality.
''' </summary>
Public Class CAT_LocalidadesMex
    Public Property Id_Localidad As Integer

    Public Property Id_Municipio As Integer

    Public Property Descr_Localidad As String
End Class
