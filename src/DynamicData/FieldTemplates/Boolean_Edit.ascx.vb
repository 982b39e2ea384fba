' Edit template for a boolean Dynamic Data column. Init fills the tooltip and label from the
' column metadata, data binding loads the current value, and ExtractValues writes the checked
' state back for the data source.
Imports System.Collections.Specialized
Imports System.ComponentModel.DataAnnotations
Imports System.Web.DynamicData
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Partial Class Boolean_EditField
    Inherits System.Web.DynamicData.FieldTemplateUserControl

    Protected Sub Page_Init(ByVal sender As Object, ByVal e As EventArgs)
        CheckBox1.ToolTip = Column.Description
        Label1.Text = Column.DisplayName
    End Sub

    Protected Overrides Sub OnDataBinding(ByVal e As EventArgs)
        MyBase.OnDataBinding(e)

        Dim currentValue As Object = FieldValue
        ' A null value leaves the check box as it was.
        If currentValue IsNot Nothing Then
            CheckBox1.Checked = CType(currentValue, Boolean)
        End If
    End Sub

    Protected Overrides Sub ExtractValues(ByVal dictionary As IOrderedDictionary)
        ' Always stores a Boolean, never null, under the column name.
        dictionary(Column.Name) = CheckBox1.Checked
    End Sub

    Public Overrides ReadOnly Property DataControl() As Control
        Get
            Return CheckBox1
        End Get
    End Property

End Class
