' Stand-in for Microsoft.AspNet.FriendlyUrls, which is not served here.
Imports System.Web.Routing

Namespace Microsoft.AspNet.FriendlyUrls
    Public Enum RedirectMode
        Off
        Temporary
        Permanent
    End Enum

    Public Class FriendlyUrlSettings
        Public Property AutoRedirectMode As RedirectMode = RedirectMode.Permanent
    End Class

    Public Module RouteCollectionExtensions
        <System.Runtime.CompilerServices.Extension>
        Public Sub EnableFriendlyUrls(routes As RouteCollection, settings As FriendlyUrlSettings)
        End Sub
    End Module
End Namespace
