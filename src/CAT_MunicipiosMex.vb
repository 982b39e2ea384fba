''' <summary>
''' Municipality catalog; Id_Estado ties each row to its state.
''' </summary>
Public Class CAT_MunicipiosMex
    Public Property Id_Municipio As Integer

    Public Property Id_Estado As Integer

    Public Property Descr_Municipio As String
End Class
