' Registers a new employee from a web form, along with two related contact records, and feeds the
' address dropdowns from SQL catalog tables. A click on the insert button first counts existing
' rows with the entered employee number through the entity context. Only if none exist and the
' page validators pass does it save the employee and the contacts, then show a script alert and
' navigate away. The state, municipality and locality dropdowns cascade: each selection reloads
' its child list from the database and resets and disables the lists below it.
Imports System.Data.Entity
Imports System.Data.SqlClient

Public Class RH_Datos_Empleado
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Combos are bound only on the first request; on postbacks view state keeps their items and
    ''' selections, and rebinding here would wipe the cascade choices before the handlers run.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not IsPostBack Then
            LoadCombos()
        End If
    End Sub

    ''' <summary>
    ''' Saves the employee row first, then one row per contact, each carrying NoEmp.Value so they
    ''' point to that employee. If a dropdown was left on its placeholder, SelectedValue is the
    ''' placeholder text itself, because Items.Insert(0, String) gives the item equal text and
    ''' value.
    ''' </summary>
    Public Sub guardaEmpleado()
        '1) Crea un objeto de tipo Manager (Empleados_Datos):
        Dim objData As RH_Empleados_Datos_Manager = New RH_Empleados_Datos_Manager

        '2) Guarda la información:
        objData.Add(NoEmp.Value, Nombre.Value, ApePaterno.Value, ApeMaterno.Value, Edad.Value, _
                    CP.Value, Telefono.Value, Celular.Value, Dir.Value, _
                    True, ddl_EdoCivil.SelectedValue, ddl_Estado.SelectedValue, ddl_Municipio.SelectedValue, _
                    ddl_Colonia.SelectedValue)

        '1) Crea un objeto de tipo Manager (Empleados_Contactos):
        Dim objCont01 As RH_Empleado_Contactos_Manager = New RH_Empleado_Contactos_Manager

        '2) Guarda la información del contacto 1:
        objCont01.Add(c1_nombre.Value, c1_ApePat.Value, c1_ApeMat.Value, c1_telefono.Value, c1_celular.Value, NoEmp.Value, True)

        Dim objCont02 As RH_Empleado_Contactos_Manager = New RH_Empleado_Contactos_Manager

        '2) Guarda la información del contacto 2:
        objCont02.Add(c2_nombre.Value, c2_ApePat.Value, c2_ApeMat.Value, c2_telefono.Value, c2_celular.Value, NoEmp.Value, True)
    End Sub

    ''' <summary>
    ''' The duplicate check runs before validation, so a repeated number is reported even on an
    ''' otherwise invalid form. If Page.IsValid is False, nothing is saved and the page re-renders
    ''' with the validator messages.
    ''' </summary>
    Protected Sub InsertButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles InsertButton.Click
        If valNoEmp(NoEmp.Value) = False Then
            'Comprueba que se hayan llenado todos los datos requeridos:
            If Page.IsValid Then
                'el proceso debe continuar
                guardaEmpleado()
                jsAlert("Se ha guardado la información de manera correcta!")
                ' Written after the alert script, so the browser shows the message first and then
                ' leaves the page.
                Response.Write("<script language='javascript'>window.location='http://www.empresa.example';</script>")
            End If
        Else
            jsAlert("El número de empleado ya ha sido registrado en la Base de Datos!")
            ' Reloads the page by a fresh request rather than a postback, so the form comes back
            ' empty with the combos rebuilt by Page_Load.
            Response.Write("<script language='javascript'>window.location='RH_Datos_Empleado.aspx';</script>")
        End If
    End Sub

    Protected Sub CancelButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        ' Leaves without saving anything entered on the form.
        Response.Redirect("http://www.empresa.example")
    End Sub

    ''' <summary>
    ''' The message goes inside a single-quoted script string, so callers pass text without single
    ''' quotes or line breaks.
    ''' </summary>
    Sub jsAlert(ByVal Message As String)
        Response.Write("<script language='javascript'>alert('" + Message + "');</script>")
    End Sub

    ''' <summary>
    ''' Each placeholder is inserted after DataBind so it sits at index 0 above the bound rows; the
    ''' SelectedIndexChanged handlers read index 0 as no selection. Municipality and locality start
    ''' disabled, holding only a placeholder, until their parent is chosen.
    ''' </summary>
    Sub LoadCombos()
        ddl_EdoCivil.Items.Clear()
        ddl_EdoCivil.DataSource = getEstadoCivil()
        ddl_EdoCivil.DataValueField = "Id_EdoCivil"
        ddl_EdoCivil.DataTextField = "EdoCivil_Descr"
        ddl_EdoCivil.DataBind()
        ddl_EdoCivil.Items.Insert(0, "SELECCIONE...")
        ddl_EdoCivil.SelectedIndex = 0

        ddl_Estado.Items.Clear()
        ddl_Estado.DataSource = getEstados()
        ddl_Estado.DataValueField = "Id_Estado"
        ddl_Estado.DataTextField = "Descr_Estado"
        ddl_Estado.DataBind()
        ddl_Estado.Items.Insert(0, "SELECCIONE...")
        ddl_Estado.SelectedIndex = 0

        ddl_Municipio.Items.Clear()
        ddl_Municipio.Items.Insert(0, "SELECCIONE")
        ddl_Municipio.SelectedIndex = 0
        ddl_Municipio.Enabled = False

        ddl_Colonia.Items.Clear()
        ddl_Colonia.Items.Insert(0, "SELECCIONE")
        ddl_Colonia.SelectedIndex = 0
        ddl_Colonia.Enabled = False
    End Sub

    ''' <summary>
    ''' Returns True when the number already exists. For example, a count of 0 gives False (the
    ''' number is free), while 1 or more gives True. Count() runs the query before the context is
    ''' disposed.
    ''' </summary>
    Function valNoEmp(ByVal NoEmp As String) As Boolean
        Dim db As New RENROLIO_Entities()
        Dim valor As Integer

        Dim data = From v In db.RH_Empleados_Datos Where v.Emp_NoEmp = NoEmp
        valor = data.Count()
        db.Dispose()

        If valor = 0 Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Only catalog rows with IsValid = '1' are returned. Fill opens and closes the connection
    ''' itself, and the rows land in the DataSet's first table, which is what the dropdown binds to.
    ''' </summary>
    Function getEstadoCivil() As DataSet
        Dim strConnString As String = System.Configuration.ConfigurationManager.ConnectionStrings("MelriNex_TI").ConnectionString
        Dim con As New SqlConnection(strConnString)
        Dim strQuery As String
        Dim da As SqlDataAdapter
        Dim ds As DataSet

        strQuery = "SELECT * FROM CAT_RH_EdoCivil WHERE IsValid = '1' "

        da = New SqlDataAdapter(strQuery, con)
        ds = New DataSet()
        da.Fill(ds)
        Return ds
    End Function

    ''' <summary>
    ''' Returns every state row, with no filter and no ORDER BY.
    ''' </summary>
    Function getEstados() As DataSet
        Dim strConnString As String = System.Configuration.ConfigurationManager.ConnectionStrings("MelriNex_TI").ConnectionString
        Dim con As New SqlConnection(strConnString)
        Dim strQuery As String
        Dim da As SqlDataAdapter
        Dim ds As DataSet

        strQuery = "SELECT * FROM CAT_EstadosMex"

        da = New SqlDataAdapter(strQuery, con)
        ds = New DataSet()
        da.Fill(ds)
        Return ds
    End Function

    ''' <summary>
    ''' Filters on the current ddl_Estado.SelectedValue, so it must be called after a state other
    ''' than the placeholder is selected. The value goes in as a parameter, ordered by name.
    ''' </summary>
    Function getMunicipios() As DataSet
        Dim strConnString As String = System.Configuration.ConfigurationManager.ConnectionStrings("MelriNex_TI").ConnectionString
        Dim con As New SqlConnection(strConnString)
        Dim strQuery As String
        Dim cmd As SqlCommand
        Dim da As SqlDataAdapter
        Dim ds As DataSet

        strQuery = "SELECT * FROM CAT_MunicipiosMex " + _
                   "WHERE Id_Estado = @Id_Estado " + _
                   "ORDER BY Descr_Municipio"

        cmd = New SqlCommand(strQuery, con)
        cmd.Parameters.AddWithValue("@Id_Estado", ddl_Estado.SelectedValue)
        da = New SqlDataAdapter(cmd)
        ds = New DataSet()
        da.Fill(ds)
        Return ds
    End Function

    ''' <summary>
    ''' Same pattern as getMunicipios, keyed on the selected municipality.
    ''' </summary>
    Function getLocalidades() As DataSet
        Dim strConnString As String = System.Configuration.ConfigurationManager.ConnectionStrings("MelriNex_TI").ConnectionString
        Dim con As New SqlConnection(strConnString)
        Dim strQuery As String
        Dim cmd As SqlCommand
        Dim da As SqlDataAdapter
        Dim ds As DataSet

        strQuery = "SELECT * FROM CAT_LocalidadesMex " + _
                   "WHERE Id_Municipio = @Id_Municipio " + _
                   "ORDER BY Descr_Localidad"

        cmd = New SqlCommand(strQuery, con)
        cmd.Parameters.AddWithValue("@Id_Municipio", ddl_Municipio.SelectedValue)
        da = New SqlDataAdapter(cmd)
        ds = New DataSet()
        da.Fill(ds)
        Return ds
    End Function

    ''' <summary>
    ''' Any state change also resets the locality list, because localities already loaded belong to
    ''' a municipality of the previous state. Choosing the placeholder at index 0 disables both
    ''' child lists.
    ''' </summary>
    Private Sub ddl_Estado_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ddl_Estado.SelectedIndexChanged
        If ddl_Estado.SelectedIndex <> 0 Then
            'Activa el combo de municipios:
            ddl_Municipio.Items.Clear()
            ddl_Municipio.DataSource = getMunicipios()
            ddl_Municipio.DataValueField = "Id_Municipio"
            ddl_Municipio.DataTextField = "Descr_Municipio"
            ddl_Municipio.DataBind()
            ddl_Municipio.Items.Insert(0, "SELECCIONE...")
            ddl_Municipio.SelectedIndex = 0
            ddl_Municipio.Enabled = True

            'Desactiva el combo de colonias:
            ddl_Colonia.Items.Clear()
            ddl_Colonia.Items.Insert(0, "SELECCIONE")
            ddl_Colonia.SelectedIndex = 0
            ddl_Colonia.Enabled = False
        Else
            'Desactiva el combo de municipios:
            ddl_Municipio.Items.Clear()
            ddl_Municipio.Items.Insert(0, "SELECCIONE")
            ddl_Municipio.SelectedIndex = 0
            ddl_Municipio.Enabled = False

            'Desactiva el combo de colonias:
            ddl_Colonia.Items.Clear()
            ddl_Colonia.Items.Insert(0, "SELECCIONE")
            ddl_Colonia.SelectedIndex = 0
            ddl_Colonia.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Reloads localities for the newly chosen municipality; the placeholder at index 0 empties and
    ''' disables the locality list again.
    ''' </summary>
    Private Sub ddl_Municipio_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ddl_Municipio.SelectedIndexChanged
        If ddl_Municipio.SelectedIndex <> 0 Then
            'Activa el combo de colonias:
            ddl_Colonia.Items.Clear()
            ddl_Colonia.DataSource = getLocalidades()
            ddl_Colonia.DataValueField = "Id_Localidad"
            ddl_Colonia.DataTextField = "Descr_Localidad"
            ddl_Colonia.DataBind()
            ddl_Colonia.Items.Insert(0, "SELECCIONE...")
            ddl_Colonia.SelectedIndex = 0
            ddl_Colonia.Enabled = True
        Else
            'Desactiva el combo de colonias:
            ddl_Colonia.Items.Clear()
            ddl_Colonia.Items.Insert(0, "SELECCIONE")
            ddl_Colonia.SelectedIndex = 0
            ddl_Colonia.Enabled = False
        End If
    End Sub
End Class
