Imports System.Web.Routing
Imports Microsoft.AspNet.FriendlyUrls

''' <summary>
''' Shows the current view (mobile or desktop) and a link to the other one that comes back to this page.
''' </summary>
Public Class ViewSwitcher
    Inherits System.Web.UI.UserControl

    Protected Property CurrentView As String
    Protected Property AlternateView As String
    Protected Property SwitchUrl As String

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Dim isMobile = WebFormsFriendlyUrlResolver.IsMobileView(New HttpContextWrapper(Context))
        CurrentView = If(isMobile, "móvil", "de escritorio")
        AlternateView = If(isMobile, "de escritorio", "móvil")
        ' Without Friendly URLs there is no route to switch views with.
        If RouteTable.Routes(WebFormsFriendlyUrlResolver.SwitchViewRouteName) Is Nothing Then
            Visible = False
            Return
        End If
        SwitchUrl = GetRouteUrl(WebFormsFriendlyUrlResolver.SwitchViewRouteName, New With {.view = If(isMobile, "Desktop", "Mobile")}) &
            "?ReturnUrl=" & HttpUtility.UrlEncode(Request.RawUrl)
    End Sub
End Class
