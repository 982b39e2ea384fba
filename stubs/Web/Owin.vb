' Stand-in for Owin, Microsoft.Owin, Microsoft.Owin.Security(.Cookies) and Microsoft.Owin.Host.SystemWeb,
' which are not served here. OwinHttpModule runs the application's Startup once, creates the objects
' that CreatePerOwinContext registered on every request, in order, and runs the cookie middleware on
' System.Web's own pipeline: a signed cookie carries the user's claims.
Imports System.Security.Claims
Imports System.Security.Cryptography
Imports System.Web.Compilation
Imports Microsoft.Owin
Imports Microsoft.Owin.Security
Imports Microsoft.Owin.Security.Cookies
Imports Owin

Namespace Owin
    Public Interface IAppBuilder
        Function Use(middleware As Object, ParamArray args As Object()) As IAppBuilder
    End Interface

    Public Module CookieAuthenticationExtensions
        <System.Runtime.CompilerServices.Extension>
        Public Function UseCookieAuthentication(app As IAppBuilder, options As CookieAuthenticationOptions) As IAppBuilder
            Return app.Use(options)
        End Function
    End Module
End Namespace

Namespace Microsoft.Owin
    Public Interface IOwinContext
        ReadOnly Property Authentication As IAuthenticationManager
        Function [Get](Of T)() As T
        Function [Set](Of T)(value As T) As IOwinContext
    End Interface

    Public Class PathString
        Public ReadOnly Property Value As String
        Public Sub New(value As String)
            Me.Value = value
        End Sub
    End Class

    Public Class OwinContext
        Implements IOwinContext
        Private ReadOnly items As New Dictionary(Of Type, Object)
        Friend ReadOnly Http As HttpContext
        Friend ReadOnly Cookies As New List(Of CookieAuthenticationOptions)

        Friend Sub New(http As HttpContext)
            Me.Http = http
            Authentication = New AuthenticationManager(Me)
        End Sub

        Public ReadOnly Property Authentication As IAuthenticationManager Implements IOwinContext.Authentication

        Public Function [Get](Of T)() As T Implements IOwinContext.Get
            Dim value As Object = Nothing
            Return If(items.TryGetValue(GetType(T), value), DirectCast(value, T), Nothing)
        End Function

        Public Function [Set](Of T)(value As T) As IOwinContext Implements IOwinContext.Set
            items(GetType(T)) = value
            Return Me
        End Function

        Friend Sub DisposeAll()
            For Each value In items.Values.OfType(Of IDisposable)()
                value.Dispose()
            Next
        End Sub
    End Class
End Namespace

