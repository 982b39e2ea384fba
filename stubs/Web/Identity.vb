' Stand-in for Microsoft.AspNet.Identity, Microsoft.AspNet.Identity.EntityFramework and
' Microsoft.AspNet.Identity.Owin, which are not served here: users in table AspNetUsers through Entity
' Framework, salted password hashes, lockout, phone-number codes and the cookie sign-in.
Imports System.Data.Entity
Imports System.Security.Claims
Imports System.Security.Cryptography
Imports System.Security.Principal
Imports Microsoft.AspNet.Identity
Imports Microsoft.AspNet.Identity.EntityFramework
Imports Microsoft.AspNet.Identity.Owin
Imports Microsoft.Owin
Imports Microsoft.Owin.Security
Imports Microsoft.Owin.Security.Cookies
Imports Owin

Namespace Microsoft.AspNet.Identity
    ''' <summary>
    ''' Empty here; the library's IdentityMessage carries Destination, Subject and Body for the
    ''' email and SMS services.
    ''' </summary>
    Public Class IdentityMessage
    End Class

    Public Interface IIdentityMessageService
        Function SendAsync(message As IdentityMessage) As Task
    End Interface

    Public Module DefaultAuthenticationTypes
        Public Const ApplicationCookie As String = "ApplicationCookie"
        Public Const ExternalCookie As String = "ExternalCookie"
        Public Const TwoFactorCookie As String = "TwoFactorCookie"
        Public Const TwoFactorRememberBrowserCookie As String = "TwoFactorRememberBrowser"
    End Module

    Public Class IdentityResult
        Public ReadOnly Property Errors As IEnumerable(Of String)
        Public ReadOnly Property Succeeded As Boolean
        Public Shared ReadOnly Property Success As New IdentityResult()

        Private Sub New()
            Errors = {}
            Succeeded = True
        End Sub

        Public Sub New(ParamArray errors As String())
            Me.Errors = errors
        End Sub
    End Class

    Public Interface IUserStore(Of TUser)
        Function FindById(userId As String) As TUser
        Function FindByName(userName As String) As TUser
        Function FindByEmail(email As String) As TUser
        Sub Update(user As TUser)
    End Interface

    Public Class UserValidator(Of TUser As IdentityUser)
        Private ReadOnly manager As UserManager(Of TUser)
        Public Property AllowOnlyAlphanumericUserNames As Boolean = True
        Public Property RequireUniqueEmail As Boolean

        Public Sub New(manager As UserManager(Of TUser))
            Me.manager = manager
        End Sub

        Public Function Validate(user As TUser) As IdentityResult
            If String.IsNullOrWhiteSpace(user.UserName) Then Return New IdentityResult("Name cannot be null or empty.")
            If AllowOnlyAlphanumericUserNames AndAlso Not Text.RegularExpressions.Regex.IsMatch(user.UserName, "^[A-Za-z0-9@_.]+$") Then
                Return New IdentityResult("User name " & user.UserName & " is invalid, can only contain letters or digits.")
            End If
            If RequireUniqueEmail Then
                If String.IsNullOrWhiteSpace(user.Email) Then Return New IdentityResult("Email cannot be null or empty.")
                Dim owner = manager.Store.FindByEmail(user.Email)
                If owner IsNot Nothing AndAlso owner.Id <> user.Id Then Return New IdentityResult("Email '" & user.Email & "' is already taken.")
            End If
            Return IdentityResult.Success
        End Function
    End Class

    ''' <summary>
    ''' Settings only: nothing in this stub reads them, while the library checks a new password
    ''' against them.
    ''' </summary>
    Public Class PasswordValidator
        Public Property RequiredLength As Integer
        Public Property RequireNonLetterOrDigit As Boolean
        Public Property RequireDigit As Boolean
        Public Property RequireLowercase As Boolean
        Public Property RequireUppercase As Boolean
    End Class

    ''' <summary>
    ''' Settings only, with no code of their own; the phone codes come from UserManager.PhoneCode,
    ''' while the library's providers make and check their tokens themselves.
    ''' </summary>
    Public Class PhoneNumberTokenProvider(Of TUser)
        Public Property MessageFormat As String
    End Class

    Public Class EmailTokenProvider(Of TUser)
        Public Property Subject As String
        Public Property BodyFormat As String
    End Class

    Public Class UserManager(Of TUser As IdentityUser)
        Implements IDisposable
        Friend ReadOnly Store As IUserStore(Of TUser)
        Private ReadOnly twoFactorProviders As New Dictionary(Of String, Object)
        Public Property UserValidator As UserValidator(Of TUser)
        Public Property PasswordValidator As PasswordValidator
        Public Property UserLockoutEnabledByDefault As Boolean
        Public Property DefaultAccountLockoutTimeSpan As TimeSpan = TimeSpan.Zero
        Public Property MaxFailedAccessAttemptsBeforeLockout As Integer
        Public Property EmailService As IIdentityMessageService
        Public Property SmsService As IIdentityMessageService
        Public Property UserTokenProvider As Object

        Public Sub New(store As IUserStore(Of TUser))
            Me.Store = store
            UserValidator = New UserValidator(Of TUser)(Me)
        End Sub

        Public Sub RegisterTwoFactorProvider(twoFactorProvider As String, provider As Object)
            twoFactorProviders(twoFactorProvider) = provider
        End Sub

        Public Function FindById(userId As String) As TUser
            Return Store.FindById(userId)
        End Function

        Public Function FindByName(userName As String) As TUser
            Return Store.FindByName(userName)
        End Function

        Private Function Update(user As TUser) As IdentityResult
            Dim result = UserValidator.Validate(user)
            If result.Succeeded Then Store.Update(user)
            Return result
        End Function

        Public Function CreateIdentityAsync(user As TUser, authenticationType As String) As Task(Of ClaimsIdentity)
            ' Only three claims; the library also adds an identity-provider claim and one claim
            ' for each of the user's roles.
            Dim identity As New ClaimsIdentity(authenticationType)
            identity.AddClaim(New Claim(ClaimTypes.NameIdentifier, user.Id))
            identity.AddClaim(New Claim(ClaimTypes.Name, user.UserName))
            identity.AddClaim(New Claim("AspNet.Identity.SecurityStamp", If(user.SecurityStamp, "")))
            Return Task.FromResult(identity)
        End Function

        ''' <summary>PBKDF2 (HMAC-SHA1, 1000 rounds): base64 of a 0 byte, 16 bytes of salt and 32 of key.</summary>
        Public Function CheckPassword(user As TUser, password As String) As Boolean
            If user.PasswordHash Is Nothing OrElse password Is Nothing Then Return False
            Dim stored = Convert.FromBase64String(user.PasswordHash)
            If stored.Length <> 49 OrElse stored(0) <> 0 Then Return False
            Using kdf As New Rfc2898DeriveBytes(password, stored.Skip(1).Take(16).ToArray(), 1000)
                Return kdf.GetBytes(32).SequenceEqual(stored.Skip(17))
            End Using
        End Function

        Public Function IsLockedOut(user As TUser) As Boolean
            Return user.LockoutEnabled AndAlso user.LockoutEndDateUtc.HasValue AndAlso user.LockoutEndDateUtc.Value > DateTime.UtcNow
        End Function

        Public Function AccessFailed(user As TUser) As IdentityResult
            user.AccessFailedCount += 1
            If user.AccessFailedCount >= MaxFailedAccessAttemptsBeforeLockout Then
                user.LockoutEndDateUtc = DateTime.UtcNow.Add(DefaultAccountLockoutTimeSpan)
                user.AccessFailedCount = 0
            End If
            Return Update(user)
        End Function

        Public Function ResetAccessFailedCount(user As TUser) As IdentityResult
            user.AccessFailedCount = 0
            Return Update(user)
        End Function

        ''' <summary>A six-digit time-based code (RFC 6238, three-minute steps) keyed by the user's security stamp.</summary>
        Private Shared Function PhoneCode(user As TUser, phoneNumber As String, timeStep As Long) As String
            Using hmac As New HMACSHA1(Text.Encoding.Unicode.GetBytes(If(user.SecurityStamp, "")))
                Dim stepBytes = BitConverter.GetBytes(Net.IPAddress.HostToNetworkOrder(timeStep))
                Dim hash = hmac.ComputeHash(stepBytes.Concat(Text.Encoding.UTF8.GetBytes("PhoneNumber:" & phoneNumber)).ToArray())
                Dim offset = hash(hash.Length - 1) And &HF
                Dim binary = (CInt(hash(offset) And &H7F) << 24) Or (CInt(hash(offset + 1)) << 16) Or (CInt(hash(offset + 2)) << 8) Or hash(offset + 3)
                Return (binary Mod 1000000).ToString("D6")
            End Using
        End Function

        Private Shared Function CurrentTimeStep() As Long
            Return CLng(Math.Floor((DateTime.UtcNow - New DateTime(1970, 1, 1)).TotalMinutes / 3))
        End Function

        Public Function GenerateChangePhoneNumberToken(userId As String, phoneNumber As String) As String
            Return PhoneCode(FindById(userId), phoneNumber, CurrentTimeStep())
        End Function

        Public Function ChangePhoneNumber(userId As String, phoneNumber As String, token As String) As IdentityResult
            Dim user = FindById(userId)
            Dim now = CurrentTimeStep()
            If user Is Nothing OrElse Not Enumerable.Range(-2, 5).Any(Function(i) PhoneCode(user, phoneNumber, now + i) = token) Then
                Return New IdentityResult("Invalid token.")
            End If
            user.PhoneNumber = phoneNumber
            user.PhoneNumberConfirmed = True
            user.SecurityStamp = Guid.NewGuid().ToString()
            Return Update(user)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            TryCast(Store, IDisposable)?.Dispose()
        End Sub
    End Class

    Public Module IdentityExtensions
        <System.Runtime.CompilerServices.Extension>
        Public Function GetUserId(identity As IIdentity) As String
            Return TryCast(identity, ClaimsIdentity)?.FindFirst(ClaimTypes.NameIdentifier)?.Value
        End Function
    End Module
