Imports System.Web
Imports System.Web.Optimization
Imports System.Web.UI

''' <summary>
''' Pages refer to these bundle paths by name, so renaming a bundle breaks every page that uses it.
''' </summary>
Public Class BundleConfig
    ' Para obtener más información sobre Bundling, visite http://go.microsoft.com/fwlink/?LinkID=303951
    Public Shared Sub RegisterBundles(ByVal bundles As BundleCollection)
        ' Files in a bundle are emitted in the order listed. In the Syncfusion bundle, jQuery must
        ' come before the plugins and ej.web.all that extend it.
        bundles.Add(New ScriptBundle("~/bundles/WebFormsJs").Include(
                    "~/Scripts/WebForms/WebForms.js",
                    "~/Scripts/WebForms/WebUIValidation.js",
                    "~/Scripts/WebForms/MenuStandards.js",
                    "~/Scripts/WebForms/Focus.js",
                    "~/Scripts/WebForms/GridView.js",
                    "~/Scripts/WebForms/DetailsView.js",
                    "~/Scripts/WebForms/TreeView.js",
                    "~/Scripts/WebForms/WebParts.js"))

        ' Ordene los scripts por dependencias sobre una base de errores evidente de Modernizr 
        bundles.Add(New ScriptBundle("~/bundles/MsAjaxJs").Include(
                    "~/Scripts/WebForms/MsAjax/MicrosoftAjax.js",
                    "~/Scripts/WebForms/MsAjax/MicrosoftAjaxApplicationServices.js",
                    "~/Scripts/WebForms/MsAjax/MicrosoftAjaxTimer.js",
                    "~/Scripts/WebForms/MsAjax/MicrosoftAjaxWebForms.js"))

        ' Utilice el control de versiones de desarrollo de Modernizr para realizar pruebas y aprender. Luego, cuando esté 
        ' preparado para la producción, utilice la herramienta Build en http://modernizr.com para seleccionar solo las pruebas que necesite
        bundles.Add(New ScriptBundle("~/bundles/modernizr").Include(
                    "~/Scripts/modernizr-*"))

        ' libreria de utilidades syncfusion
        bundles.Add(New ScriptBundle("~/bundles/Syncfusion").Include(
                    "~/Scripts/Syncfusion/jquery-1.10.2.min.js",
                    "~/Scripts/Syncfusion/jquery.easing.1.3.min.js",
                    "~/Scripts/Syncfusion/jquery.globalize.min.js",
                    "~/Scripts/jsrender.min.js",
                    "~/Scripts/Syncfusion/ej/ej.web.all.min.js"))

        ' Lets ScriptManager resolve the name "respond" to the minified file normally and to the
        ' readable file in debug mode.
        ScriptManager.ScriptResourceMapping.AddDefinition("respond", New ScriptResourceDefinition() With {
            .Path = "~/Scripts/respond.min.js",
            .DebugPath = "~/Scripts/respond.js"
        })

        ' Maps "Syncfusion" to the bundle above. With no DebugPath, debug mode serves the same
        ' bundled file.
        ScriptManager.ScriptResourceMapping.AddDefinition("Syncfusion", New ScriptResourceDefinition() With {
            .Path = "~/Bundles/Syncfusion"
        })
    End Sub
End Class
