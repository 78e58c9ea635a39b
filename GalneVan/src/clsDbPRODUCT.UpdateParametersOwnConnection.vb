' Updates one PRODUCT row, chosen by product code, from caller-supplied parameters, each becoming
' a SET assignment whose column name is the parameter name minus its '@'; the statement runs on a
' connection opened and closed within the call.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPRODUCT

#Region "Methods"

	''' <summary>
	''' Update a record from the PRODUCT table, using one or more named SqlParameters.
	''' </summary>
	Friend Shared Sub Update(ByVal strfldProductCode As String, ByVal ParamArray aspParams() As SqlParameter)
		Using Trace As New modPerformance.TraceObject
			Dim lstFields As New List(Of String)
			Dim strSQLStatement As String
			Try
				For Each spParam As SqlParameter In aspParams
					' Each name must start with '@' because the column name is derived by
					' stripping it, e.g. @fldPrice yields [fldPrice] = @fldPrice.
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					lstFields.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
				Next

				' Build a SqlStatement
				strSQLStatement = "UPDATE [PRODUCT] SET " & String.Join(", ", lstFields.ToArray()) & " WHERE [fldProductCode] = @fldProductCode"

				Using cnRemote As New SqlConnection(g_strConnectionString)
					cnRemote.Open()
					Using cmdUpdate As New SqlCommand(strSQLStatement, cnRemote)
						cmdUpdate.CommandTimeout = 5
						cmdUpdate.Parameters.Add("@fldProductCode", SqlDbType.VarChar).Value = strfldProductCode
						cmdUpdate.Parameters.AddRange(aspParams)

						' The affected-row count is ignored, so an unknown product code updates
						' nothing and raises no error.
						cmdUpdate.ExecuteNonQuery()
					End Using
					cnRemote.Close()
				End Using
			Catch e1 As Threading.ThreadAbortException
				Trace.Exception(e1)
				' Thread aborts are logged and rethrown unchanged; other errors are wrapped with
				' the table name, keeping the original as the inner exception.
				Throw
			Catch e2 As Exception
				Trace.Exception(e2)
				Throw New ApplicationException("clsDbPRODUCT.Update: Error updating record in table ""PRODUCT"": " & e2.Message, e2)
			End Try
		End Using
	End Sub


#End Region

End Class