End Namespace

Namespace Microsoft.AspNet.Identity.EntityFramework
    Public Class IdentityUser
        Public Property Id As String = Guid.NewGuid().ToString()
        Public Property UserName As String
        Public Property Email As String
        Public Property EmailConfirmed As Boolean
        Public Property PasswordHash As String
        Public Property SecurityStamp As String
        Public Property PhoneNumber As String
        Public Property PhoneNumberConfirmed As Boolean
        Public Property TwoFactorEnabled As Boolean
        Public Property LockoutEndDateUtc As DateTime?
        Public Property LockoutEnabled As Boolean
        Public Property AccessFailedCount As Integer
    End Class

    Public Class IdentityDbContext(Of TUser As IdentityUser)
        Inherits DbContext

        Public Sub New(nameOrConnectionString As String, throwIfV1Schema As Boolean)
            MyBase.New(nameOrConnectionString)
        End Sub

        Public Overridable Property Users As DbSet(Of TUser)

        ''' <summary>
        ''' Only AspNetUsers is mapped and throwIfV1Schema is ignored; the library's context also
        ''' maps the role, claim and login tables.
        ''' </summary>
        Protected Overrides Sub OnModelCreating(modelBuilder As DbModelBuilder)
            modelBuilder.Entity(Of TUser)().ToTable("AspNetUsers")
        End Sub
    End Class

    Public Class UserStore(Of TUser As IdentityUser)
        Implements IUserStore(Of TUser)
        Private ReadOnly context As IdentityDbContext(Of TUser)

        Public Sub New(context As DbContext)
            ' Throws InvalidCastException for any other DbContext, where the library's UserStore
            ' takes any context and uses its set of TUser.
            Me.context = DirectCast(context, IdentityDbContext(Of TUser))
        End Sub

        Public Function FindById(userId As String) As TUser Implements IUserStore(Of TUser).FindById
            Return context.Users.FirstOrDefault(Function(u) u.Id = userId)
        End Function

        Public Function FindByName(userName As String) As TUser Implements IUserStore(Of TUser).FindByName
            ' The names are compared exactly, as the database compares them; the library compares
            ' them upper-cased, so it ignores case.
            Return context.Users.FirstOrDefault(Function(u) u.UserName = userName)
        End Function

        Public Function FindByEmail(email As String) As TUser Implements IUserStore(Of TUser).FindByEmail
            Return context.Users.FirstOrDefault(Function(u) u.Email = email)
        End Function

        Public Sub Update(user As TUser) Implements IUserStore(Of TUser).Update
            ' The user argument is not used: SaveChanges writes whatever the context tracks, while
            ' the library first marks that user as modified.
            context.SaveChanges()
        End Sub
    End Class
