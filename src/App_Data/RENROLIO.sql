-- RENROLIO: schema and catalog data, in T-SQL (GO between batches).
CREATE TABLE dbo.CAT_RH_EdoCivil (
    Id_EdoCivil int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    EdoCivil_Descr nvarchar(50) NOT NULL,
    IsValid bit NOT NULL)
GO
CREATE TABLE dbo.CAT_EstadosMex (
    Id_Estado int NOT NULL PRIMARY KEY,
    Descr_Estado nvarchar(100) NOT NULL)
GO
CREATE TABLE dbo.CAT_MunicipiosMex (
    Id_Municipio int NOT NULL PRIMARY KEY,
    Id_Estado int NOT NULL REFERENCES dbo.CAT_EstadosMex (Id_Estado),
    Descr_Municipio nvarchar(100) NOT NULL)
GO
CREATE TABLE dbo.CAT_LocalidadesMex (
    Id_Localidad int NOT NULL PRIMARY KEY,
    Id_Municipio int NOT NULL REFERENCES dbo.CAT_MunicipiosMex (Id_Municipio),
    Descr_Localidad nvarchar(100) NOT NULL)
GO
CREATE TABLE dbo.RH_Empleados_Datos (
    Id_Emp int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    Emp_NoEmp nvarchar(20) NOT NULL,
    Emp_Nombre nvarchar(50) NULL,
    Emp_ApePaterno nvarchar(50) NULL,
    Emp_ApeMaterno nvarchar(50) NULL,
    Emp_Edad int NOT NULL,
    Emp_CP int NOT NULL,
    Emp_TelCasa nvarchar(20) NULL,
    Emp_TelCelular nvarchar(20) NULL,
    Emp_Direccion nvarchar(200) NULL,
    IsValid bit NOT NULL,
    Id_EdoCivil int NOT NULL REFERENCES dbo.CAT_RH_EdoCivil (Id_EdoCivil),
    Id_Estado int NOT NULL,
    Id_Municipio int NOT NULL,
    Id_Localidad int NOT NULL)
GO
CREATE TABLE dbo.RH_Empleado_Contactos (
    Id_Contacto int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    Contacto_Nombre nvarchar(50) NULL,
    Contacto_ApePaterno nvarchar(50) NULL,
    Contacto_ApeMaterno nvarchar(50) NULL,
    Contacto_TelCasa nvarchar(20) NULL,
    Contacto_TelCelular nvarchar(20) NULL,
    Contacto_NoEmp nvarchar(20) NULL,
    IsValid bit NOT NULL)
GO
CREATE VIEW dbo.V_RH_Empleados_Datos AS
SELECT Id_Emp, Emp_NoEmp, CONCAT(Emp_Nombre, ' ', Emp_ApePaterno, ' ', Emp_ApeMaterno) AS Nombre,
       Emp_TelCasa, Emp_TelCelular, IsValid
FROM dbo.RH_Empleados_Datos WHERE IsValid = 1
GO
CREATE VIEW dbo.V_RH_Empleados_Contactos AS
SELECT Id_Contacto, Contacto_NoEmp, CONCAT(Contacto_Nombre, ' ', Contacto_ApePaterno, ' ', Contacto_ApeMaterno) AS Nombre,
       Contacto_TelCasa, Contacto_TelCelular, IsValid
FROM dbo.RH_Empleado_Contactos WHERE IsValid = 1
GO
CREATE TABLE dbo.AspNetUsers (
    Id nvarchar(128) NOT NULL PRIMARY KEY,
    UserName nvarchar(256) NOT NULL UNIQUE,
    Email nvarchar(256) NULL,
    EmailConfirmed bit NOT NULL,
    PasswordHash nvarchar(4000) NULL,
    SecurityStamp nvarchar(4000) NULL,
    PhoneNumber nvarchar(4000) NULL,
    PhoneNumberConfirmed bit NOT NULL,
    TwoFactorEnabled bit NOT NULL,
    LockoutEndDateUtc datetime NULL,
    LockoutEnabled bit NOT NULL,
    AccessFailedCount int NOT NULL)
GO
INSERT INTO dbo.CAT_RH_EdoCivil (EdoCivil_Descr, IsValid) VALUES
    (N'SOLTERO(A)', 1), (N'CASADO(A)', 1), (N'DIVORCIADO(A)', 1), (N'VIUDO(A)', 1), (N'UNIÓN LIBRE', 1), (N'SEPARADO(A)', 0)
GO
INSERT INTO dbo.CAT_EstadosMex (Id_Estado, Descr_Estado) VALUES
    (14, N'JALISCO'), (19, N'NUEVO LEÓN'), (31, N'YUCATÁN')
