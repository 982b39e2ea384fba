Imports System.Net

<Collection("app")>
Public Class RouteTests
    Private ReadOnly app As AppFixture

    Public Sub New(app As AppFixture)
        Me.app = app
    End Sub

    <Fact>
    Public Sub ExtensionlessAspxApiAndMvcRoutes()
        Dim client = app.NewClient()
        ' The extensionless path is served by the same page as Contact.aspx, which the next
        ' request still reaches directly.
        Assert.Contains("<h2>Contacto</h2>", app.GetPage(client, "/Contact"))
        Assert.Contains("Resumen de empleados", app.GetPage(client, "/RH/RH_Empleados_Resumen"))
        Assert.Equal(HttpStatusCode.OK, client.GetAsync(app.BaseUrl & "/Contact.aspx").Result.StatusCode)
        Dim api = client.GetAsync(app.BaseUrl & "/api/anything").Result
        Assert.Equal(HttpStatusCode.NotFound, api.StatusCode)
        ' The Web API's own not-found message shows the /api prefix is routed to Web API, not to a
        ' page.
        Assert.Contains("No HTTP resource was found", api.Content.ReadAsStringAsync().Result)
        Dim mvc = client.GetAsync(app.BaseUrl & "/Anything/Index").Result
        Assert.Equal(HttpStatusCode.NotFound, mvc.StatusCode)
        ' The DefaultControllerFactory text in the 404 shows an unknown path in controller/action
        ' form is handled by MVC routing.
        Assert.Contains("System.Web.Mvc.DefaultControllerFactory", mvc.Content.ReadAsStringAsync().Result)
    End Sub

    <Fact>
    Public Sub MobileBrowserGetsTheMobileMasterUntilItSwitches()
        Dim client = app.NewClient()
        ' A mobile device user agent makes the site serve the mobile master.
        client.DefaultRequestHeaders.UserAgent.ParseAdd("Mozilla/5.0 (iPod; U; CPU iPhone OS 2_2 like Mac OS X; en-us) AppleWebKit/525.18.1 (KHTML, like Gecko) Mobile/5H11")
        Dim mobile = app.GetPage(client, "/Default.aspx")
        ' Matched in the encoded form the page emits, with ó written as &#243;.
        Assert.Contains("Vista m&#243;vil", mobile)
        Assert.DoesNotContain("</footer>", mobile)
        ' The href is HTML-decoded because ampersands in its query string are encoded in the
        ' markup.
        Dim link = WebUtility.HtmlDecode(Text.RegularExpressions.Regex.Match(mobile, "<a href=""([^""]*)"">Cambiar a vista de escritorio").Groups(1).Value)
        Dim switched = client.GetAsync(app.BaseUrl & link).Result
        Assert.Equal("/Default.aspx", switched.Headers.Location.ToString())
        ' The switch sticks for this client on later requests, and on other pages too.
        Assert.Contains("</footer>", app.GetPage(client, "/Default.aspx"))
        Assert.Contains("</footer>", app.GetPage(client, "/Contact"))
    End Sub
End Class
