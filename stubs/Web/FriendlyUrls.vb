' Stand-in for Microsoft.AspNet.FriendlyUrls, which is not served here: extensionless URLs serve the
' page of that name, and a mobile browser, or a visitor who switched views, gets X.Mobile.Master in
' place of a page's X.Master. FriendlyUrlsModule, registered in web.config, makes that switch.
Imports System.IO
Imports System.Web.Routing
Imports System.Web.UI

Namespace Microsoft.AspNet.FriendlyUrls
    ''' <summary>
    ''' Only Off exists here; the library also has Permanent and Temporary, which redirect URLs
    ''' ending in .aspx to their extensionless form.
    ''' </summary>
    Public Enum RedirectMode
        Off
    End Enum

    Public Class FriendlyUrlSettings
        ''' <summary>Off: a URL with .aspx is served as it is.</summary>
        Public Property AutoRedirectMode As RedirectMode
    End Class

    Public Module RouteCollectionExtensions
        <System.Runtime.CompilerServices.Extension>
        Public Sub EnableFriendlyUrls(routes As RouteCollection, settings As FriendlyUrlSettings)
            routes.Add(WebFormsFriendlyUrlResolver.SwitchViewRouteName, New Route("__FriendlyUrls_SwitchView/{view}", New SwitchViewHandler()))
            routes.Add(New ExtensionlessRoute())
        End Sub
    End Module

    ''' <summary>~/Some/Page serves ~/Some/Page.aspx when that file exists.</summary>
    Friend Class ExtensionlessRoute
        Inherits RouteBase

        Public Overrides Function GetRouteData(context As HttpContextBase) As RouteData
            Dim path = context.Request.AppRelativeCurrentExecutionFilePath
            ' Only an exact page is served: ~/Some/Page/7 finds nothing here, while the library
            ' walks back to Some/Page.aspx and hands 7 over as a URL segment.
            If path = "~/" OrElse System.IO.Path.HasExtension(path) OrElse Not File.Exists(context.Server.MapPath(path & ".aspx")) Then Return Nothing
            Return New RouteData(Me, New PageRouteHandler(path & ".aspx"))
        End Function

        Public Overrides Function GetVirtualPath(requestContext As RequestContext, values As RouteValueDictionary) As VirtualPathData
            Return Nothing
        End Function
    End Class

    ''' <summary>Keeps the chosen view (Mobile or Desktop) in a cookie and goes back to ReturnUrl.</summary>
    Friend Class SwitchViewHandler
        Implements IRouteHandler, IHttpHandler

        Public Function GetHttpHandler(requestContext As RequestContext) As IHttpHandler Implements IRouteHandler.GetHttpHandler
            Return Me
        End Function

        Public ReadOnly Property IsReusable As Boolean = True Implements IHttpHandler.IsReusable

        Public Sub ProcessRequest(context As HttpContext) Implements IHttpHandler.ProcessRequest
            Dim view = CStr(context.Request.RequestContext.RouteData.Values("view"))
            context.Response.Cookies.Set(New HttpCookie(WebFormsFriendlyUrlResolver.ViewCookie, view) With {.Path = "/"})
            Dim returnUrl = context.Request.QueryString("ReturnUrl")
            context.Response.Redirect(If(returnUrl IsNot Nothing AndAlso returnUrl.StartsWith("/") AndAlso Not returnUrl.StartsWith("//"), returnUrl, "~/"), False)
        End Sub
    End Class

    Public Module WebFormsFriendlyUrlResolver
        Public Const SwitchViewRouteName As String = "AspNet.FriendlyUrls.SwitchView"
        Friend Const ViewCookie As String = "__FriendlyUrls_View"

        Public Function IsMobileView(context As HttpContextBase) As Boolean
            Dim chosen = context.Request.Cookies(ViewCookie)
            If chosen IsNot Nothing Then Return chosen.Value = "Mobile"
            Return context.Request.Browser.IsMobileDevice
        End Function
    End Module

    Public Class FriendlyUrlsModule
        Implements IHttpModule

        Public Sub Init(app As HttpApplication) Implements IHttpModule.Init
            AddHandler app.PreRequestHandlerExecute, Sub(sender, e)
                                                         Dim page = TryCast(app.Context.Handler, Page)
                                                         If page IsNot Nothing Then AddHandler page.PreInit, Sub(s, a) UseMobileMaster(page)
                                                     End Sub
        End Sub

        Private Shared Sub UseMobileMaster(page As Page)
            If page.MasterPageFile Is Nothing OrElse Not IsMobileView(New HttpContextWrapper(HttpContext.Current)) Then Return
            Dim mobile = Path.ChangeExtension(page.MasterPageFile, ".Mobile.Master")
            If File.Exists(page.Server.MapPath(mobile)) Then page.MasterPageFile = mobile
        End Sub

        Public Sub Dispose() Implements IHttpModule.Dispose
        End Sub
    End Class
End Namespace
