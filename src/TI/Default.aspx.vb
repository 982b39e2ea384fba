' Page whose GetData returns CAT_RH_EdoCivil as an unexecuted query over the page's own context,
' run only when enumerated.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Public Class _Default1
    Inherits Page

    Protected _db As RENROLIO_Entities = New RENROLIO_Entities

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Public Function GetData() As IQueryable(Of CAT_RH_EdoCivil)
        Return _db.CAT_RH_EdoCivil
    End Function


End Class
