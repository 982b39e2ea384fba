''' <summary>
''' On every load, redirects three specific signed-in user names to the RH employee summary page;
''' any other user, anonymous included, stays on this page.
''' </summary>
Public Class _Default
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        RedirectRules()

    End Sub

    Private Sub RedirectRules()

        Select Case Context.User.Identity.Name
            Case "laura.vidal"
                Response.Redirect("RH/RH_Empleados_Resumen.aspx")
            Case "carmen.ortiz"
                Response.Redirect("RH/RH_Empleados_Resumen.aspx")
            Case "elena.robles"
                Response.Redirect("RH/RH_Empleados_Resumen.aspx")

        End Select

    End Sub
End Class