Namespace Microsoft.Owin.Security
    Public Enum AuthenticationMode
        Active
        Passive
    End Enum

    Public Class AuthenticationProperties
        Public Property IsPersistent As Boolean
        Public Property IssuedUtc As DateTimeOffset?
    End Class

    Public Interface IAuthenticationManager
        Sub SignIn(properties As AuthenticationProperties, ParamArray identities As ClaimsIdentity())
        Sub SignOut(ParamArray authenticationTypes As String())
    End Interface

    Public Class AuthenticationManager
        Implements IAuthenticationManager
        Private ReadOnly owner As OwinContext

        Friend Sub New(owner As OwinContext)
            Me.owner = owner
        End Sub

        Public Sub SignIn(properties As AuthenticationProperties, ParamArray identities As ClaimsIdentity()) Implements IAuthenticationManager.SignIn
            For Each identity In identities
                For Each options In owner.Cookies.Where(Function(o) o.AuthenticationType = identity.AuthenticationType)
                    options.WriteCookie(owner.Http, identity, properties)
                Next
            Next
        End Sub

        Public Sub SignOut(ParamArray authenticationTypes As String()) Implements IAuthenticationManager.SignOut
            For Each options In owner.Cookies.Where(Function(o) authenticationTypes.Length = 0 OrElse authenticationTypes.Contains(o.AuthenticationType))
                options.ClearCookie(owner.Http)
            Next
        End Sub
    End Class

    ''' <summary>
    ''' IDataProtector declares no Protect or Unprotect here, unlike Microsoft.Owin.Security.
    ''' </summary>
    Public Interface IDataProtector
    End Interface

    Public Interface IDataProtectionProvider
        Function Create(ParamArray purposes As String()) As IDataProtector
    End Interface
End Namespace

Namespace Microsoft.Owin.Security.Cookies
    Public Class CookieValidateIdentityContext
        Public ReadOnly Property OwinContext As IOwinContext
        Public Property Identity As ClaimsIdentity
        Public ReadOnly Property Properties As AuthenticationProperties

        Friend Sub New(context As IOwinContext, identity As ClaimsIdentity, properties As AuthenticationProperties)
            OwinContext = context
            Me.Identity = identity
            Me.Properties = properties
        End Sub

        Public Sub ReplaceIdentity(identity As ClaimsIdentity)
            Me.Identity = identity
        End Sub

        Public Sub RejectIdentity()
            Identity = Nothing
        End Sub
    End Class

    Public Class CookieAuthenticationProvider
        Public Property OnValidateIdentity As Func(Of CookieValidateIdentityContext, Task) = Function(c) Task.FromResult(0)
    End Class

    Public Class CookieAuthenticationOptions
        ''' <summary>
        ''' This stub signs the cookie with a key drawn anew for each process and does not encrypt
        ''' it, so the claims can be read from the base64 payload and every cookie fails its check
        ''' after a restart. Katana's cookie middleware instead protects the ticket through the
        ''' application's data protection provider.
        ''' </summary>
        Private Shared ReadOnly Key As Byte() = NewKey()
        Public Property AuthenticationType As String = "Cookies"
        Public Property AuthenticationMode As AuthenticationMode = AuthenticationMode.Active
        Public Property LoginPath As PathString
        ''' <summary>
        ''' The stub has no SlidingExpiration, so a cookie is never reissued and lapses
        ''' ExpireTimeSpan after sign-in. In Katana, sliding expiration is on by default and renews
        ''' the cookie once more than half its span has passed.
        ''' </summary>
        Public Property ExpireTimeSpan As TimeSpan = TimeSpan.FromDays(14)
        Public Property Provider As New CookieAuthenticationProvider()

        Private Shared Function NewKey() As Byte()
            Dim bytes(31) As Byte
            RandomNumberGenerator.Create().GetBytes(bytes)
            Return bytes
        End Function

        Private ReadOnly Property CookieName As String
            Get
                Return ".AspNet." & AuthenticationType
            End Get
        End Property

        Private Shared Function Sign(payload As String) As String
            Using hmac As New HMACSHA256(Key)
                Return Convert.ToBase64String(hmac.ComputeHash(Text.Encoding.UTF8.GetBytes(payload)))
            End Using
        End Function

        ''' <summary>Payload: issued ticks, persistent flag, then one claim type and value per pair of lines.</summary>
        Friend Sub WriteCookie(http As HttpContext, identity As ClaimsIdentity, properties As AuthenticationProperties)
            Dim issued = DateTimeOffset.UtcNow
            If properties IsNot Nothing Then properties.IssuedUtc = issued
            Dim persistent = properties IsNot Nothing AndAlso properties.IsPersistent
            Dim lines = {issued.UtcTicks.ToString(), persistent.ToString()}.Concat(identity.Claims.SelectMany(Function(c) {c.Type, c.Value}))
            Dim payload = Convert.ToBase64String(Text.Encoding.UTF8.GetBytes(String.Join(vbLf, lines)))
            ' The stub never sets Secure on the cookie. Katana's default CookieSecure of
            ' SameAsRequest marks it Secure when the request came over HTTPS.
            Dim cookie As New HttpCookie(CookieName, payload & "." & Sign(payload)) With {.HttpOnly = True, .Path = "/"}
            If persistent Then cookie.Expires = issued.Add(ExpireTimeSpan).UtcDateTime
            http.Response.Cookies.Set(cookie)
        End Sub

        Friend Sub ClearCookie(http As HttpContext)
            http.Response.Cookies.Set(New HttpCookie(CookieName, "") With {.Expires = New DateTime(2000, 1, 1), .Path = "/"})
        End Sub

        Friend Sub Authenticate(owin As OwinContext)
            Dim cookie = owin.Http.Request.Cookies(CookieName)
            If cookie Is Nothing OrElse AuthenticationMode <> AuthenticationMode.Active Then Return
            Dim parts = cookie.Value.Split("."c)
            If parts.Length <> 2 OrElse parts(1) <> Sign(parts(0)) Then Return
            Dim lines = Text.Encoding.UTF8.GetString(Convert.FromBase64String(parts(0))).Split(ChrW(10))
            Dim properties As New AuthenticationProperties With {
                .IssuedUtc = New DateTimeOffset(Long.Parse(lines(0)), TimeSpan.Zero), .IsPersistent = Boolean.Parse(lines(1))}
            If properties.IssuedUtc.Value.Add(ExpireTimeSpan) < DateTimeOffset.UtcNow Then Return
            Dim identity As New ClaimsIdentity(AuthenticationType)
            For i = 2 To lines.Length - 2 Step 2
                identity.AddClaim(New Claim(lines(i), lines(i + 1)))
            Next
            Dim context As New CookieValidateIdentityContext(owin, identity, properties)
            Provider.OnValidateIdentity(context).Wait()
            If context.Identity Is Nothing Then
                ClearCookie(owin.Http)
            Else
                owin.Http.User = New ClaimsPrincipal(context.Identity)
            End If
        End Sub

        Friend Sub Challenge(http As HttpContext)
            If http.Response.StatusCode <> 401 OrElse LoginPath Is Nothing OrElse AuthenticationMode <> AuthenticationMode.Active Then Return
            http.Response.ClearContent()
            http.Response.Redirect(LoginPath.Value & "?ReturnUrl=" & HttpUtility.UrlEncode(http.Request.RawUrl), False)
        End Sub
    End Class
End Namespace

Namespace Microsoft.Owin.Host.SystemWeb
    ''' <summary>Register in web.config; owin:appStartup names the class whose Configuration(app) runs once.</summary>
    Public Class OwinHttpModule
        Implements IHttpModule
        Private Shared builder As AppBuilder

        Private Class AppBuilder
            Implements IAppBuilder
            Public ReadOnly Middleware As New List(Of Object)
            Public Function Use(item As Object, ParamArray args As Object()) As IAppBuilder Implements IAppBuilder.Use
                Middleware.Add(item)
                Return Me
            End Function
        End Class

        Public Sub Init(app As HttpApplication) Implements IHttpModule.Init
            SyncLock GetType(OwinHttpModule)
                If builder Is Nothing Then
                    Dim startup = BuildManager.GetType(Global.System.Configuration.ConfigurationManager.AppSettings("owin:appStartup"), True)
                    Dim created As New AppBuilder()
                    startup.GetMethod("Configuration").Invoke(Activator.CreateInstance(startup), {created})
                    builder = created
                End If
            End SyncLock
            AddHandler app.AuthenticateRequest, AddressOf OnAuthenticate
            AddHandler app.EndRequest, AddressOf OnEnd
        End Sub

        Private Sub OnAuthenticate(sender As Object, e As EventArgs)
            Dim http = DirectCast(sender, HttpApplication).Context
            Dim owin = DirectCast(http.GetOwinContext(), OwinContext)
            For Each item In builder.Middleware
                If TypeOf item Is CookieAuthenticationOptions Then
                    owin.Cookies.Add(DirectCast(item, CookieAuthenticationOptions))
                    DirectCast(item, CookieAuthenticationOptions).Authenticate(owin)
                Else
                    DirectCast(item, Action(Of IOwinContext))(owin)
                End If
            Next
        End Sub

        Private Sub OnEnd(sender As Object, e As EventArgs)
            Dim http = DirectCast(sender, HttpApplication).Context
            Dim owin = TryCast(http.Items(GetType(OwinContext)), OwinContext)
            If owin Is Nothing Then Return
            For Each options In owin.Cookies
                options.Challenge(http)
            Next
            owin.DisposeAll()
        End Sub

        Public Sub Dispose() Implements IHttpModule.Dispose
        End Sub
    End Class
End Namespace

Namespace Global.System.Web
    Public Module HttpContextExtensions
        <System.Runtime.CompilerServices.Extension>
        Public Function GetOwinContext(context As HttpContext) As IOwinContext
            If context.Items(GetType(OwinContext)) Is Nothing Then context.Items(GetType(OwinContext)) = New OwinContext(context)
            Return DirectCast(context.Items(GetType(OwinContext)), OwinContext)
        End Function
    End Module
End Namespace
