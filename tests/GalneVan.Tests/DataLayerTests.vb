Imports System.Data.SqlClient
Imports GalneVan

''' <summary>The data layer's jobs on the SQL Server stand-in, through the program's own classes.</summary>
Public Class DataLayerTests
    <Fact>
    Public Sub ConfigValuesAreWrittenAndReadBack()
        Dim strConnection = TillDatabase.Create()
        Using scConnection As New SqlConnection(strConnection)
            scConnection.Open()
            Assert.Null(DbPcsConfig.GetConfig("POSTestKey", scConnection))
            DbPcsConfig.SetConfig("POSTestKey", "first", "a test value", scConnection)
            DbPcsConfig.SetConfig("POSTestKey", "second", "a test value", scConnection)
            Assert.Equal("second", DbPcsConfig.GetConfig("POSTestKey", scConnection))
        End Using
    End Sub
End Class
