' Entity Framework context that reaches the database through a named connection string and exposes
' one DbSet per mapped entity. It is database-first, so the model must come from an existing
' mapping.
Imports System.Data.Entity
Imports System.Data.Entity.Infrastructure

Public Class RENROLIO_Entities
    Inherits DbContext

    Sub New()
        ' The "name=" form requires a connection string with this name in the configuration file,
        ' and fails if it is missing.
        MyBase.New("name=RENROLIO_Entities")
    End Sub

    Protected Overrides Sub OnModelCreating(modelBuilder As DbModelBuilder)
        ' Throwing here stops EF from building a model out of the classes themselves.
        Throw New UnintentionalCodeFirstException()
    End Sub

    Public Overridable Property CAT_RH_EdoCivil As DbSet(Of CAT_RH_EdoCivil)
    Public Overridable Property RH_Empleado_Contactos As DbSet(Of RH_Empleado_Contactos)
    Public Overridable Property RH_Empleados_Datos As DbSet(Of RH_Empleados_Datos)
    Public Overridable Property CAT_EstadosMex As DbSet(Of CAT_EstadosMex)
    Public Overridable Property CAT_LocalidadesMex As DbSet(Of CAT_LocalidadesMex)
    Public Overridable Property CAT_MunicipiosMex As DbSet(Of CAT_MunicipiosMex)
    Public Overridable Property V_RH_Empleados_Contactos As DbSet(Of V_RH_Empleados_Contactos)
    Public Overridable Property V_RH_Empleados_Datos As DbSet(Of V_RH_Empleados_Datos)
End Class
