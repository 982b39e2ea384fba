Imports System.Net
Imports System.Net.Http
Imports System.Text.RegularExpressions
Imports System.Web
Imports Microsoft.AspNet.Identity.Owin

<Collection("app")>
Public Class SignInTests
    Private ReadOnly app As AppFixture

    Public Sub New(app As AppFixture)
        Me.app = app
    End Sub

    Private Function SignedIn(user As String) As HttpClient
        Dim client = app.NewClient()
        ' A successful sign-in answers with a 302 redirect, so any other status fails the helper
        ' early.
        Assert.Equal(HttpStatusCode.Found, app.SignIn(client, user).StatusCode)
        Return client
    End Function

    Private Shared Function Menus(html As String) As String()
        ' Each menu counts only when its ID ends right after the name, so nested IDs sharing the
        ' prefix are skipped.
        Return {"MN_RH", "mn_comprobaciones", "mn_config", "mn_TI"}.Where(Function(m) html.Contains("_" & m & """")).ToArray()
    End Function

    <Fact>
    Public Sub HomeSendsTheSummaryUsersOnAndMenusFollowTheUser()
        ' For this user the home page redirects straight to the employee summary. Contact still
        ' shows all four menus.
        Dim vidal = SignedIn("laura.vidal")
        Dim home = vidal.GetAsync(app.BaseUrl & "/Default.aspx").Result
        Assert.Equal(HttpStatusCode.Found, home.StatusCode)
        Assert.Equal("/RH/RH_Empleados_Resumen.aspx", home.Headers.Location.ToString())
        Assert.Equal(4, Menus(app.GetPage(vidal, "/Contact.aspx")).Length)

        Dim admin = SignedIn("Administrador")
        Dim adminHome = admin.GetAsync(app.BaseUrl & "/Default.aspx").Result
        ' The administrator stays on the home page, sees all four menus and the greeting.
        Assert.Equal(HttpStatusCode.OK, adminHome.StatusCode)
        Assert.Equal(4, Menus(adminHome.Content.ReadAsStringAsync().Result).Length)
        Assert.Contains("Hola, <span>Administrador</span>", adminHome.Content.ReadAsStringAsync().Result)
        ' This user is shown the RH menu alone, so the menus depend on who is signed in.
        Assert.Equal({"MN_RH"}, Menus(app.GetPage(SignedIn("elena.torres"), "/Default.aspx")))
    End Sub

    <Fact>
    Public Sub WrongPasswordSignsNobodyInAndRepeatedFailuresLockTheAccount()
        Dim client = app.NewClient()
        For i = 1 To 5
            Dim failed = app.SignIn(client, "carmen.ruiz", "Mala1!").Content.ReadAsStringAsync().Result
            ' The first four bad passwords give the generic error. The fifth locks the account.
            Assert.Contains(If(i < 5, "Usuario o contraseña no válidos.", "La cuenta está bloqueada."), WebUtility.HtmlDecode(failed))
            Assert.Empty(Menus(failed))
        Next
        ' Once locked, even the two-argument sign-in is refused with the lock message, though
        ' SignedIn uses that same call to sign in successfully.
        Assert.Contains("La cuenta está bloqueada.", WebUtility.HtmlDecode(app.SignIn(client, "carmen.ruiz").Content.ReadAsStringAsync().Result))
    End Sub

    <Fact>
    Public Sub SignOutThroughTheMasterEndsTheSession()
        Dim client = SignedIn("Administrador")
        Dim html = app.GetPage(client, "/Contact.aspx")
        ' The master's sign-out link posts back through __doPostBack. Its target is captured
        ' between the encoded apostrophes.
        Dim target = Regex.Match(html, "__doPostBack\(&#39;([^&]*)&#39;").Groups(1).Value
        app.PostBack(client, "/Contact.aspx", html, New Dictionary(Of String, String) From {{"__EVENTTARGET", target}})
        Assert.Empty(Menus(app.GetPage(client, "/Contact.aspx")))
    End Sub

    <Fact>
    Public Sub PostBackUnderAnotherTokenOrUserFails()
        Dim client = app.NewClient()
        Dim html = app.GetPage(client, "/Contact.aspx")
        ' The same HTML posted by a fresh client, without this client's cookies, gives a 500. The
        ' original client posts it fine.
        Assert.Equal(HttpStatusCode.InternalServerError, app.PostBack(app.NewClient(), "/Contact.aspx", html, New Dictionary(Of String, String)).StatusCode)
        Assert.Equal(HttpStatusCode.OK, app.PostBack(client, "/Contact.aspx", html, New Dictionary(Of String, String)).StatusCode)
        app.SignIn(client, "elena.torres")
        Dim afterSignIn = app.PostBack(client, "/Contact.aspx", html, New Dictionary(Of String, String))
        ' After the client signs in, the page's anti-XSRF token no longer matches the user, so the
        ' old HTML is rejected.
        Assert.Equal(HttpStatusCode.InternalServerError, afterSignIn.StatusCode)
        Assert.Contains("Validation of Anti-XSRF token failed.", afterSignIn.Content.ReadAsStringAsync().Result)
    End Sub

    <Fact>
    Public Sub VerifyPhoneNumberIsForSignedInUsersOnly()
        Dim anonymous = app.NewClient().GetAsync(app.BaseUrl & "/Account/VerifyPhoneNumber.aspx?PhoneNumber=5512345678").Result
        Assert.Equal(HttpStatusCode.Found, anonymous.StatusCode)
        ' Anonymous users are sent to the login page, with the path and query URL-encoded into
        ' ReturnUrl.
        Assert.EndsWith("/Account/Login?ReturnUrl=%2fAccount%2fVerifyPhoneNumber.aspx%3fPhoneNumber%3d5512345678", anonymous.Headers.Location.ToString())
        Dim html = app.GetPage(SignedIn("laura.gomez"), "/Account/VerifyPhoneNumber.aspx?PhoneNumber=5512345678")
        ' The signed-in page carries the requested number in a hidden field for the code step.
        Assert.Matches("<input type=""hidden""[^>]*PhoneNumber""[^>]*value=""5512345678""", html)
    End Sub

    ''' <summary>Code_Click's path, which Mono can't run (Page.ModelState): the code made for the number is accepted once, and the user is signed in again.</summary>
    <Fact>
    Public Sub PhoneCodeChangesTheNumberAndSignsTheUserInAgain()
        ' As web.config says for the program: no database initialization for this context.
        Data.Entity.Database.SetInitializer(Of ApplicationDbContext)(Nothing)
        ' A bare request context lets the identity classes be driven in-process, without an HTTP
        ' round trip.
        Dim context As New HttpContext(New HttpRequest("", "http://127.0.0.1/", ""), New HttpResponse(New IO.StringWriter()))
        Dim owin = context.GetOwinContext()
        owin.Set(ApplicationDbContext.Create())
        owin.Set(ApplicationUserManager.Create(New IdentityFactoryOptions(Of ApplicationUserManager)(), owin))
        ' The manager is read back through the OWIN context where it was just set.
        Dim manager = owin.GetUserManager(Of ApplicationUserManager)()
        Dim userId = manager.FindByName("elena.robles").Id
        Dim code = manager.GenerateChangePhoneNumberToken(userId, "5598765432")
        ' The code is bound to the number it was made for, so using it with another number fails.
        Assert.False(manager.ChangePhoneNumber(userId, "5500000000", code).Succeeded)
        Assert.True(manager.ChangePhoneNumber(userId, "5598765432", code).Succeeded)
        Dim user = manager.FindById(userId)
        Assert.True(user.PhoneNumberConfirmed AndAlso user.PhoneNumber = "5598765432")
        ' A successful change renews the user's security stamp, which invalidates the code, so
        ' reusing it fails.
        Assert.False(manager.ChangePhoneNumber(userId, "5598765432", code).Succeeded)
        Dim identity = ApplicationSignInManager.Create(Nothing, owin).CreateUserIdentityAsync(user).Result
        Assert.Equal("elena.robles", identity.Name)
        ' The rebuilt identity carries the current stamp, so the new sign-in matches the changed
        ' user.
        Assert.Equal(user.SecurityStamp, identity.FindFirst("AspNet.Identity.SecurityStamp").Value)
    End Sub
End Class
