Imports Microsoft.AspNet.Identity
Imports Microsoft.AspNet.Identity.Owin
Imports Microsoft.Owin
Imports Microsoft.Owin.Security.Cookies
Imports Owin

''' <summary>
''' OWIN startup. The cookie is checked against the user's security stamp every 30 minutes, so a
''' password change ends other sessions within that time.
''' </summary>
Public Class Startup
    ' Para obtener más información sobre cómo configurar la autenticación, visite http://go.microsoft.com/fwlink/?LinkID=301864
    Public Sub ConfigureAuth(ByVal app As IAppBuilder)
        ' Configurar el contexto de la base de datos, el administrador de usuarios y el administrador de inicios de sesión para usar una única instancia por solicitud
        app.CreatePerOwinContext(Of ApplicationDbContext)(AddressOf ApplicationDbContext.Create)
        ' Keep this order. Each factory reads the object registered on the line before it from the
        ' OWIN context.
        app.CreatePerOwinContext(Of ApplicationUserManager)(AddressOf ApplicationUserManager.Create)
        app.CreatePerOwinContext(Of ApplicationSignInManager)(AddressOf ApplicationSignInManager.Create)

        ' Permitir que la aplicación use una cookie para almacenar información del usuario que inició sesión
        ' y usar una cookie para almacenar temporalmente información sobre un usuario que inició sesión con un proveedor de inicio de sesión de terceros
        ' Configurar la cookie de inicio de sesión
        app.UseCookieAuthentication(New CookieAuthenticationOptions() With {
            .AuthenticationType = DefaultAuthenticationTypes.ApplicationCookie,
            .LoginPath = New PathString("/Account/Login"),
            .Provider = New CookieAuthenticationProvider() With {
                .OnValidateIdentity = SecurityStampValidator.OnValidateIdentity(Of ApplicationUserManager, ApplicationUser)(
                    validateInterval:=TimeSpan.FromMinutes(30),
                    regenerateIdentity:=Function(manager, user) user.GenerateUserIdentityAsync(manager))
            }
        })

        ' Use una cookie para almacenar temporalmente información de un usuario que inicie sesión con un proveedor de inicio de sesión de terceros
        app.UseExternalSignInCookie(DefaultAuthenticationTypes.ExternalCookie)
        ' Permitir que la aplicación verifique el segundo factor al iniciar sesión y permitir que un usuario recuerde el segundo factor de su navegador
        ' Administre el proceso para introducir un código en el navegador con cookies
        app.UseTwoFactorSignInCookie(DefaultAuthenticationTypes.TwoFactorCookie, TimeSpan.FromMinutes(5))
        ' The partial sign-in cookie above lasts five minutes, so the second-factor code must be
        ' entered within that time.
        app.UseTwoFactorRememberBrowserCookie(DefaultAuthenticationTypes.TwoFactorRememberBrowserCookie)
    End Sub

    ''' <summary>
    ''' The method OWIN calls at startup.
    ''' </summary>
    Public Sub Configuration(ByVal app As IAppBuilder)
        ConfigureAuth(app)
    End Sub
End Class
