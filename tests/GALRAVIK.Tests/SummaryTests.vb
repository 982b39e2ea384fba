Imports System.Text.RegularExpressions

<Collection("app")>
Public Class SummaryTests
    Private ReadOnly app As AppFixture
    Private Const Url = "/RH/RH_Empleados_Resumen.aspx"

    Public Sub New(app As AppFixture)
        Me.app = app
        ' xUnit builds a new instance per test, so every test starts from this same seed. Both
        ' tables are emptied first.
        app.Sql("DELETE FROM RH_Empleados_Datos")
        app.Sql("DELETE FROM RH_Empleado_Contactos")
        Dim employees As New RH_Empleados_Datos_Manager()
        ' Zeta (E02) and Zetania (E06) share a prefix for the search. The order gives known sorts:
        ' descending starts Zetania, Zeta, Jose; ascending starts Alma, Bruno, Carla.
        Dim names = {"Bruno", "Zeta", "Carla", "Alma", "Dario", "Zetania", "Elsa", "Fabio", "Gala", "Hugo", "Irma", "Jose"}
        For i = 0 To names.Length - 1
            employees.Add("E" & (i + 1).ToString("00"), names(i), "Ruiz", "Paz", 30, 44100, "33" & i, "55" & i, "Calle", True, 1, 14, 2, 4)
        Next
        ' E99 is invalid, so it is never counted in the 12 and never listed.
        employees.Add("E99", "Invalido", "No", "Ver", 30, 44100, "0", "0", "Calle", False, 1, 14, 2, 4)
        Dim contacts As New RH_Empleado_Contactos_Manager()
        contacts.Add("Primo", "Uno", "A", "1", "2", "E01", True)
        contacts.Add("Prima", "Dos", "B", "3", "4", "E01", True)
        ' E01 gets two valid contacts and one invalid one, and E02 gets one valid contact, to
        ' check that each row lists only its own valid contacts.
        contacts.Add("Oculto", "Tres", "C", "5", "6", "E01", False)
        contacts.Add("Vecino", "Cuatro", "D", "7", "8", "E02", True)
    End Sub

    ''' <summary>Employee numbers in the order the grid shows them.</summary>
    Private Shared Function Numbers(html As String) As String()
        ' Only cells holding exactly E plus two digits are taken, in document order.
        Return Regex.Matches(html, "<td>(E\d\d)</td>").Cast(Of Match)().Select(Function(m) m.Groups(1).Value).ToArray()
    End Function

    Private Function Post(client As Net.Http.HttpClient, html As String, fields As Dictionary(Of String, String)) As String
        Return app.PostBack(client, Url, html, fields).Content.ReadAsStringAsync().Result
    End Function

    <Fact>
    Public Sub CountsPagesAndShowsEachEmployeesOwnContacts()
        Dim client = app.NewClient()
        Dim html = app.GetPage(client, Url)
        Assert.Contains("Se han registrado: 12 empleados.", html)
        ' The grid shows 10 rows per page, so page one is E01 to E10 in number order.
        Assert.Equal(Enumerable.Range(1, 10).Select(Function(i) "E" & i.ToString("00")), Numbers(html))
        ' The slices rely on each row rendering its contacts before its number cell. Text before
        ' E01's cell belongs to E01, and text between the E01 and E02 cells belongs to E02.
        Dim first = html.Substring(0, html.IndexOf("<td>E01</td>"))
        Dim second = html.Substring(first.Length, html.IndexOf("<td>E02</td>") - first.Length)
        Assert.Contains("Primo Uno A", first)
        Assert.Contains("Prima Dos B", first)
        Assert.DoesNotContain("Oculto", html)
        Assert.DoesNotContain("Vecino", first)
        Assert.Contains("Vecino Cuatro D", second)

        ' Page$2 is the grid's paging postback. Page two holds the last 2 of the 12 employees, and
        ' the count label is unchanged.
        Dim page2 = Post(client, html, New Dictionary(Of String, String) From {{"__EVENTTARGET", "ctl00$MainContent$GridView1"}, {"__EVENTARGUMENT", "Page$2"}})
        Assert.Equal({"E11", "E12"}, Numbers(page2))
        Assert.Contains("Se han registrado: 12 empleados.", page2)
        Assert.DoesNotContain("E99", page2)
    End Sub

    <Fact>
    Public Sub SearchFiltersByNameAndKeepsTheCount()
        Dim client = app.NewClient()
        Dim html = app.GetPage(client, Url)
        ' Searching "Zeta" matches E02 and E06, while the total still reads 12.
        Dim found = Post(client, html, New Dictionary(Of String, String) From {{"ctl00$MainContent$tb_nombre_buscar", "Zeta"}, {"ctl00$MainContent$btn_buscar", "Buscar"}})
        Assert.Equal({"E02", "E06"}, Numbers(found))
        Assert.Contains("Se han registrado: 12 empleados.", found)
        ' An empty search restores the full first page of 10.
        Dim all = Post(client, found, New Dictionary(Of String, String) From {{"ctl00$MainContent$tb_nombre_buscar", ""}, {"ctl00$MainContent$btn_buscar", "Buscar"}})
        Assert.Equal(10, Numbers(all).Length)
    End Sub

    <Fact>
    Public Sub SortingByAColumnFlipsDirectionOnEachClickAndHoldsAcrossPages()
        Dim client = app.NewClient()
        Dim html = app.GetPage(client, Url)
        Dim sortByName = New Dictionary(Of String, String) From {{"__EVENTTARGET", "ctl00$MainContent$GridView1"}, {"__EVENTARGUMENT", "Sort$Nombre"}}
        ' The first click sorts descending: Zetania Ruiz Paz comes before Zeta Ruiz Paz because n
        ' sorts after a space.
        Dim descending = Post(client, html, sortByName)
        Assert.Equal({"E06", "E02", "E12"}, Numbers(descending).Take(3))
        Dim ascending = Post(client, descending, sortByName)
        Assert.Equal({"E04", "E01", "E03"}, Numbers(ascending).Take(3))
        ' Paging keeps the ascending sort. The last two of the twelve names ascending are Zeta and
        ' Zetania, which gives E02 and E06.
        Dim page2 = Post(client, ascending, New Dictionary(Of String, String) From {{"__EVENTTARGET", "ctl00$MainContent$GridView1"}, {"__EVENTARGUMENT", "Page$2"}})
        Assert.Equal({"E02", "E06"}, Numbers(page2))
    End Sub
End Class
