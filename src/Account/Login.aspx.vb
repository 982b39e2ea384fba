Imports Microsoft.AspNet.Identity.Owin

''' <summary>
''' Signs a user in by name and password. Failures count toward the lockout that
''' ApplicationUserManager configures.
''' </summary>
Public Class Login
    Inherits System.Web.UI.Page

    Protected WithEvents FailureText As Global.System.Web.UI.WebControls.Literal
    Protected WithEvents UserName As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Password As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents LogInButton As Global.System.Web.UI.WebControls.Button

    Protected Sub LogIn(ByVal sender As Object, ByVal e As EventArgs) Handles LogInButton.Click
        Dim signInManager = Context.GetOwinContext().Get(Of ApplicationSignInManager)()
        Select Case signInManager.PasswordSignIn(UserName.Text, Password.Text, isPersistent:=False, shouldLockout:=True)
            Case SignInStatus.Success
                ' Only a path on this site is followed, so the link can't send the user elsewhere.
                Dim returnUrl = Request.QueryString("ReturnUrl")
                Response.Redirect(If(returnUrl IsNot Nothing AndAlso returnUrl.StartsWith("/") AndAlso Not returnUrl.StartsWith("//"), returnUrl, "~/"))
            Case SignInStatus.LockedOut
                FailureText.Text = "La cuenta está bloqueada. Intente de nuevo más tarde."
            Case Else
                FailureText.Text = "Usuario o contraseña no válidos."
        End Select
    End Sub
End Class
