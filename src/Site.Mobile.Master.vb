' Mobile master page whose Load handler is empty, so it adds no behavior.
Imports System
Imports System.Web
Imports System.Web.UI

Public Partial Class Site_Mobile
    Inherits MasterPage
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
    End Sub
End Class
