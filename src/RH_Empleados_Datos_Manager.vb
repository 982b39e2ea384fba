''' <summary>
''' Writes RH_Empleados_Datos rows through one context that is created with the manager and reused
''' by every call. Add fills a new entity from its parameters and inserts it. Update calls Find,
''' which returns an already tracked entity without a query or else loads it. It then overwrites
''' every field and relies on change tracking, so SaveChanges issues the update without any Attach.
''' If no row has that key, Find returns Nothing and the first assignment throws
''' NullReferenceException. Both methods copy the same fourteen fields, so a new column must be
''' added to both parameter lists and both assignment blocks.
''' </summary>
Public Class RH_Empleados_Datos_Manager
    Dim DB_Data As RENROLIO_Entities = New RENROLIO_Entities  'Conexion con la BD
    Public Sub Add(ByVal NoEmp As String, ByVal Nombre As String, ByVal ApePat As String, ByVal ApeMat As String, ByVal Edad As Integer, _
                   ByVal CP As Integer, ByVal TelCasa As String, ByVal TelCel As String, ByVal Dir As String, ByVal Valid As Boolean, _
                   ByVal EdoCiv As Integer, ByVal EdoMex As Integer, ByVal MunMex As Integer, ByVal LocMex As Integer)

        Dim DatosNewEmp As New RH_Empleados_Datos

        DatosNewEmp.Emp_NoEmp = NoEmp
        DatosNewEmp.Emp_Nombre = Nombre
        DatosNewEmp.Emp_ApePaterno = ApePat
        DatosNewEmp.Emp_ApeMaterno = ApeMat
        DatosNewEmp.Emp_Edad = Edad
        DatosNewEmp.Emp_CP = CP
        DatosNewEmp.Emp_TelCasa = TelCasa
        DatosNewEmp.Emp_TelCelular = TelCel
        DatosNewEmp.Emp_Direccion = Dir
        DatosNewEmp.IsValid = Valid
        DatosNewEmp.Id_EdoCivil = EdoCiv
        DatosNewEmp.Id_Estado = EdoMex
        DatosNewEmp.Id_Municipio = MunMex
        DatosNewEmp.Id_Localidad = LocMex

        DB_Data.RH_Empleados_Datos.Add(DatosNewEmp)
        DB_Data.SaveChanges()
    End Sub

    Public Sub Update(ByVal id As Integer, ByVal NoEmp As String, ByVal Nombre As String, ByVal ApePat As String, ByVal ApeMat As String, ByVal Edad As Integer, _
                   ByVal CP As Integer, ByVal TelCasa As String, ByVal TelCel As String, ByVal Dir As String, ByVal Valid As Boolean, _
                   ByVal EdoCiv As Integer, ByVal EdoMex As Integer, ByVal MunMex As Integer, ByVal LocMex As Integer)

        Dim DatosNEmp As RH_Empleados_Datos = DB_Data.RH_Empleados_Datos.Find(id)

        DatosNEmp.Emp_NoEmp = NoEmp
        DatosNEmp.Emp_Nombre = Nombre
        DatosNEmp.Emp_ApePaterno = ApePat
        DatosNEmp.Emp_ApeMaterno = ApeMat
        DatosNEmp.Emp_Edad = Edad
        DatosNEmp.Emp_CP = CP
        DatosNEmp.Emp_TelCasa = TelCasa
        DatosNEmp.Emp_TelCelular = TelCel
        DatosNEmp.Emp_Direccion = Dir
        DatosNEmp.IsValid = Valid
        DatosNEmp.Id_EdoCivil = EdoCiv
        DatosNEmp.Id_Estado = EdoMex
        DatosNEmp.Id_Municipio = MunMex
        DatosNEmp.Id_Localidad = LocMex

        DB_Data.SaveChanges()
    End Sub
End Class
