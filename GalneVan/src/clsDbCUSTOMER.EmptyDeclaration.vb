Imports System.Data.SqlClient
Imports GalneVan.clsGeneral
Imports GalneVan.clsDBAccess
Imports GalneVan.clsDbCUSTOMER

Partial Public NotInheritable Class clsDbCUSTOMER


End Class
