' Enables friendly URLs for Web Forms pages without automatic redirects, ignores .axd handler
' requests, and adds a conventional MVC route.
Imports System.Web
Imports System.Web.Routing
Imports System.Web.Mvc
Imports Microsoft.AspNet.FriendlyUrls

Public Module RouteConfig
    Public Sub RegisterRoutes(ByVal routes As RouteCollection)
        Dim settings = New FriendlyUrlSettings()
        settings.AutoRedirectMode = RedirectMode.Off
        routes.EnableFriendlyUrls(settings)
        routes.IgnoreRoute("{resource}.axd/{*pathInfo}")

        ' There is no controller default, so each URL must name one; action falls back to Index.
        routes.MapRoute("Default",
                        "{controller}/{action}/{id}",
                        New With {.action = "Index", .id = UrlParameter.Optional})
    End Sub
End Module