End Namespace

Namespace Microsoft.AspNet.Identity.Owin
    Public Class IdentityFactoryOptions(Of T)
        Public Property DataProtectionProvider As IDataProtectionProvider
    End Class

    Public Class DataProtectorTokenProvider(Of TUser)
        ''' <summary>
        ''' The protector is ignored and no tokens are made.
        ''' </summary>
        Public Sub New(protector As IDataProtector)
        End Sub
    End Class

    ''' <summary>
    ''' No RequiresVerification: PasswordSignIn never asks for a second factor, even for a user with
    ''' TwoFactorEnabled, unlike the library.
    ''' </summary>
    Public Enum SignInStatus
        Success
        LockedOut
        Failure
    End Enum

    Public Class SignInManager(Of TUser As IdentityUser, TKey)
        Implements IDisposable
        Public Property UserManager As UserManager(Of TUser)
        Public Property AuthenticationManager As IAuthenticationManager
        Public Property AuthenticationType As String = DefaultAuthenticationTypes.ApplicationCookie

        Public Sub New(userManager As UserManager(Of TUser), authenticationManager As IAuthenticationManager)
            Me.UserManager = userManager
            Me.AuthenticationManager = authenticationManager
        End Sub

        Public Overridable Function CreateUserIdentityAsync(user As TUser) As Task(Of ClaimsIdentity)
            Return UserManager.CreateIdentityAsync(user, AuthenticationType)
        End Function

        ''' <summary>
        ''' rememberBrowser is ignored; the library then also signs in a TwoFactorRememberBrowser
        ''' identity.
        ''' </summary>
        Public Sub SignIn(user As TUser, isPersistent As Boolean, rememberBrowser As Boolean)
            Dim identity = CreateUserIdentityAsync(user).Result
            AuthenticationManager.SignOut(DefaultAuthenticationTypes.ExternalCookie, DefaultAuthenticationTypes.TwoFactorCookie)
            AuthenticationManager.SignIn(New AuthenticationProperties With {.IsPersistent = isPersistent}, identity)
        End Sub

        Public Function PasswordSignIn(userName As String, password As String, isPersistent As Boolean, shouldLockout As Boolean) As SignInStatus
            Dim user = UserManager.FindByName(userName)
            If user Is Nothing Then Return SignInStatus.Failure
            If UserManager.IsLockedOut(user) Then Return SignInStatus.LockedOut
            If UserManager.CheckPassword(user, password) Then
                UserManager.ResetAccessFailedCount(user)
                SignIn(user, isPersistent, False)
                Return SignInStatus.Success
            End If
            If shouldLockout Then
                UserManager.AccessFailed(user)
                If UserManager.IsLockedOut(user) Then Return SignInStatus.LockedOut
            End If
            Return SignInStatus.Failure
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Module OwinContextExtensions
        <System.Runtime.CompilerServices.Extension>
        Public Function GetUserManager(Of TManager)(context As IOwinContext) As TManager
            Return context.Get(Of TManager)()
        End Function
    End Module

    Public Module SecurityStampValidator
        ''' <summary>After validateInterval the user is read again: a changed security stamp or a deleted user ends the session; otherwise the identity is made anew and the cookie reissued.</summary>
        Public Function OnValidateIdentity(Of TManager As UserManager(Of TUser), TUser As IdentityUser)(validateInterval As TimeSpan, regenerateIdentity As Func(Of TManager, TUser, Task(Of ClaimsIdentity))) As Func(Of CookieValidateIdentityContext, Task)
            Return Function(context)
                       If context.Properties.IssuedUtc.Value.Add(validateInterval) > DateTimeOffset.UtcNow Then Return Task.FromResult(0)
                       Dim manager = context.OwinContext.GetUserManager(Of TManager)()
                       Dim user = manager.FindById(context.Identity.GetUserId())
                       If user Is Nothing OrElse If(user.SecurityStamp, "") <> context.Identity.FindFirst("AspNet.Identity.SecurityStamp")?.Value Then
                           ' Only the identity is rejected; the library also signs the cookie's
                           ' authentication type out.
                           context.RejectIdentity()
                       Else
                           context.ReplaceIdentity(regenerateIdentity(manager, user).Result)
                           context.OwinContext.Authentication.SignIn(context.Properties, context.Identity)
                       End If
                       Return Task.FromResult(0)
                   End Function
        End Function
    End Module
