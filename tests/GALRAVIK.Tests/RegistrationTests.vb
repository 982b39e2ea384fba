Imports System.Net
Imports System.Net.Http
Imports System.Text.RegularExpressions

<Collection("app")>
Public Class RegistrationTests
    Private ReadOnly app As AppFixture
    Private Const Url = "/RH/RH_Datos_Empleado.aspx"
    ''' <summary>
    ''' ASP.NET prefixes controls inside the master's MainContent placeholder with this string. Form
    ''' field names are therefore this prefix plus the control ID.
    ''' </summary>
    Private Const Field = "ctl00$MainContent$"
    ''' <summary>
    ''' This is the exact script the page writes first after a successful save. The checks use
    ''' StartsWith, so the response must begin with it.
    ''' </summary>
    Private Const Saved = "<script language='javascript'>alert('Se ha guardado la información de manera correcta!');</script>"

    Public Sub New(app As AppFixture)
        Me.app = app
    End Sub

    Private Shared Function Options(html As String, list As String) As String()
        ' The lazy .*? with Singleline spans from this select's opening tag to its first closing
        ' tag, so only its own options are read. If the list is missing, Value is empty and the
        ' result is an empty array.
        Dim body = Regex.Match(html, "<select name=""ctl00\$MainContent\$" & list & """.*?</select>", RegexOptions.Singleline).Value
        ' HtmlDecode turns encoded accents back into text, such as Ó in NUEVO LEÓN, so plain
        ' strings can be compared.
        Return Regex.Matches(body, "<option[^>]*>([^<]*)</option>").Cast(Of Match)().Select(Function(m) WebUtility.HtmlDecode(m.Groups(1).Value)).ToArray()
    End Function

    Private Shared Function Disabled(html As String, list As String) As Boolean
        ' Only the opening tag is inspected, because that is where a disabled list carries the
        ' attribute.
        Return Regex.Match(html, "<select name=""ctl00\$MainContent\$" & list & """[^>]*>").Value.Contains("disabled=""disabled""")
    End Function

    Private Function Change(client As HttpClient, html As String, list As String, value As String) As String
        ' This mimics an auto-postback selection: __EVENTTARGET names the list whose value
        ' changed. The returned HTML is fed to the next call, so each change builds on the latest
        ' page.
        Return app.PostBack(client, Url, html, New Dictionary(Of String, String) From {{"__EVENTTARGET", Field & list}, {Field & list, value}}).Content.ReadAsStringAsync().Result
    End Function

    <Fact>
    Public Sub CombosCascadeFromStateToMunicipalityToLocality()
        Dim client = app.NewClient()
        Dim html = app.GetPage(client, Url)
        Assert.Equal({"SELECCIONE...", "SOLTERO(A)", "CASADO(A)", "DIVORCIADO(A)", "VIUDO(A)", "UNIÓN LIBRE"}, Options(html, "ddl_EdoCivil"))
        Assert.Equal({"SELECCIONE...", "JALISCO", "NUEVO LEÓN", "YUCATÁN"}, Options(html, "ddl_Estado"))
        ' Before a state is chosen, both dependent lists are rendered disabled.
        Assert.True(Disabled(html, "ddl_Municipio") AndAlso Disabled(html, "ddl_Colonia"))

        html = Change(client, html, "ddl_Estado", "19")
        Assert.Equal({"SELECCIONE...", "APODACA", "MONTERREY", "SAN PEDRO GARZA GARCÍA"}, Options(html, "ddl_Municipio"))
        Assert.False(Disabled(html, "ddl_Municipio"))
        html = Change(client, html, "ddl_Municipio", "5")
        Assert.Equal({"SELECCIONE...", "CUMBRES", "MONTERREY CENTRO"}, Options(html, "ddl_Colonia"))
        Assert.False(Disabled(html, "ddl_Colonia"))

        ' Posting the placeholder resets the cascade. Both dependent lists then hold a single
        ' "SELECCIONE" without the dots and turn disabled again.
        html = Change(client, html, "ddl_Estado", "SELECCIONE...")
        Assert.Equal({"SELECCIONE"}, Options(html, "ddl_Municipio"))
        Assert.Equal({"SELECCIONE"}, Options(html, "ddl_Colonia"))
        Assert.True(Disabled(html, "ddl_Municipio") AndAlso Disabled(html, "ddl_Colonia"))
    End Sub

    ''' <summary>Opens the form, picks state 14, municipality 2, then posts every field with the given changes.</summary>
    Private Function Submit(client As HttpClient, number As String, button As String, changes As Dictionary(Of String, String)) As HttpResponseMessage
        ' State 14 and then municipality 2 are picked first, so the municipality and colony lists
        ' are filled before the full form is posted against that page.
        Dim html = Change(client, Change(client, app.GetPage(client, Url), "ddl_Estado", "14"), "ddl_Municipio", "2")
        Dim fields As New Dictionary(Of String, String) From {
            {"NoEmp", number}, {"Nombre", "Rosa"}, {"ApePaterno", "Mena"}, {"ApeMaterno", "Lara"}, {"Edad", "31"}, {"Dir", "Calle 5"},
            {"CP", "44100"}, {"Telefono", "3311"}, {"Celular", "5511"}, {"ddl_EdoCivil", "2"}, {"ddl_Estado", "14"}, {"ddl_Municipio", "2"},
            {"ddl_Colonia", "5"}, {"c1_nombre", "Tito"}, {"c1_ApePat", "Mena"}, {"c1_ApeMat", "Ro"}, {"c1_telefono", "1"}, {"c1_celular", "2"},
            {"c2_nombre", "Lupe"}, {"c2_ApePat", "Lara"}, {"c2_ApeMat", "Sol"}, {"c2_telefono", "3"}, {"c2_celular", "4"}, {button, "x"}}
        ' Each change overrides a default field. An empty string blanks a field, which is how a
        ' missing required value is simulated.
        For Each pair In changes
            fields(pair.Key) = pair.Value
        Next
        Return app.PostBack(client, Url, html, fields.ToDictionary(Function(p) Field & p.Key, Function(p) p.Value))
    End Function

    ''' <summary>
    ''' Counts rows in a fresh context, to prove that nothing or exactly one row was saved.
    ''' </summary>
    Private Shared Function Stored(number As String) As Integer
        Return New RENROLIO_Entities().RH_Empleados_Datos.Count(Function(e) e.Emp_NoEmp = number)
    End Function

    <Fact>
    Public Sub CompleteFormSavesEmployeeAndBothContacts()
        Dim number = "R" & Guid.NewGuid().ToString("N").Substring(0, 6)
        ' The name is set to the employee number so the summary search below can find this
        ' employee alone by name.
        Dim response = Submit(app.NewClient(), number, "InsertButton", New Dictionary(Of String, String) From {{"Nombre", number}})
        Assert.StartsWith(Saved & "<script language='javascript'>window.location='http://www.empresa.example';</script>", response.Content.ReadAsStringAsync().Result)
        Dim employee = New RENROLIO_Entities().RH_Empleados_Datos.Single(Function(e) e.Emp_NoEmp = number)
        ' The posted strings arrive as integers: EdoCivil "2", Estado "14", Municipio "2", Colonia
        ' "5" become the four ids, and the colony is stored as Id_Localidad. Age "31" and postal
        ' code "44100" follow the same way.
        Assert.Equal({2, 14, 2, 5, 31, 44100}, {employee.Id_EdoCivil, employee.Id_Estado, employee.Id_Municipio, employee.Id_Localidad, employee.Emp_Edad, employee.Emp_CP})
        Dim client = app.NewClient()
        Dim summary = app.PostBack(client, "/RH/RH_Empleados_Resumen.aspx", app.GetPage(client, "/RH/RH_Empleados_Resumen.aspx"),
            New Dictionary(Of String, String) From {{Field & "tb_nombre_buscar", number}, {Field & "btn_buscar", "Buscar"}}).Content.ReadAsStringAsync().Result
        ' The summary row joins the name, here the employee number, with both surnames.
        Assert.Contains("<td>" & number & " Mena Lara</td>", summary)
        Assert.Contains("Tito Mena Ro", summary)
        Assert.Contains("Lupe Lara Sol", summary)
    End Sub

    <Fact>
    Public Sub MissingRequiredFieldSavesNothingAndSaysWhy()
        Dim number = "M" & Guid.NewGuid().ToString("N").Substring(0, 6)
        Dim response = Submit(app.NewClient(), number, "InsertButton", New Dictionary(Of String, String) From {{"c1_nombre", ""}})
        Assert.Equal(HttpStatusCode.OK, response.StatusCode)
        ' A blank first-contact name still returns 200, but its validator's message is rendered
        ' and nothing is stored.
        Assert.Matches("<span id=""[^""]*req_c1_nombre""[^>]*>Nombre: dato requerido.</span>", response.Content.ReadAsStringAsync().Result)
        Assert.Equal(0, Stored(number))
    End Sub

    <Fact>
    Public Sub StoredEmployeeNumberIsRefusedAndCancelSavesNothing()
        Dim number = "N" & Guid.NewGuid().ToString("N").Substring(0, 6)
        Assert.StartsWith(Saved, Submit(app.NewClient(), number, "InsertButton", New Dictionary(Of String, String)).Content.ReadAsStringAsync().Result)
        ' A second insert with the same number but a different name is refused. The page alerts
        ' and sends the browser back to the empty form.
        Dim again = Submit(app.NewClient(), number, "InsertButton", New Dictionary(Of String, String) From {{"Nombre", "Otra"}})
        Assert.StartsWith("<script language='javascript'>alert('El número de empleado ya ha sido registrado en la Base de Datos!');</script>" &
                          "<script language='javascript'>window.location='RH_Datos_Empleado.aspx';</script>", again.Content.ReadAsStringAsync().Result)
        Assert.Equal(1, Stored(number))

        Dim other = "C" & number
        ' Cancel answers with a redirect, read from the Location header, and stores nothing for
        ' the new number.
        Dim cancelled = Submit(app.NewClient(), other, "CancelButton", New Dictionary(Of String, String))
        Assert.Equal("http://www.empresa.example/", cancelled.Headers.Location.ToString())
        Assert.Equal(0, Stored(other))
    End Sub
End Class
