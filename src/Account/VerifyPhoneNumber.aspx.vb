' Confirms a phone number for the signed-in user. Page load copies the number from the query
' string into a hidden field. The click handler checks the typed code against that number through
' the per-request user manager. On success it signs the user in again and redirects to the manage
' page; otherwise it leaves a model-state error.
Imports System.Web
Imports Microsoft.AspNet.Identity
Imports Microsoft.AspNet.Identity.EntityFramework
Imports Microsoft.AspNet.Identity.Owin

Public Class VerifyPhoneNumber
    Inherits System.Web.UI.Page

    Protected WithEvents ErrorMessage As Global.System.Web.UI.WebControls.Literal
    Protected WithEvents PhoneNumber As Global.System.Web.UI.WebControls.HiddenField
    Protected WithEvents Code As Global.System.Web.UI.WebControls.TextBox

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Dim manager = Context.GetOwinContext().GetUserManager(Of ApplicationUserManager)()
        Dim phone = Request.QueryString("PhoneNumber")
        ' Generar el token
        Dim token As String = manager.GenerateChangePhoneNumberToken(User.Identity.GetUserId(), phone)
        ' Page load also runs on postbacks, so this field is refilled from the query string before
        ' Code_Click reads it.
        PhoneNumber.Value = phone
    End Sub

    Protected Sub Code_Click(ByVal sender As Object, ByVal e As EventArgs)
        If Not ModelState.IsValid Then
            ModelState.AddModelError("", "Invalid code")
            Return
        End If

        Dim manager = Context.GetOwinContext().GetUserManager(Of ApplicationUserManager)()
        Dim signInManager = Context.GetOwinContext().Get(Of ApplicationSignInManager)()
        ' Validar el token telefónico
        Dim result As IdentityResult = manager.ChangePhoneNumber(User.Identity.GetUserId(), PhoneNumber.Value, Code.Text)

        If result.Succeeded Then
            Dim appUser = manager.FindById(User.Identity.GetUserId())
            If appUser IsNot Nothing Then
                signInManager.SignIn(appUser, isPersistent:=False, rememberBrowser:=False)
                ' The redirect ends the response, so the failure message below is reached only
                ' when the change fails or the user is not found.
                Response.Redirect("/Account/Manage?m=AddPhoneNumberSuccess")
            End If
        End If
        ' Si hemos llegado a este punto, es que se ha producido un error
        ModelState.AddModelError("", "Failed to verify phone")
    End Sub
End Class
