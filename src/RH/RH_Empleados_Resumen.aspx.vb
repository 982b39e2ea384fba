' Lists valid employees in a paged, sortable grid with a name filter, and nests each employee's
' valid contacts in an inner grid. Rows come from an Entity Framework view query filtered by the
' search box, then are copied by reflection into a DataTable so its DefaultView can be sorted. The
' sort expression and a toggling direction live in ViewState, and paging re-queries the rows and
' applies the last saved sort. The count label counts valid rows of the employee table and ignores
' the name filter.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data
Imports System.Data.SqlClient
Imports System.Collections.Generic
Imports System.Linq
Imports System.Configuration
Imports System.Reflection
Imports System.Web.ModelBinding
Imports System.Web.UI.HtmlControls

Public Class RH_Empleados_Resumen
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        '2. Bind Data.
        If Not IsPostBack Then
            Me.BindData_Gridview()
            'COUNT
            Me.lbl_count.Text = ""
            Me.lbl_count.Text = "Se han registrado: " & GetEmpsCount() & " empleados."
        End If

    End Sub

    Public Function GetEmpsCount() As Integer
        '------GET CONTEXT---------
        Dim context As New RENROLIO_Entities

        ' Counts the table RH_Empleados_Datos, not the view the grid shows, and never reads the
        ' search box, so the total stays the same when a filter is active.
        Return (From x In context.RH_Empleados_Datos Where x.IsValid = True).Count
    End Function

    Private Sub BindData_Gridview()
        ' Binding a DataTable rather than the entity list gives PageIndexChanging and SortRecords
        ' a DefaultView to sort.
        GridView1.DataSource = bindGridview_EF_Dt()
        GridView1.DataBind()
    End Sub

    Private Sub bindGridview_EF()
        '------GET CONTEXT---------
        Dim context As New RENROLIO_Entities

        '-----CHECK FILTERS------
        If Me.tb_nombre_buscar.Value = "" Then
            ' The entity list is bound as is, so no DefaultView sort applies to this binding.
            GridView1.DataSource = (From x In context.V_RH_Empleados_Datos Where x.IsValid = True).ToList
        Else
            GridView1.DataSource = (From x In context.V_RH_Empleados_Datos Where x.IsValid = True And x.Nombre.Contains(Me.tb_nombre_buscar.Value)).ToList
        End If
        GridView1.DataBind()
    End Sub
    Private Sub bindgridview()
        Dim str_sql As String = ""
        '-----CHECK FILTERS------
        If Me.tb_nombre_buscar.Value = "" Then
            str_sql = "select * FROM V_RH_Empleados_Datos WHERE Isvalid=1"
        Else
            ' The search text arrives as the @nombre parameter, and the wildcards are joined to it
            ' inside the query rather than in the SQL string.
            str_sql = "select * FROM V_RH_Empleados_Datos WHERE Isvalid=1 AND Nombre LIKE '%' + @nombre + '%' "
        End If

        '------BIND DATA-------
        Dim con As New SqlConnection
        con.ConnectionString = ConfigurationManager.ConnectionStrings("MelriNex_TI").ToString
        con.Open()

        Dim com As New SqlCommand(str_sql, con)
        ' This test must match the one that chose the statement, because only the filtered
        ' statement refers to @nombre and it fails if the parameter is missing.
        If Me.tb_nombre_buscar.Value <> "" Then
            com.Parameters.AddWithValue("@nombre", Me.tb_nombre_buscar.Value)
        End If
        Dim da As New SqlDataAdapter(com)
        Dim ds As New DataSet
        ' Fill puts the rows in the DataSet's first table, and that table is what the grid shows.
        da.Fill(ds)
        con.Close()
        GridView1.DataSource = ds
        GridView1.DataBind()
    End Sub
    Private Function bindGridview_EF_Dt() As DataTable
        '------GET CONTEXT---------
        Dim context As New RENROLIO_Entities

        '-----CHECK FILTERS------
        Dim myList
        If Me.tb_nombre_buscar.Value = "" Then
            myList = (From x In context.V_RH_Empleados_Datos Where x.IsValid = True).ToList
        Else
            myList = (From x In context.V_RH_Empleados_Datos Where x.IsValid = True And x.Nombre.Contains(Me.tb_nombre_buscar.Value)).ToList
        End If

        Return Me.LINQToDataTable(myList)
    End Function


    Function LINQToDataTable(Of T)(ByVal varlist As IEnumerable(Of T)) As DataTable
        Dim dtReturn As DataTable = New DataTable
        ' column names 
        Dim oProps As PropertyInfo() = Nothing
        ' A Nothing list gives an empty table. An empty list does too, because columns are built
        ' only from the first record.
        If varlist Is Nothing Then Return dtReturn
        For Each rec As T In varlist
            ' Use reflection to get property names, to create table, Only first time, others will follow 
            If oProps Is Nothing Then
                ' Later records are read with these same PropertyInfo objects, so every record
                ' must be of the first record's type.
                oProps = rec.GetType().GetProperties()
                For Each pi As PropertyInfo In oProps
                    Dim colType As Type = pi.PropertyType
                    ' A DataColumn cannot take Nullable(Of T), so for example Nullable(Of Integer)
                    ' becomes an Integer column, and a missing value is stored as DBNull below.
                    If (colType.IsGenericType) AndAlso (colType.GetGenericTypeDefinition() Is GetType(Nullable(Of ))) Then
                        colType = colType.GetGenericArguments()(0)
                    End If
                    dtReturn.Columns.Add(New DataColumn(pi.Name, colType))
                Next
            End If
            Dim dr As DataRow = dtReturn.NewRow()
            For Each pi As PropertyInfo In oProps
                dr(pi.Name) = If(pi.GetValue(rec, Nothing) Is Nothing, DBNull.Value, pi.GetValue(rec, Nothing))
            Next
            dtReturn.Rows.Add(dr)
        Next
        Return dtReturn
    End Function


    Protected Sub GridView1_RowDataBound(sender As Object, e As GridViewRowEventArgs)
        '-----VARIABLES DEL CONTEXTO----
        Dim context As New RENROLIO_Entities

        ' Header, footer and pager rows skip the nested binding.
        If (e.Row.RowType = DataControlRowType.DataRow) Then

            Dim GridView2 As GridView = DirectCast(e.Row.FindControl("GridView2"), GridView)
            '------GRIDVIEW NIVEL 2
            Dim id_emp As String

            ' The employee number is taken from the second cell's text, so it matches
            ' Contacto_NoEmp only while that column shows the number as stored.
            id_emp = e.Row.Cells(1).Text
            ' Runs one contacts query for each data row of the current page.
            GridView2.DataSource = (From x In context.V_RH_Empleados_Contactos Where x.IsValid = True And x.Contacto_NoEmp = id_emp).ToList
            GridView2.DataBind()
        End If

    End Sub

    Private Sub GridView1_PageIndexChanging(sender As Object, e As GridViewPageEventArgs) Handles GridView1.PageIndexChanging
        ' PageIndex must be set before DataBind so that the requested page is rendered.
        GridView1.PageIndex = e.NewPageIndex
        ' The page is cut from the rows in the sort order that SortRecords chose last.
        Dim dt As DataTable = bindGridview_EF_Dt()
        ' If no sort has been chosen, or a search cleared it, the view keeps the order the query
        ' returned.
        dt.DefaultView.Sort = ViewState("Sort")
        GridView1.DataSource = dt
        GridView1.DataBind()
        'COUNT
        Me.lbl_count.Text = ""
        Me.lbl_count.Text = "Se han registrado: " & GetEmpsCount() & " empleados."
    End Sub

    Protected Sub SortRecords(sender As Object, e As GridViewSortEventArgs)
        Dim sortExpression As String = e.SortExpression
        Dim direction As String = String.Empty

        ' The direction flips on every click, whichever column is clicked. On the first click the
        ' default is Ascending, so it becomes Descending and the first sort is " DESC". A second
        ' click on any column gives " ASC".
        If (SortDirection = SortDirection.Ascending) Then
            SortDirection = SortDirection.Descending
            direction = " DESC"
        Else
            SortDirection = SortDirection.Ascending
            direction = " ASC"
        End If

        Dim dt As DataTable = bindGridview_EF_Dt()
        dt.DefaultView.Sort = sortExpression & direction
        ' Saves, for example, "Nombre DESC" so that paging can reapply it.
        ViewState("Sort") = dt.DefaultView.Sort
        GridView1.DataSource = dt
        GridView1.DataBind()
    End Sub

    Public Property SortDirection() As SortDirection
        Get
            If (ViewState("SortDirection") Is Nothing) Then
                ' Stores the default, so the first read returns Ascending.
                ViewState("SortDirection") = SortDirection.Ascending
            End If
            Return DirectCast(ViewState("SortDirection"), SortDirection)
        End Get
        Set(value As SortDirection)
            ViewState("SortDirection") = value
        End Set
    End Property

    Protected Sub btn_buscar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_buscar.Click
        'ADD VALIDATION FOR GROUPVALIDATION
        If Page.IsValid Then
            ' A search shows its rows unsorted, so the pages after it stay unsorted too.
            ViewState("Sort") = Nothing
            ' Later paging re-queries with the same search text, because bindGridview_EF_Dt also
            ' reads the box.
            bindGridview_EF()
            'COUNT
            Me.lbl_count.Text = ""
            Me.lbl_count.Text = "Se han registrado: " & GetEmpsCount() & " empleados."
        End If
    End Sub

    Public Sub jsAlert(ByVal Message As String)
        ' Writes straight into the response during event handling, so the script comes before the
        ' page's rendered markup.
        Response.Write("<script language='javascript'>alert('" + Message + "');</script>")
    End Sub
End Class
