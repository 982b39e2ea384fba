''' <summary>
''' State catalog; the first level of the address cascade.
''' </summary>
Public Class CAT_EstadosMex
    Public Property Id_Estado As Integer

    Public Property Descr_Estado As String
End Class
