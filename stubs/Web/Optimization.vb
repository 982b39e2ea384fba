' Stand-in for Microsoft.AspNet.Web.Optimization (System.Web.Optimization), which is not served here:
' the bundle table that BundleConfig fills, each bundle with its virtual path and its files in order.
Namespace System.Web.Optimization
    Public Class Bundle
        Public ReadOnly Property Path As String
        Public ReadOnly Property Files As New List(Of String)

        Public Sub New(virtualPath As String)
            Path = virtualPath
        End Sub

        Public Function Include(ParamArray virtualPaths As String()) As Bundle
            Files.AddRange(virtualPaths)
            Return Me
        End Function
    End Class

    Public Class ScriptBundle
        Inherits Bundle

        Public Sub New(virtualPath As String)
            MyBase.New(virtualPath)
        End Sub
    End Class

    Public Class BundleCollection
        Inherits List(Of Bundle)
    End Class

    Public Module BundleTable
        Public ReadOnly Property Bundles As New BundleCollection()
    End Module
End Namespace
