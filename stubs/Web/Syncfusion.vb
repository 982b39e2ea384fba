' Stand-in for Syncfusion.JavaScript, which is not served here: the grid's DataManager as the grid
' posts it ({"value":{"skip":N,"take":M}}), with the members WS_DB reads.
Namespace Syncfusion.JavaScript
    Public Class DataManager
        Public Property Skip As Integer
        Public Property Take As Integer
    End Class
End Namespace
