''' <summary>
''' Field template with no members; all behaviour comes from the base control.
''' </summary>
Public Class Children_InsertField
    Inherits System.Web.DynamicData.FieldTemplateUserControl
End Class
