Option Strict On
Option Explicit On

Partial Class BooleanField

    '''<summary>
    '''Control CheckBox1.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected CheckBox1 As Global.System.Web.UI.WebControls.CheckBox
End Class
