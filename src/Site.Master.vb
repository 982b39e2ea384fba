' Master page that guards postbacks against cross-site request forgery and shows or hides four
' menus based on the signed-in user name. Page_Init reuses or creates a GUID token kept in a
' cookie, binds it to ViewStateUserKey and subscribes the PreLoad check. On a first request the
' token and user name are stored in view state; on a postback both must match again. Load then
' sets menu visibility.
Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class SiteMaster
    Inherits MasterPage
    Private Const AntiXsrfTokenKey As String = "__AntiXsrfToken"
    Private Const AntiXsrfUserNameKey As String = "__AntiXsrfUserName"
    Private _antiXsrfTokenValue As String

    Protected Sub Page_Init(ByVal sender As Object, ByVal e As EventArgs)
        ' El siguiente código ayuda a proteger frente a ataques XSRF
        Dim requestCookie = Request.Cookies(AntiXsrfTokenKey)
        Dim requestCookieGuidValue As Guid
        ' A cookie whose value does not parse as a GUID is treated as missing, so a new token
        ' replaces it.
        If requestCookie IsNot Nothing AndAlso Guid.TryParse(requestCookie.Value, requestCookieGuidValue) Then
            ' Utilizar el token Anti-XSRF de la cookie
            _antiXsrfTokenValue = requestCookie.Value
            Page.ViewStateUserKey = _antiXsrfTokenValue
        Else
            ' Generar un nuevo token Anti-XSRF y guardarlo en la cookie
            _antiXsrfTokenValue = Guid.NewGuid().ToString("N")
            Page.ViewStateUserKey = _antiXsrfTokenValue

            Dim responseCookie = New HttpCookie(AntiXsrfTokenKey) With {
                 .HttpOnly = True,
                 .Value = _antiXsrfTokenValue
            }
            If System.Web.Security.FormsAuthentication.RequireSSL AndAlso Request.IsSecureConnection Then
                responseCookie.Secure = True
            End If
            Response.Cookies.Set(responseCookie)
        End If

        ' Subscribed during Init so the check runs at PreLoad, after _antiXsrfTokenValue has been
        ' set for this same request.
        AddHandler Page.PreLoad, AddressOf master_Page_PreLoad
    End Sub
    Protected Sub master_Page_PreLoad(sender As Object, e As System.EventArgs)
        If Not (IsPostBack) Then
            ' Establecer el token Anti-XSRF
            ViewState(AntiXsrfTokenKey) = Page.ViewStateUserKey
            ' A Nothing name is stored as an empty string, so the postback comparison uses the
            ' same value for anonymous users.
            ViewState(AntiXsrfUserNameKey) = If(Context.User.Identity.Name, String.Empty)
        Else
            ' Validar el token Anti-XSRF
            If DirectCast(ViewState(AntiXsrfTokenKey), String) <> _antiXsrfTokenValue _
                OrElse DirectCast(ViewState(AntiXsrfUserNameKey), String) <> (If(Context.User.Identity.Name, String.Empty)) Then
                ' Raised when the view state token differs from the cookie token or the user name
                ' changed between rendering and postback.
                Throw New InvalidOperationException("Validation of Anti-XSRF token failed.")
            End If
        End If
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        SH_Menus()
    End Sub

    Protected Sub Unnamed_LoggingOut(ByVal sender As Object, ByVal e As LoginCancelEventArgs)
        Context.GetOwinContext().Authentication.SignOut()
    End Sub

    Protected Sub SH_Menus()
        Dim Usuario As String = Me.Context.User.Identity.Name
        ' A name that matches no case leaves the menus at their markup defaults, and an empty name
        ' hides all four.
        Select Case Usuario
            Case "Administrador"
                MN_RH.Visible = True
                mn_comprobaciones.Visible = True
                mn_config.Visible = True
                mn_TI.Visible = True
            ' This case and the next two show only MN_RH.
            Case "laura.gomez"
                MN_RH.Visible = True
                mn_comprobaciones.Visible = False
                mn_config.Visible = False
                mn_TI.Visible = False

            Case "carmen.ruiz"
                MN_RH.Visible = True
                mn_comprobaciones.Visible = False
                mn_config.Visible = False
                mn_TI.Visible = False

            Case "elena.torres"
                MN_RH.Visible = True
                mn_comprobaciones.Visible = False
                mn_config.Visible = False
                mn_TI.Visible = False

            Case ""
                MN_RH.Visible = False
                mn_comprobaciones.Visible = False
                mn_config.Visible = False
                mn_TI.Visible = False
        End Select
    End Sub

End Class
