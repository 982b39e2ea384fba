' Read-only field template that exposes its literal as the Dynamic Data control.
Partial Public Class DateTimeField
    Inherits System.Web.DynamicData.FieldTemplateUserControl

    Public Overrides ReadOnly Property DataControl() As System.Web.UI.Control
        Get
            Return Literal1
        End Get
    End Property
End Class
