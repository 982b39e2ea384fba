''' <summary>
''' Marital status catalog; only rows with IsValid set are offered in the registration form.
''' </summary>
Public Class CAT_RH_EdoCivil
    Public Property Id_EdoCivil As Integer

    Public Property EdoCivil_Descr As String

    Public Property IsValid As Boolean
End Class
