''' <summary>
''' Code-behind for the contact page; its load handler does nothing.
''' </summary>
Public Class Contact
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load

    End Sub

End Class
