' Builds and runs a parameterized UPDATE on the Product table, setting one column per supplied
' parameter for the row matching a product code.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbProduct

#Region " UPDATE FUNCTIONS. "
    Friend Shared Sub Update(ByVal strfldProductCode As String, ByVal ParamArray aspParams() As SqlParameter)
        Using trace As New TraceObject
            Try
                Dim aParams As New List(Of String)
                For Each p As SqlParameter In aspParams
                    ' Validated before any connection opens, so a malformed name fails without
                    ' touching the database.
                    If Not p.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & p.ParameterName)
                    aParams.Add("[" & p.ParameterName.TrimStart("@"c) & "] = " & p.ParameterName)
                Next
                Dim strQuery As String = "UPDATE [Product] SET " & Join(aParams.ToArray(), ", ") & " WHERE [fldProductCode] = @fldProductCode"
                Using sqlConnect As New SqlConnection(g_strConnectionString)
                    sqlConnect.Open()
                    Using sqlUpdate As New SqlCommand(strQuery, sqlConnect)
                        sqlUpdate.CommandTimeout = 60
                        sqlUpdate.Parameters.Add("@fldProductCode", SqlDbType.VarChar).Value = strfldProductCode
                        ' The caller's SqlParameter objects join this command's collection, so
                        ' they must not already belong to another command.
                        sqlUpdate.Parameters.AddRange(aspParams)
                        sqlUpdate.ExecuteNonQuery()
                    End Using
                    sqlConnect.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                ' Thread aborts are logged and rethrown unwrapped so they keep their type.
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                ' All other failures, including the name check above, are logged and wrapped with
                ' the table name, keeping the original as the inner exception.
                trace.Exception(ex)
                Throw New ApplicationException("clsDbProduct.Update: Error updating record in table ""Product"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
#End Region

End Class
