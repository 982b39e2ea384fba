Imports System.Security.Claims
Imports System.Threading.Tasks
Imports Microsoft.AspNet.Identity
Imports Microsoft.AspNet.Identity.EntityFramework
Imports Microsoft.AspNet.Identity.Owin
Imports Microsoft.Owin
Imports Microsoft.Owin.Security
Imports Microsoft.Owin.Security.Cookies
Imports System.Security.Principal

''' <summary>
''' The signed-in user, stored in AspNetUsers.
''' </summary>
Public Class ApplicationUser
    Inherits IdentityUser

    Public Function GenerateUserIdentityAsync(ByVal manager As UserManager(Of ApplicationUser)) As Task(Of ClaimsIdentity)
        ' The cookie identity's authentication type must match the one in CookieAuthenticationOptions.
        Return manager.CreateIdentityAsync(Me, DefaultAuthenticationTypes.ApplicationCookie)
    End Function
End Class

Public Class ApplicationDbContext
    Inherits IdentityDbContext(Of ApplicationUser)

    Public Sub New()
        MyBase.New("DefaultConnection", throwIfV1Schema:=False)
    End Sub

    Public Shared Function Create() As ApplicationDbContext
        Return New ApplicationDbContext()
    End Function
End Class

''' <summary>
''' The email channel used by the "Email Code" two-factor provider.
''' </summary>
Public Class EmailService
    Implements IIdentityMessageService
    Public Function SendAsync(ByVal message As IdentityMessage) As Task Implements IIdentityMessageService.SendAsync
        ' Conecte el servicio de correo electrónico aquí para enviar el correo electrónico.
        Return Task.FromResult(0)
    End Function
End Class

''' <summary>
''' The SMS channel used by the "Phone Code" two-factor provider.
''' </summary>
Public Class SmsService
    Implements IIdentityMessageService
    Public Function SendAsync(ByVal message As IdentityMessage) As Task Implements IIdentityMessageService.SendAsync
        ' Conecte su servicio SMS aquí para enviar un mensaje de texto.
        Return Task.FromResult(0)
    End Function
End Class

' Configurar el administrador de usuarios de aplicación utilizado en esta aplicación. UserManager se define en ASP.NET Identity y se usa en la aplicación.
Public Class ApplicationUserManager
    Inherits UserManager(Of ApplicationUser)
    Public Sub New(ByVal store As IUserStore(Of ApplicationUser))
        MyBase.New(store)
    End Sub

    ''' <summary>
    ''' Created once per OWIN request. The store uses that request's ApplicationDbContext, so the
    ''' context must be registered first in Startup.
    ''' </summary>
    Public Shared Function Create(ByVal options As IdentityFactoryOptions(Of ApplicationUserManager), ByVal context As IOwinContext) As ApplicationUserManager
        ' Emails must be unique and user names may contain any characters. Passwords need at least
        ' six characters with an upper, a lower, a digit and a symbol, e.g. "Abc12!".
        Dim manager = New ApplicationUserManager(New UserStore(Of ApplicationUser)(context.[Get](Of ApplicationDbContext)()))
        ' Configurar la lógica de validación de nombres de usuario
        manager.UserValidator = New UserValidator(Of ApplicationUser)(manager) With {
            .AllowOnlyAlphanumericUserNames = False,
            .RequireUniqueEmail = True
        }

        ' Configurar la lógica de validación de contraseñas
        manager.PasswordValidator = New PasswordValidator With {
            .RequiredLength = 6,
            .RequireNonLetterOrDigit = True,
            .RequireDigit = True,
            .RequireLowercase = True,
            .RequireUppercase = True
        }

        ' Configurar las opciones predeterminadas de bloqueo de un usuario
        manager.UserLockoutEnabledByDefault = True
        ' Lockout applies to new users by default. The fifth failed attempt in a row locks the
        ' account for five minutes.
        manager.DefaultAccountLockoutTimeSpan = TimeSpan.FromMinutes(5)
        manager.MaxFailedAccessAttemptsBeforeLockout = 5

        ' Registrar proveedores de autenticación en dos fases. Esta aplicación usa un teléfono y proveedores
        ' de correo electrónico para recibir un código para comprobar el usuario
        ' Puede escribir el proveedor propio y conectarlo aquí.
        manager.RegisterTwoFactorProvider("Phone Code", New PhoneNumberTokenProvider(Of ApplicationUser) With {
            .MessageFormat = "Your security code is {0}"
        })

        ' Two-factor sign-in picks a provider by these names. {0} is replaced by the generated
        ' code.
        manager.RegisterTwoFactorProvider("Email Code", New EmailTokenProvider(Of ApplicationUser) With {
            .Subject = "Security Code",
            .BodyFormat = "Your security code is {0}"
        })

        manager.EmailService = New EmailService()
        manager.SmsService = New SmsService()
        ' With no data protection provider, no UserTokenProvider is set, so user tokens such as
        ' password reset cannot be generated.
        Dim dataProtectionProvider = options.DataProtectionProvider
        If dataProtectionProvider IsNot Nothing Then
            manager.UserTokenProvider = New DataProtectorTokenProvider(Of ApplicationUser)(dataProtectionProvider.Create("ASP.NET Identity"))
        End If

        Return manager
    End Function
End Class

' Configure the application sign-in manager which is used in this application.
Public Class ApplicationSignInManager
    Inherits SignInManager(Of ApplicationUser, String)
    Public Sub New(ByVal userManager As ApplicationUserManager, ByVal authenticationManager As IAuthenticationManager)
        MyBase.New(userManager, authenticationManager)
    End Sub

    ''' <summary>
    ''' Builds the cookie identity through ApplicationUser so sign-in and the periodic refresh in
    ''' Startup give the same claims.
    ''' </summary>
    Public Overrides Function CreateUserIdentityAsync(ByVal user As ApplicationUser) As Task(Of ClaimsIdentity)
        Return user.GenerateUserIdentityAsync(DirectCast(UserManager, ApplicationUserManager))
    End Function

    ''' <summary>
    ''' Reads the per-request user manager, so it must be registered after ApplicationUserManager.
    ''' </summary>
    Public Shared Function Create(ByVal options As IdentityFactoryOptions(Of ApplicationSignInManager), ByVal context As IOwinContext) As ApplicationSignInManager
        Return New ApplicationSignInManager(context.GetUserManager(Of ApplicationUserManager)(), context.Authentication)
    End Function
End Class
