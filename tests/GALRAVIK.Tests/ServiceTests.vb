Imports System.Net
Imports System.Net.Http
Imports System.Text

<Collection("app")>
Public Class ServiceTests
    Private ReadOnly app As AppFixture

    Public Sub New(app As AppFixture)
        Me.app = app
    End Sub

    ''' <summary>
    ''' The trailing underscore avoids VB's Call keyword. ASMX script methods take a JSON body sent
    ''' as application/json and wrap their result in a "d" property, as the last assertion shows.
    ''' </summary>
    Private Function Call_(method As String, json As String) As String
        Dim response = app.NewClient().PostAsync(app.BaseUrl & "/WS_DB.asmx/" & method, New StringContent(json, Encoding.UTF8, "application/json")).Result
        Return response.Content.ReadAsStringAsync().Result
    End Function

    <Fact>
    Public Sub GridServicePagesTheValidContacts()
        ' Clearing the table makes the counts below exact.
        app.Sql("DELETE FROM RH_Empleado_Contactos")
        Dim contacts As New RH_Empleado_Contactos_Manager()
        For i = 1 To 6
            ' Contact 3 is stored invalid, so the valid rows are 1, 2, 4, 5 and 6.
            contacts.Add("Nombre" & i, "Pat", "Mat", "1", "2", "E01", i <> 3)
        Next
        Dim page = Call_("GetContactos", "{""value"":{""skip"":2,""take"":2}}")
        ' The count is the total of valid rows, 5, not the page size. Skipping 2 of 1, 2, 4, 5, 6
        ' and taking 2 leaves 4 and 5.
        Assert.Contains("""count"":5", page)
        Assert.Contains("Nombre4 Pat Mat", page)
        Assert.Contains("Nombre5 Pat Mat", page)
        Assert.DoesNotContain("Nombre2", page)
        ' Skipping 4 leaves only contact 6. A take larger than what remains simply returns fewer
        ' rows.
        Dim last = Call_("GetContactos", "{""value"":{""skip"":4,""take"":10}}")
        Assert.Contains("Nombre6", last)
        Assert.DoesNotContain("Nombre5", last)
        Dim all = Call_("GetData_Contactos", "{""value"":{}}")
        ' Each row serializes one "Nombre" key, so splitting on it gives rows plus one pieces.
        Assert.Equal(5, all.Split({"""Nombre"":"}, StringSplitOptions.None).Length - 1)
        Assert.DoesNotContain("Nombre3", all)
        Assert.Equal("{""d"":""Hello World""}", Call_("HelloWorld", "{}"))
    End Sub
End Class
