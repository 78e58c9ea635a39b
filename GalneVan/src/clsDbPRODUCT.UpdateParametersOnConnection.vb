' Builds and runs a parameterized UPDATE on the PRODUCT table for one product code, over a
' connection the caller supplies and must have opened. Each caller parameter becomes one SET
' assignment, and failures are recorded on the trace object before being rethrown.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPRODUCT

    Friend Shared Sub Update( _
      ByVal scConnection As SqlClient.SqlConnection, _
      ByVal strfldProductCode As String, _
      ByVal ParamArray aspParams() As SqlClient.SqlParameter)

        Using clsPerformance As New modPerformance.TraceObject

            Dim strSQL As String
            Dim astrFields As New List(Of String)

            Try
                ' With no parameters the SET clause is empty, the server rejects the statement,
                ' and the error surfaces as the wrapped ApplicationException.
                For Each pspCurrent As SqlParameter In aspParams
                    ' The column name is the parameter name without its '@', so "@fldPrice" yields
                    ' "[fldPrice] = @fldPrice".
                    If Not pspCurrent.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pspCurrent.ParameterName)
                    End If
                    ' Create the SQL statement for updating the record
                    astrFields.Add("[" & pspCurrent.ParameterName.TrimStart("@"c) & "] = " & pspCurrent.ParameterName)
                Next

                ' Create the SQL statement for updating the record
                strSQL = "UPDATE [PRODUCT]" & _
                  " SET " & String.Join(", ", astrFields.ToArray()) & _
                  " WHERE [fldProductCode]" & _
                  " = @fldProductCode"

                Using scmCommand As New SqlClient.SqlCommand(strSQL, scConnection)

                    ' Commands running longer than five seconds fail with a timeout, which the
                    ' general catch wraps.
                    scmCommand.CommandTimeout = 5

                    ' Append the parameters to the SQL statement
                    scmCommand.Parameters.Add("@fldProductCode", SqlDbType.VarChar).Value = strfldProductCode
                    scmCommand.Parameters.AddRange(aspParams)

                    ' Execute the SQL command
                    scmCommand.ExecuteNonQuery()

                End Using
            Catch taEx As Threading.ThreadAbortException
                clsPerformance.Exception(taEx)
                ' Thread aborts are logged and rethrown unchanged, while other errors are wrapped
                ' with the table name and keep the original as InnerException.
                Throw
            Catch ex As Exception
                clsPerformance.Exception(ex)
                Throw New ApplicationException("clsDbPRODUCT.Update: Error updating record in table ""PRODUCT"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

End Class
