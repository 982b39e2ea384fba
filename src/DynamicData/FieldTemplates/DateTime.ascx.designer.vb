Option Strict On
Option Explicit On

Partial Class DateTimeField

    '''<summary>
    '''Control Literal1.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected Literal1 As Global.System.Web.UI.WebControls.Literal
End Class