GO
INSERT INTO dbo.CAT_MunicipiosMex (Id_Municipio, Id_Estado, Descr_Municipio) VALUES
    (1, 14, N'ZAPOPAN'), (2, 14, N'GUADALAJARA'), (3, 14, N'TLAQUEPAQUE'),
    (4, 19, N'SAN PEDRO GARZA GARCÍA'), (5, 19, N'MONTERREY'), (6, 19, N'APODACA'),
    (7, 31, N'VALLADOLID'), (8, 31, N'MÉRIDA')
GO
INSERT INTO dbo.CAT_LocalidadesMex (Id_Localidad, Id_Municipio, Descr_Localidad) VALUES
    (1, 1, N'TESISTÁN'), (2, 1, N'ATEMAJAC DEL VALLE'), (3, 1, N'NEXTIPAC'),
    (4, 2, N'GUADALAJARA CENTRO'), (5, 2, N'COLONIA AMERICANA'),
    (6, 3, N'SANTA ANITA'), (7, 3, N'TOLUQUILLA'),
    (8, 4, N'SAN PEDRO CENTRO'), (9, 4, N'DEL VALLE'),
    (10, 5, N'MONTERREY CENTRO'), (11, 5, N'CUMBRES'),
    (12, 6, N'HUINALÁ'), (13, 6, N'APODACA CENTRO'),
    (14, 7, N'VALLADOLID CENTRO'), (15, 7, N'TIKUCH'),
    (16, 8, N'MÉRIDA CENTRO'), (17, 8, N'CHOLUL'), (18, 8, N'CAUCEL')
GO
-- Sign-in accounts; the password of all of them is in the README.
INSERT INTO dbo.AspNetUsers (Id, UserName, Email, EmailConfirmed, PasswordHash, SecurityStamp, PhoneNumberConfirmed, TwoFactorEnabled, LockoutEnabled, AccessFailedCount) VALUES
    (N'91dbdfc7-88b5-42ac-af6d-6b22bc75ac19', N'Administrador', N'administrador@empresa.example', 0, N'AGdS1dnKK7tcZS/O+26APQtrtF92kpIn9jy/QTsYXPw28ij8+08+Eqorg13f1BqUeA==', N'cc420a99-0784-44de-9b7b-23b2557275da', 0, 0, 1, 0),
    (N'32f75ec0-8a10-4dde-a6ff-be428a61ef84', N'laura.gomez', N'laura.gomez@empresa.example', 0, N'AO6Z1X3nazhvPCgmsaN4pIS5Uq39W0DSV1L9qolgHEG4EdjD55+vo/OUTStbbde0zQ==', N'5b487b90-7577-42f9-aac6-2644ca749634', 0, 0, 1, 0),
    (N'b40ebc2f-5371-49a9-8259-2035730e9991', N'carmen.ruiz', N'carmen.ruiz@empresa.example', 0, N'AO8iIXPiz835GRVPfMefrYNH0OYI3rODzGOB4RW8ZfVLDtguvnfacm76j0bmjbHy3Q==', N'adb46fef-715c-4d57-9dac-bf3c0fcd3cc6', 0, 0, 1, 0),
    (N'e4b9c6aa-9d9b-4788-b807-7bc64a16b0a3', N'elena.torres', N'elena.torres@empresa.example', 0, N'AJVglU+TTfZEScVpVeltlnbLQb+WzIbrNbnWRXwgGtWrnFOBRu01+ycvy55BK9LnTA==', N'fb2690c2-d763-477f-9fd4-64f9914dbe58', 0, 0, 1, 0),
    (N'249f8b5d-0ade-42c0-995c-a32edf2efc8d', N'laura.vidal', N'laura.vidal@empresa.example', 0, N'AOzVeRmPlGTzoRX90u5IXZ1H0u+bkEzrSGhRiQk3XBiscVajt+eO1IEGIrR/x+i/Dw==', N'1e164cde-7855-4e98-832a-f9639892d139', 0, 0, 1, 0),
    (N'aae1dc9d-51d8-499b-857b-5aaa833619d2', N'carmen.ortiz', N'carmen.ortiz@empresa.example', 0, N'AG9zPqvqGcoz7pZEQHAhFNuKZxsvtCVKFA2UAVIjmeT6t6FOBAnLEVeqb6vJ7/rN5A==', N'ce3608ae-c590-4b95-889a-28bb532ea9db', 0, 0, 1, 0),
    (N'8087b598-3c68-4897-b3ea-b9004d9483e3', N'elena.robles', N'elena.robles@empresa.example', 0, N'AIX+40avADkZvSSgKReGRmCBYk+WEWiVZtO+TcGCbLoI5L8iWwU0zO7Tyn5G08wEog==', N'42e6b7a0-ae8c-4f78-8c7f-918617e01423', 0, 0, 1, 0)
GO
