' Read-only Dynamic Data template that shows a boolean field as a check box, which it exposes as
' the data control.
Imports System.Web.UI

Public Partial Class BooleanField
    Inherits System.Web.DynamicData.FieldTemplateUserControl

    Public Overrides ReadOnly Property DataControl() As System.Web.UI.Control
        Get
            Return CheckBox1
        End Get
    End Property

    Protected Overrides Sub OnDataBinding(ByVal e As EventArgs)
        MyBase.OnDataBinding(e)

        Dim currentValue As Object = FieldValue
        ' A null field value skips the assignment, so the check box keeps its markup state.
        If currentValue IsNot Nothing Then
            CheckBox1.Checked = CType(currentValue, Boolean)
        End If
    End Sub

End Class
