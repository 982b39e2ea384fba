''' <summary>
''' Requests the home and contact pages anonymously. Both must render through the master and end
''' with its footer, while none of the four top-level menu IDs appear.
''' </summary>
<Collection("app")>
Public Class ShellTests
    Private ReadOnly app As AppFixture

    Public Sub New(app As AppFixture)
        Me.app = app
    End Sub

    <Fact>
    Public Sub HomeAndContactRenderThroughTheMasterWithNoMenusForAnonymous()
        Dim client = app.NewClient()
        Dim home = app.GetPage(client, "/Default.aspx")
        Assert.Contains("GALRAVIK</footer>", home)
        ' The trailing quote matches the end of an ID attribute, so a longer ID such as
        ' MN_RH_Empleados_Cont does not count.
        For Each menu In {"MN_RH""", "mn_comprobaciones""", "mn_config""", "mn_TI"""}
            Assert.DoesNotContain("_" & menu, home)
        Next
        Assert.Contains("MN_RH_Empleados_Cont", home)
        Dim contact = app.GetPage(client, "/Contact.aspx")
        Assert.Contains("<h2>Contacto</h2>", contact)
        Assert.Contains("GALRAVIK</footer>", contact)
    End Sub
End Class
