Option Strict On
Option Explicit On


Partial Public Class SiteMaster

    '''<summary>
    '''Control MN_RH.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents MN_RH As Global.System.Web.UI.HtmlControls.HtmlAnchor

    '''<summary>
    '''Control MN_RH_Empleados_Cont.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents MN_RH_Empleados_Cont As Global.System.Web.UI.HtmlControls.HtmlAnchor

    '''<summary>
    '''Control MN_RH_Empleados_Update.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents MN_RH_Empleados_Update As Global.System.Web.UI.HtmlControls.HtmlAnchor

    '''<summary>
    '''Control mn_comprobaciones.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents mn_comprobaciones As Global.System.Web.UI.HtmlControls.HtmlAnchor

    '''<summary>
    '''Control mn_comprobaciones_A.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents mn_comprobaciones_A As Global.System.Web.UI.HtmlControls.HtmlAnchor

    '''<summary>
    '''Control mn_config.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents mn_config As Global.System.Web.UI.HtmlControls.HtmlAnchor

    '''<summary>
    '''Control mn_empresas.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents mn_empresas As Global.System.Web.UI.HtmlControls.HtmlAnchor

    '''<summary>
    '''Control mn_cc.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents mn_cc As Global.System.Web.UI.HtmlControls.HtmlAnchor

    '''<summary>
    '''Control mn_reglas.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents mn_reglas As Global.System.Web.UI.HtmlControls.HtmlAnchor

    '''<summary>
    '''Control mn_usuarios.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents mn_usuarios As Global.System.Web.UI.HtmlControls.HtmlAnchor

    '''<summary>
    '''Control mn_roles.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents mn_roles As Global.System.Web.UI.HtmlControls.HtmlAnchor

    '''<summary>
    '''Control mn_TI.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents mn_TI As Global.System.Web.UI.HtmlControls.HtmlAnchor

    '''<summary>
    '''Control mn_pruebas.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents mn_pruebas As Global.System.Web.UI.HtmlControls.HtmlAnchor

    '''<summary>
    '''Control mn_edo_civil.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents mn_edo_civil As Global.System.Web.UI.HtmlControls.HtmlAnchor

    '''<summary>
    '''Control MainContent.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents MainContent As Global.System.Web.UI.WebControls.ContentPlaceHolder
End Class
