Imports System.Web.Http
Imports System.Web.Optimization
Imports System.Web.Routing

Public Class Global_asax
    Inherits HttpApplication

    Sub Application_Start(sender As Object, e As EventArgs)
        ' Web API routes go into the route table before the page routes, and the earlier of two
        ' matching routes wins.
        GlobalConfiguration.Configure(AddressOf WebApiConfig.Register)
        RouteConfig.RegisterRoutes(RouteTable.Routes)
        ' Mono has no ScriptManager.ScriptResourceMapping, which RegisterBundles touches.
        If Type.GetType("Mono.Runtime") Is Nothing Then BundleConfig.RegisterBundles(BundleTable.Bundles)
    End Sub
End Class
