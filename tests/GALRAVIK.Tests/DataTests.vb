Imports System.Data
Imports System.Reflection
Imports System.Web.UI.WebControls

''' <summary>
''' Every class in the "app" collection shares one AppFixture. xUnit runs a collection's tests one
''' after another, so other classes that clear tables never change rows while a test here is
''' running.
''' </summary>
<Collection("app")>
Public Class DataTests
    Private ReadOnly app As AppFixture

    Public Sub New(app As AppFixture)
        Me.app = app
    End Sub

    <Fact>
    Public Sub AddedEmployeeAndContactShowInTheViewsAndInvalidRowsDoNot()
        ' The random suffix makes the employee number unique on every run, so the Single and Count
        ' calls below only match rows this test creates.
        Dim number = "D" & Guid.NewGuid().ToString("N").Substring(0, 8)
        Dim hidden = number & "X"
        Dim employees As New RH_Empleados_Datos_Manager()
        employees.Add(number, "Ana", "Pérez", "Luna", 30, 44100, "3331112222", "3334445555", "Av. Juárez 1", True, 1, 14, 2, 4)
        ' Same shape as the first row, but the flag after the address is False, which marks the
        ' employee as invalid.
        employees.Add(hidden, "Oculto", "No", "Valido", 40, 44100, "1", "2", "Calle 2", False, 1, 14, 2, 4)
        Dim contacts As New RH_Empleado_Contactos_Manager()
        contacts.Add("Luis", "Pérez", "Sol", "3330001111", "3339998888", number, True)
        contacts.Add("Nadie", "Oculto", "X", "0", "0", number, False)

        Dim context As New RENROLIO_Entities()
        Dim shown = context.V_RH_Empleados_Datos.Single(Function(v) v.Emp_NoEmp = number)
        Assert.Equal("Ana Pérez Luna", shown.Nombre)
        Assert.Equal("3334445555", shown.Emp_TelCelular)
        ' The view leaves out the invalid employee. The last assertion shows the base table still
        ' holds that row, so the view does the filtering and storage does not refuse the row.
        Assert.Equal(0, context.V_RH_Empleados_Datos.Count(Function(v) v.Emp_NoEmp = hidden))
        Dim contact = context.V_RH_Empleados_Contactos.Where(Function(v) v.Contacto_NoEmp = number).ToList()
        ' Assert.Single proves the invalid contact is filtered out as well. It also shows the view
        ' joins the three name parts with single spaces.
        Assert.Equal("Luis Pérez Sol", Assert.Single(contact).Nombre)
        Assert.Equal("Valido", context.RH_Empleados_Datos.Single(Function(e) e.Emp_NoEmp = hidden).Emp_ApeMaterno)
    End Sub

    <Fact>
    Public Sub UpdateWritesEveryFieldOfThatEmployee()
        Dim number = "U" & Guid.NewGuid().ToString("N").Substring(0, 8)
        Dim manager As New RH_Empleados_Datos_Manager()
        manager.Add(number, "Eva", "Ruiz", "Mora", 25, 64000, "1", "2", "Calle 1", True, 1, 19, 5, 10)
        Dim id = New RENROLIO_Entities().RH_Empleados_Datos.Single(Function(e) e.Emp_NoEmp = number).Id_Emp

        ' The arguments after the id follow the order the assertions below check: number, name,
        ' both surnames, age, postal code, both phones, address, validity, then marital status,
        ' state, municipality and locality ids.
        Call New RH_Empleados_Datos_Manager().Update(id, number & "N", "Eva María", "Ruiz", "Mora", 26, 64010, "3", "4", "Calle 9", False, 2, 14, 1, 2)

        ' A fresh context makes Find read the row from the database rather than reuse an entity
        ' already loaded.
        Dim stored = New RENROLIO_Entities().RH_Empleados_Datos.Find(id)
        Assert.Equal({number & "N", "Eva María", "3", "4", "Calle 9"}, {stored.Emp_NoEmp, stored.Emp_Nombre, stored.Emp_TelCasa, stored.Emp_TelCelular, stored.Emp_Direccion})
        Assert.Equal({26, 64010, 2, 14, 1, 2}, {stored.Emp_Edad, stored.Emp_CP, stored.Id_EdoCivil, stored.Id_Estado, stored.Id_Municipio, stored.Id_Localidad})
        Assert.False(stored.IsValid)
        ' Id_EdoCivil 2 resolves through the navigation property to the second seeded status,
        ' CASADO(A).
        Assert.Equal("CASADO(A)", stored.CAT_RH_EdoCivil.EdoCivil_Descr)
    End Sub

    Private Shared Function Column(ds As DataSet, name As String) As String()
        ' Reads one column of the first table as strings, in row order. A DBNull cell would make
        ' CStr throw.
        Return ds.Tables(0).Rows.Cast(Of DataRow)().Select(Function(r) CStr(r(name))).ToArray()
    End Function

    Private Shared Sub SetControl(page As Object, name As String, value As Object)
        ' The page's controls are non-public instance properties, so reflection is the way to
        ' plant a DropDownList. A list with one item makes that item its selected value.
        page.GetType().GetProperty(name, BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(page, value)
    End Sub

    <Fact>
    Public Sub CatalogQueriesReturnTheSeededRows()
        ' The page is created without any request, and its catalog queries are called directly.
        Dim page As New RH_Datos_Empleado()
        Assert.Equal({"SOLTERO(A)", "CASADO(A)", "DIVORCIADO(A)", "VIUDO(A)", "UNIÓN LIBRE"}, Column(page.getEstadoCivil(), "EdoCivil_Descr"))
        Assert.Equal({"JALISCO", "NUEVO LEÓN", "YUCATÁN"}, Column(page.getEstados(), "Descr_Estado"))
        Dim estado As New DropDownList()
        estado.Items.Add(New ListItem("NUEVO LEÓN", "19"))
        ' getMunicipios takes its state from ddl_Estado, so planting "19" yields that state's
        ' three municipalities.
        SetControl(page, "ddl_Estado", estado)
        Assert.Equal({"APODACA", "MONTERREY", "SAN PEDRO GARZA GARCÍA"}, Column(page.getMunicipios(), "Descr_Municipio"))
        Dim municipio As New DropDownList()
        municipio.Items.Add(New ListItem("ZAPOPAN", "1"))
        SetControl(page, "ddl_Municipio", municipio)
        Assert.Equal({"ATEMAJAC DEL VALLE", "NEXTIPAC", "TESISTÁN"}, Column(page.getLocalidades(), "Descr_Localidad"))
    End Sub

    <Fact>
    Public Sub MaritalStatusPageGetDataListsTheCatalog()
        Dim statuses = New _Default1().GetData().ToList()
        ' Six rows, one more than getEstadoCivil returns. The extra row is SEPARADO(A), which is
        ' marked invalid, so GetData does not filter on IsValid.
        Assert.Equal(6, statuses.Count)
        Assert.Contains(statuses, Function(s) s.EdoCivil_Descr = "SEPARADO(A)" AndAlso Not s.IsValid)
    End Sub
End Class