End Namespace

Namespace Owin
    Public Module AppBuilderExtensions
        ''' <summary>The callback runs once a request, in registration order, and its result is kept on the request's context.</summary>
        <System.Runtime.CompilerServices.Extension>
        Public Function CreatePerOwinContext(Of T)(app As IAppBuilder, createCallback As Func(Of IdentityFactoryOptions(Of T), IOwinContext, T)) As IAppBuilder
            ' DataProtectionProvider stays Nothing and the object made is never disposed, while
            ' the library takes the provider from the app and disposes the object when the request
            ' ends.
            Dim options As New IdentityFactoryOptions(Of T)()
            Return app.Use(New Action(Of IOwinContext)(Sub(context) context.Set(createCallback(options, context))))
        End Function

        <System.Runtime.CompilerServices.Extension>
        Public Sub UseExternalSignInCookie(app As IAppBuilder, externalAuthenticationType As String)
            ' The library also makes this type the default sign-in type for external providers,
            ' which this stub leaves unset.
            app.UseCookieAuthentication(New CookieAuthenticationOptions With {.AuthenticationType = externalAuthenticationType, .AuthenticationMode = AuthenticationMode.Passive, .ExpireTimeSpan = TimeSpan.FromMinutes(5)})
        End Sub

        <System.Runtime.CompilerServices.Extension>
        Public Sub UseTwoFactorSignInCookie(app As IAppBuilder, authenticationType As String, expires As TimeSpan)
            app.UseCookieAuthentication(New CookieAuthenticationOptions With {.AuthenticationType = authenticationType, .AuthenticationMode = AuthenticationMode.Passive, .ExpireTimeSpan = expires})
        End Sub

        <System.Runtime.CompilerServices.Extension>
        Public Sub UseTwoFactorRememberBrowserCookie(app As IAppBuilder, authenticationType As String)
            app.UseCookieAuthentication(New CookieAuthenticationOptions With {.AuthenticationType = authenticationType, .AuthenticationMode = AuthenticationMode.Passive})
        End Sub
    End Module
End Namespace
