' Reads the head-office site row from the xDBSynch table over a new SqlConnection built from
' g_strConnectionString and returns it as a Site, or Nothing when no row matches.
Imports System.Data.SqlClient

Public Class GiftCardQuery

    Public Shared Function GetHeadOffice() As Site
        Dim HOSite As Site = Nothing
        Using sqlC As New SqlConnection(g_strConnectionString)
            sqlC.Open()
            ' Matches rows that are active and not flagged as client. If several rows match, only
            ' the first row read is used, and with no ORDER BY which row that is can vary.
            Dim strSQL As String = "SELECT [DBSynchID], [DBSynchSiteName], [DBSynchURL] FROM [xDBSynch] WHERE [DBSynchIsActive] = 1 AND [DBSynchIsClient] = 0;"
            Using SqlCmd As New SqlCommand(strSQL, sqlC)
                Using drHO As SqlDataReader = SqlCmd.ExecuteReader
                    Try
                        If drHO.Read Then
                            ' DirectCast needs DBSynchID to arrive as a Guid, and CStr throws
                            ' InvalidCastException on a DBNull name or URL, so null columns raise
                            ' an exception instead of producing a partial Site.
                            HOSite = New Site(DirectCast(drHO("DBSynchID"), Guid),
                                              CStr(drHO("DBSynchSiteName")),
                                              CStr(drHO("DBSynchURL")))
                        End If
                    Catch
                        Throw
                    Finally
                        drHO.Close()
                    End Try
                End Using
            End Using
            sqlC.Close()
        End Using
        Return HOSite
    End Function

    Public Shared Function GiftCardGetValue(ByVal strCardNumber As String) As Decimal

    End Function

    Public Shared Sub GiftCardAddValue(ByVal strCardNumber As String, ByVal decAmount As Decimal)

    End Sub

    Public Shared Sub GiftCardDeductValue(ByVal strCardNumber As String, ByVal decAmount As Decimal)

    End Sub

    Public Shared Sub GiftCardCreate(ByVal strCardNumber As String, ByVal decInitialValue As Decimal)

    End Sub

End Class
