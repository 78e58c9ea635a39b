' Reads and writes rows of the Supplier table through SQL Server commands. The three Update
' overloads change an existing supplier matched on fldSupplierCode, and they run on the connection
' and transaction the caller passes in, so the caller must open the connection and decide whether
' to commit. The GetDataRow, GetDataRowLike and GetDataTable functions each open their own
' connection from g_strConnectionString and fill a new clsDtSupplier, returning either the whole
' table or only its first row cast to clsDrSupplier. The overloads that take a ParamArray of
' SqlParameter build each column name from a parameter name with its '@' removed, so every
' parameter name must spell a Supplier column. Every method logs failures on a TraceObject,
' rethrows ThreadAbortException unchanged and wraps any other exception in an ApplicationException
' that keeps the original as InnerException.
#Region "Imports"

Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

#End Region

Partial Public NotInheritable Class clsDbSupplier

#Region "Public Constants - Table Fields"

#End Region

#Region "Public Shared Methods"

#Region "Update"

    ''' <summary>
    ''' Overwrites every non-key column of the supplier whose code equals strfldSupplierCode. The
    ''' code itself is never changed; it only selects the row. Because the command joins the
    ''' caller's transaction, the change commits or rolls back together with the caller's other
    ''' work. If no supplier has that code, the statement affects zero rows and no error is raised.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal strfldSupplierCode As String, ByVal strfldSupplierName As String, ByVal strfldSupplierAddress As String, ByVal strfldSupplierCity As String, ByVal strfldSupplierPostCode As String, ByVal strfldSupplierTel As String, ByVal strfldSupplierFax As String, ByVal strfldSupplierEmail As String, ByVal strfldSupplierWeb As String, ByVal strfldSupplierABN As String, ByVal strfldSupplierContact1 As String, ByVal strfldSupplierContact2 As String, ByVal blnfldSupplierActive As Boolean, ByVal strfldSupplierState As String, ByVal strfldSupplierTerms As String, ByVal blnfldSupplierExcludeExport As Nullable(Of Boolean))

        ' The TraceObject lives for the whole call and is disposed at End Using, whether the
        ' update succeeds or throws, after any exception has been recorded on it.
        Using objTrace As New TraceObject()

            Try

                '++ Build UPDATE SQL Statement.
                Dim strSQL As String = "UPDATE [Supplier]" _
                        & " SET" _
                        & " [fldSupplierName] = @fldSupplierName," _
                        & " [fldSupplierAddress] = @fldSupplierAddress," _
                        & " [fldSupplierCity] = @fldSupplierCity," _
                        & " [fldSupplierPostCode] = @fldSupplierPostCode," _
                        & " [fldSupplierTel] = @fldSupplierTel," _
                        & " [fldSupplierFax] = @fldSupplierFax," _
                        & " [fldSupplierEmail] = @fldSupplierEmail," _
                        & " [fldSupplierWeb] = @fldSupplierWeb," _
                        & " [fldSupplierABN] = @fldSupplierABN," _
                        & " [fldSupplierContact1] = @fldSupplierContact1," _
                        & " [fldSupplierContact2] = @fldSupplierContact2," _
                        & " [fldSupplierActive] = @fldSupplierActive," _
                        & " [fldSupplierState] = @fldSupplierState," _
                        & " [fldSupplierTerms] = @fldSupplierTerms," _
                        & " [fldSupplierExcludeExport] = @fldSupplierExcludeExport" _
                        & " WHERE [fldSupplierCode] = @fldSupplierCode"

                ' The method never opens scConnection, so the caller must pass it already open.
                ' Passing stTransaction enlists the command in the caller's transaction.
                Using objCommand As New SqlCommand(strSQL, scConnection, stTransaction)

                    '++ Increased command timeout because this is an important function and can not
                    '++ be allowed to fail
                    objCommand.CommandTimeout = 60

                    ' SqlClient matches parameters by name, so the order of these Add calls does
                    ' not have to follow the SET list. @fldSupplierCode is used only in the WHERE
                    ' clause.
                    objCommand.Parameters.Add("@fldSupplierCode", SqlDbType.VarChar).Value = strfldSupplierCode
                    objCommand.Parameters.Add("@fldSupplierName", SqlDbType.VarChar).Value = strfldSupplierName
                    objCommand.Parameters.Add("@fldSupplierAddress", SqlDbType.VarChar).Value = strfldSupplierAddress
                    objCommand.Parameters.Add("@fldSupplierCity", SqlDbType.VarChar).Value = strfldSupplierCity
                    objCommand.Parameters.Add("@fldSupplierPostCode", SqlDbType.VarChar).Value = strfldSupplierPostCode
                    objCommand.Parameters.Add("@fldSupplierTel", SqlDbType.VarChar).Value = strfldSupplierTel
                    objCommand.Parameters.Add("@fldSupplierFax", SqlDbType.VarChar).Value = strfldSupplierFax
                    ' Email, and Terms below, are declared NVarChar, so Unicode text in them is
                    ' sent intact. The other text columns are declared VarChar.
                    objCommand.Parameters.Add("@fldSupplierEmail", SqlDbType.NVarChar).Value = strfldSupplierEmail
                    objCommand.Parameters.Add("@fldSupplierWeb", SqlDbType.VarChar).Value = strfldSupplierWeb
                    objCommand.Parameters.Add("@fldSupplierABN", SqlDbType.VarChar).Value = strfldSupplierABN
                    objCommand.Parameters.Add("@fldSupplierContact1", SqlDbType.VarChar).Value = strfldSupplierContact1
                    objCommand.Parameters.Add("@fldSupplierContact2", SqlDbType.VarChar).Value = strfldSupplierContact2
                    objCommand.Parameters.Add("@fldSupplierActive", SqlDbType.Bit).Value = blnfldSupplierActive
                    objCommand.Parameters.Add("@fldSupplierState", SqlDbType.VarChar).Value = strfldSupplierState
                    ' A Nothing terms value becomes DBNull, so the column is set to NULL. An empty
                    ' string is stored as an empty string, not as NULL. Only Terms and
                    ' ExcludeExport get this conversion; the other strings are passed as given.
                    If strfldSupplierTerms Is Nothing Then
                        objCommand.Parameters.Add("@fldSupplierTerms", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        objCommand.Parameters.Add("@fldSupplierTerms", SqlDbType.NVarChar).Value = strfldSupplierTerms
                    End If
                    ' The Nullable(Of Boolean) has three outcomes: no value writes NULL, True
                    ' writes bit 1 and False writes bit 0.
                    If Not blnfldSupplierExcludeExport.HasValue Then
                        objCommand.Parameters.Add("@fldSupplierExcludeExport", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        objCommand.Parameters.Add("@fldSupplierExcludeExport", SqlDbType.Bit).Value = blnfldSupplierExcludeExport
                    End If

                    ' The rows-affected count returned here is discarded, so callers cannot tell
                    ' an updated supplier from a code that matched nothing.
                    objCommand.ExecuteNonQuery()

                End Using

            Catch exThread As Threading.ThreadAbortException

                ' The thread abort is logged and then rethrown as itself with Throw, which keeps
                ' its stack trace and stops it from being turned into an ApplicationException by
                ' the next Catch.
                objTrace.Exception(exThread)
                Throw

            Catch exSQL As Exception

                objTrace.Exception(exSQL)
                ' Any other failure, including SqlException and timeouts, is logged and wrapped.
                ' The message gets this method and table as a prefix, and the original exception
                ' is kept as InnerException for callers that need the SQL error details.
                Throw New ApplicationException("clsDbSupplier.Update: Error updating record in table ""Supplier"": " & exSQL.Message, exSQL)

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Runs the same full-column UPDATE as the overload above, but takes every value, including the
    ''' key, from a clsDrSupplier row looked up through the FieldName constants. Null columns in the
    ''' row come back as DBNull.Value and are written as NULL, so this overload needs no Nothing
    ''' checks.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal drRow As clsDrSupplier)

        Using objTrace As New TraceObject()

            Try

                '++ Build UPDATE SQL Statement.
                Dim strSQL As String = "UPDATE [Supplier]" _
                        & " SET" _
                        & " [fldSupplierName] = @fldSupplierName," _
                        & " [fldSupplierAddress] = @fldSupplierAddress," _
                        & " [fldSupplierCity] = @fldSupplierCity," _
                        & " [fldSupplierPostCode] = @fldSupplierPostCode," _
                        & " [fldSupplierTel] = @fldSupplierTel," _
                        & " [fldSupplierFax] = @fldSupplierFax," _
                        & " [fldSupplierEmail] = @fldSupplierEmail," _
                        & " [fldSupplierWeb] = @fldSupplierWeb," _
                        & " [fldSupplierABN] = @fldSupplierABN," _
                        & " [fldSupplierContact1] = @fldSupplierContact1," _
                        & " [fldSupplierContact2] = @fldSupplierContact2," _
                        & " [fldSupplierActive] = @fldSupplierActive," _
                        & " [fldSupplierState] = @fldSupplierState," _
                        & " [fldSupplierTerms] = @fldSupplierTerms," _
                        & " [fldSupplierExcludeExport] = @fldSupplierExcludeExport" _
                        & " WHERE [fldSupplierCode] = @fldSupplierCode"

                Using objCommand As New SqlCommand(strSQL, scConnection, stTransaction)

                    '++ Increased command timeout because this is an important function and can not
                    '++ be allowed to fail
                    objCommand.CommandTimeout = 60

                    ' The row indexer returns the row's current value. If the code was edited in
                    ' the row before this call, the UPDATE targets the supplier with the edited
                    ' code rather than the one originally loaded.
                    objCommand.Parameters.Add("@fldSupplierCode", SqlDbType.VarChar).Value = drRow(FieldNamefldSupplierCode)
                    objCommand.Parameters.Add("@fldSupplierName", SqlDbType.VarChar).Value = drRow(FieldNamefldSupplierName)
                    objCommand.Parameters.Add("@fldSupplierAddress", SqlDbType.VarChar).Value = drRow(FieldNamefldSupplierAddress)
                    objCommand.Parameters.Add("@fldSupplierCity", SqlDbType.VarChar).Value = drRow(FieldNamefldSupplierCity)
                    objCommand.Parameters.Add("@fldSupplierPostCode", SqlDbType.VarChar).Value = drRow(FieldNamefldSupplierPostCode)
                    objCommand.Parameters.Add("@fldSupplierTel", SqlDbType.VarChar).Value = drRow(FieldNamefldSupplierTel)
                    objCommand.Parameters.Add("@fldSupplierFax", SqlDbType.VarChar).Value = drRow(FieldNamefldSupplierFax)
                    objCommand.Parameters.Add("@fldSupplierEmail", SqlDbType.NVarChar).Value = drRow(FieldNamefldSupplierEmail)
                    objCommand.Parameters.Add("@fldSupplierWeb", SqlDbType.VarChar).Value = drRow(FieldNamefldSupplierWeb)
                    objCommand.Parameters.Add("@fldSupplierABN", SqlDbType.VarChar).Value = drRow(FieldNamefldSupplierABN)
                    objCommand.Parameters.Add("@fldSupplierContact1", SqlDbType.VarChar).Value = drRow(FieldNamefldSupplierContact1)
                    objCommand.Parameters.Add("@fldSupplierContact2", SqlDbType.VarChar).Value = drRow(FieldNamefldSupplierContact2)
                    ' The Active and ExcludeExport values are passed as whatever object the row
                    ' holds, so a DBNull in either column reaches the server as NULL.
                    objCommand.Parameters.Add("@fldSupplierActive", SqlDbType.Bit).Value = drRow(FieldNamefldSupplierActive)
                    objCommand.Parameters.Add("@fldSupplierState", SqlDbType.VarChar).Value = drRow(FieldNamefldSupplierState)
                    objCommand.Parameters.Add("@fldSupplierTerms", SqlDbType.NVarChar).Value = drRow(FieldNamefldSupplierTerms)
                    objCommand.Parameters.Add("@fldSupplierExcludeExport", SqlDbType.Bit).Value = drRow(FieldNamefldSupplierExcludeExport)

                    objCommand.ExecuteNonQuery()

                End Using

            Catch exThread As Threading.ThreadAbortException

                objTrace.Exception(exThread)
                Throw

            Catch exSQL As Exception

                objTrace.Exception(exSQL)
                Throw New ApplicationException("clsDbSupplier.Update: Error updating record in table ""Supplier"": " & exSQL.Message, exSQL)

            End Try

        End Using

    End Sub

    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal strfldSupplierCode As String, ByVal ParamArray aspParams As SqlParameter())

        Using objTrace As New TraceObject()

            '++ Create list to hold the fields to be updated. Field names should match the respective
            '++ paramater names with the leading @ removed.
            Dim lstSetFields As New List(Of String)

            Try

                '++ Check for naming of parameters from caller.
                For Each spCurrent As SqlParameter In aspParams
                    ' This Throw sits inside the Try, so the generic Catch below logs it and wraps
                    ' it again. The caller sees "clsDbSupplier.Update: ..." with this exception as
                    ' InnerException.
                    If Not spCurrent.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrent.ParameterName)
                    Else
                        ' TrimStart strips every leading '@', so "@fldSupplierName" gives the SET
                        ' item "[fldSupplierName] = @fldSupplierName". The column name comes
                        ' straight from the parameter name, and the value travels in the
                        ' parameter.
                        lstSetFields.Add("[" & spCurrent.ParameterName.TrimStart("@"c) & "] = " & spCurrent.ParameterName)
                    End If
                Next

                '++ Build UPDATE SQL Statement.
                Dim strSQL As String = "UPDATE [Supplier] SET " & String.Join(", ", lstSetFields.ToArray()) & " WHERE [fldSupplierCode] = @fldSupplierCode"

                Using objCommand As New SqlCommand(strSQL, scConnection, stTransaction)

                    '++ Increased command timeout because this is an important function and can not
                    '++ be allowed to fail
                    objCommand.CommandTimeout = 60
                    ' The key parameter is added by this method, so callers pass the code as
                    ' strfldSupplierCode and not in aspParams.
                    objCommand.Parameters.Add("@fldSupplierCode", SqlDbType.VarChar).Value = strfldSupplierCode

                    '++ Add field paramters.
                    objCommand.Parameters.AddRange(aspParams)

                    ' As in the other overloads, the affected-row count is ignored.
                    objCommand.ExecuteNonQuery()

                End Using

            Catch exThread As Threading.ThreadAbortException

                objTrace.Exception(exThread)
                Throw

            Catch exSQL As Exception

                objTrace.Exception(exSQL)
                Throw New ApplicationException("clsDbSupplier.Update: Error updating record in table ""Supplier"": " & exSQL.Message, exSQL)

            End Try

        End Using

    End Sub

#End Region

#Region "GetDataRow"

    ''' <summary>
    ''' Returns the first row of an unfiltered SELECT over the whole Supplier table, or Nothing when
    ''' the table is empty. With no ORDER BY, which supplier comes first is decided by the server.
    ''' </summary>
    Friend Shared Function GetDataRow() As clsDrSupplier

        Using objTrace As New TraceObject()

            ' Setting the result to Nothing first makes Nothing the result whenever Fill returns
            ' no rows.
            GetDataRow = Nothing

            Try

                '++ Create SQL command string.
                Dim strSQL As String = "SELECT [fldSupplierCode], [fldSupplierName], [fldSupplierAddress], [fldSupplierCity], [fldSupplierPostCode], [fldSupplierTel], [fldSupplierFax], [fldSupplierEmail], [fldSupplierWeb], [fldSupplierABN], [fldSupplierContact1], [fldSupplierContact2], [fldSupplierActive], [fldSupplierState], [fldSupplierTerms], [fldSupplierExcludeExport]" _
                        & " FROM [Supplier]"

                '++ Create database connection.
                Using scConnection As New SqlConnection(g_strConnectionString)

                    '++ Open database connection.
                    scConnection.Open()

                    '++ Create command object.
                    Using objCommand As New SqlCommand(strSQL, scConnection)

                        '++ Increased command timeout because this is an important function and can not
                        '++ be allowed to fail.
                        objCommand.CommandTimeout = 60

                        '++ Create data adapter.
                        Using objDataAdapter As New SqlDataAdapter(objCommand)

                            '++ Create data table.
                            Using objDataTable As New clsDtSupplier

                                '++ Fill data table.
                                objDataAdapter.Fill(objDataTable)

                                '++ If row retrieved set return variable.
                                If objDataTable.Rows.Count > 0 Then
                                    ' Only the first row is kept. Any other rows that Fill read
                                    ' are dropped along with the table.
                                    GetDataRow = CType(objDataTable.Rows(0), clsDrSupplier)
                                End If

                            End Using

                        End Using

                    End Using

                    '++ Close database connection.
                    scConnection.Close()

                End Using

            Catch exThread As Threading.ThreadAbortException

                objTrace.Exception(exThread)
                Throw

            Catch exSQL As Exception

                objTrace.Exception(exSQL)
                ' The same wrapping pattern as Update applies, with a GetDataRow prefix on the
                ' message.
                Throw New ApplicationException("clsDbSupplier.GetDataRow: Error retrieving data from table ""Supplier"": " & exSQL.Message, exSQL)

            End Try

        End Using

    End Function

    Friend Shared Function GetDataRow(ByVal ParamArray aspParams As SqlParameter()) As clsDrSupplier

        Using objTrace As New TraceObject()

            GetDataRow = Nothing
            Dim lstWhereFields As New List(Of String)()

            Try

                '++ Create SQL command string.
                Dim strSQL As String = "SELECT [fldSupplierCode], [fldSupplierName], [fldSupplierAddress], [fldSupplierCity], [fldSupplierPostCode], [fldSupplierTel], [fldSupplierFax], [fldSupplierEmail], [fldSupplierWeb], [fldSupplierABN], [fldSupplierContact1], [fldSupplierContact2], [fldSupplierActive], [fldSupplierState], [fldSupplierTerms], [fldSupplierExcludeExport]" _
                        & " FROM [Supplier]"

                '++ Add where clause.
                For Each spCurrent As SqlParameter In aspParams
                    ' A name without '@' raises an ApplicationException inside the Try, which the
                    ' generic Catch then wraps with the GetDataRow prefix.
                    If Not spCurrent.ParameterName.StartsWith("@"c) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrent.ParameterName)
                    Else
                        ' Trim removes '@' from both ends of the name, while Update uses
                        ' TrimStart, so a name ending in '@' loses that character only here. A
                        ' parameter whose value is DBNull compares with '=' and, under SQL
                        ' Server's default null handling, matches no rows.
                        lstWhereFields.Add("[" & spCurrent.ParameterName.Trim("@"c) & "] = " & spCurrent.ParameterName)
                    End If
                Next

                ' The WHERE keyword is added only when at least one condition exists. Without this
                ' check, an empty parameter list would leave a bare WHERE and invalid SQL.
                If lstWhereFields.Count > 0 Then
                    ' VB's Join puts " AND " only between conditions, so all conditions must hold
                    ' for a row to match.
                    strSQL += (" WHERE " & Join(lstWhereFields.ToArray(), " AND "))
                End If

                '++ Create database connection.
                Using scConnection As New SqlConnection(g_strConnectionString)

                    '++ Open database connection.
                    scConnection.Open()

                    '++ Create command object.
                    Using objCommand As New SqlCommand(strSQL, scConnection)

                        '++ Increased command timeout because this is an important function and can not
                        '++ be allowed to fail.
                        objCommand.CommandTimeout = 60

                        '++ Add parameters.
                        objCommand.Parameters.AddRange(aspParams)

                        '++ Create data adapter.
                        Using objDataAdapter As New SqlDataAdapter(objCommand)

                            '++ Create data table.
                            Using objDataTable As New clsDtSupplier

                                '++ Fill data table.
                                objDataAdapter.Fill(objDataTable)

                                '++ If row retrieved set return variable.
                                If objDataTable.Rows.Count > 0 Then
                                    ' When several suppliers match, only the first is returned,
                                    ' and with no ORDER BY which one comes first is not defined.
                                    GetDataRow = CType(objDataTable.Rows(0), clsDrSupplier)
                                End If

                            End Using

                        End Using

                    End Using

                    '++ Close database connection.
                    scConnection.Close()

                End Using

            Catch exThread As Threading.ThreadAbortException

                objTrace.Exception(exThread)
                Throw

            Catch exSQL As Exception

                objTrace.Exception(exSQL)
                Throw New ApplicationException("clsDbSupplier.GetDataRow: Error retrieving data from table ""Supplier"": " & exSQL.Message, exSQL)

            End Try

        End Using

    End Function

    Friend Shared Function GetDataRowLike(ByVal ParamArray aspParams As SqlParameter()) As clsDrSupplier

        Using objTrace As New TraceObject()

            GetDataRowLike = Nothing
            Dim lstWhereFields As New List(Of String)()

            Try

                '++ Create SQL command string.
                Dim strSQL As String = "SELECT [fldSupplierCode], [fldSupplierName], [fldSupplierAddress], [fldSupplierCity], [fldSupplierPostCode], [fldSupplierTel], [fldSupplierFax], [fldSupplierEmail], [fldSupplierWeb], [fldSupplierABN], [fldSupplierContact1], [fldSupplierContact2], [fldSupplierActive], [fldSupplierState], [fldSupplierTerms], [fldSupplierExcludeExport]" _
                        & " FROM [Supplier]"

                '++ Add where clause.
                For Each spCurrent As SqlParameter In aspParams
                    If Not spCurrent.ParameterName.StartsWith("@"c) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrent.ParameterName)
                    Else
                        '++ If the value being search for is a String, use the LIKE operator.
                        If TypeOf spCurrent.Value Is String Then
                            ' LIKE without wildcards behaves as an exact match, so a plain string
                            ' still works but matches a whole value only.
                            lstWhereFields.Add("[" & spCurrent.ParameterName.Trim("@"c) & "] LIKE " & spCurrent.ParameterName)
                        Else
                            lstWhereFields.Add("[" & spCurrent.ParameterName.Trim("@"c) & "] = " & spCurrent.ParameterName)
                        End If
                    End If
                Next

                If lstWhereFields.Count > 0 Then
                    strSQL += (" WHERE " & Join(lstWhereFields.ToArray(), " AND "))
                End If

                '++ Create database connection.
                Using scConnection As New SqlConnection(g_strConnectionString)

                    '++ Open database connection.
                    scConnection.Open()

                    '++ Create command object.
                    Using objCommand As New SqlCommand(strSQL, scConnection)

                        '++ Increased command timeout because this is an important function and can not
                        '++ be allowed to fail.
                        objCommand.CommandTimeout = 60

                        '++ Add parameters.
                        objCommand.Parameters.AddRange(aspParams)

                        '++ Create data adapter.
                        Using objDataAdapter As New SqlDataAdapter(objCommand)

                            '++ Create data table.
                            Using objDataTable As New clsDtSupplier

                                '++ Fill data table.
                                objDataAdapter.Fill(objDataTable)

                                '++ If row retrieved set return variable.
                                If objDataTable.Rows.Count > 0 Then
                                    ' The first matching row is returned, so a broad pattern may
                                    ' pick an arbitrary supplier among many.
                                    GetDataRowLike = CType(objDataTable.Rows(0), clsDrSupplier)
                                End If

                            End Using

                        End Using

                    End Using

                    '++ Close database connection.
                    scConnection.Close()

                End Using

            Catch exThread As Threading.ThreadAbortException

                objTrace.Exception(exThread)
                Throw

            Catch exSQL As Exception

                objTrace.Exception(exSQL)
                Throw New ApplicationException("clsDbSupplier.GetDataRow: Error retrieving data from table ""Supplier"": " & exSQL.Message, exSQL)

            End Try

        End Using

    End Function

    ''' <summary>
    ''' Looks up one supplier by code and returns Nothing when no row matches. If several rows had
    ''' the same code, only the first would be returned.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal strfldSupplierCode As String) As clsDrSupplier

        Using objTrace As New TraceObject()

            GetDataRow = Nothing

            Try

                '++ Create SQL command string.
                Dim strSQL As String = "SELECT [fldSupplierCode], [fldSupplierName], [fldSupplierAddress], [fldSupplierCity], [fldSupplierPostCode], [fldSupplierTel], [fldSupplierFax], [fldSupplierEmail], [fldSupplierWeb], [fldSupplierABN], [fldSupplierContact1], [fldSupplierContact2], [fldSupplierActive], [fldSupplierState], [fldSupplierTerms], [fldSupplierExcludeExport]" _
                        & " FROM [Supplier]" _
                        & " WHERE [fldSupplierCode] = @fldSupplierCode"

                '++ Create database connection.
                Using scConnection As New SqlConnection(g_strConnectionString)

                    '++ Open database connection.
                    scConnection.Open()

                    '++ Create command object with parameters.
                    Using objCommand As New SqlCommand(strSQL, scConnection)

                        '++ Increased command timeout because this is an important function and can not
                        '++ be allowed to fail
                        objCommand.CommandTimeout = 60
                        ' AddWithValue infers the SQL type from the .NET value, so a String code
                        ' is sent as NVarChar, while Update declares @fldSupplierCode as VarChar.
                        objCommand.Parameters.AddWithValue("@fldSupplierCode", strfldSupplierCode)

                        '++ Create data adapter.
                        Using objDataAdapter As New SqlDataAdapter(objCommand)

                            '++ Create data table.
                            Using objDataTable As New clsDtSupplier

                                '++ Fill data table.
                                objDataAdapter.Fill(objDataTable)

                                '++ If row retrieved set return variable.
                                If objDataTable.Rows.Count > 0 Then
                                    ' The row is cast to clsDrSupplier because clsDtSupplier fills
                                    ' with that row type. Any further rows are dropped.
                                    GetDataRow = CType(objDataTable.Rows(0), clsDrSupplier)
                                End If

                            End Using

                        End Using

                    End Using

                    '++ Close database connection.
                    scConnection.Close()

                End Using

            Catch exThread As Threading.ThreadAbortException

                objTrace.Exception(exThread)
                Throw

            Catch exSQL As Exception

                objTrace.Exception(exSQL)
                Throw New ApplicationException("clsDbSupplier.GetDataRow: Error retrieving data from table ""Supplier"": " & exSQL.Message, exSQL)

            End Try

        End Using

    End Function

#End Region

#Region "GetDataTable"

    ''' <summary>
    ''' Returns every supplier as a new clsDtSupplier. The table is created outside any Using block,
    ''' so it is not disposed here, and the caller owns it.
    ''' </summary>
    Friend Shared Function GetDataTable() As clsDtSupplier

        Using objTrace As New TraceObject()

            Try

                '++ Create SQL command string.
                Dim strSQL As String = "SELECT [fldSupplierCode], [fldSupplierName], [fldSupplierAddress], [fldSupplierCity], [fldSupplierPostCode], [fldSupplierTel], [fldSupplierFax], [fldSupplierEmail], [fldSupplierWeb], [fldSupplierABN], [fldSupplierContact1], [fldSupplierContact2], [fldSupplierActive], [fldSupplierState], [fldSupplierTerms], [fldSupplierExcludeExport]" _
                        & " FROM [Supplier]"

                '++ Create database connection.
                Using scConnection As New SqlConnection(g_strConnectionString)

                    '++ Open database connection.
                    scConnection.Open()

                    '++ Create command object.
                    Using objCommand As New SqlCommand(strSQL, scConnection)

                        '++ Increased command timeout because this is an important function and can not
                        '++ be allowed to fail.
                        objCommand.CommandTimeout = 60

                        '++ Create data adapter.
                        Using objDataAdapter As New SqlDataAdapter(objCommand)

                            '++ Create and fill data table.
                            GetDataTable = New clsDtSupplier
                            objDataAdapter.Fill(GetDataTable)

                        End Using

                    End Using

                    '++ Close database connection.
                    scConnection.Close()

                End Using

            Catch exThread As Threading.ThreadAbortException

                objTrace.Exception(exThread)
                Throw

            Catch exSQL As Exception

                objTrace.Exception(exSQL)
                Throw New ApplicationException("clsDbSupplier.GetDataTable: Error retrieving data from table ""Supplier"": " & exSQL.Message, exSQL)

            End Try

        End Using

    End Function

    ''' <summary>
    ''' Returns every supplier ordered by strOrderBy, which is appended to the SQL as text. The
    ''' check below lets through only word characters, whitespace, square brackets, commas and
    ''' periods, so "[fldSupplierName] DESC, fldSupplierCode" passes, while any value containing a
    ''' quote, semicolon, dash or parenthesis is rejected.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String) As clsDtSupplier

        ' When strOrderBy is Nothing or empty and the pattern accepts the empty string, the
        ' statement ends in "ORDER BY (SELECT NULL)". SQL Server accepts that clause, but it
        ' leaves row order unspecified. Any other accepted value is appended to the SQL as
        ' written.
        Using objTrace As New TraceObject()

            Try

                '++ Only allow column names, brackets, commas and sort directions in the ORDER BY clause.
                If Not Regex.IsMatch(If(strOrderBy, ""), g_strOrderByListPattern) Then
                    ' Because the throw is inside the Try, a rejected clause is logged and then
                    ' wrapped again by the generic Catch, with the original message kept as
                    ' InnerException.
                    Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
                End If

                '++ Create SQL command string.
                Dim strSQL As String = "SELECT [fldSupplierCode], [fldSupplierName], [fldSupplierAddress], [fldSupplierCity], [fldSupplierPostCode], [fldSupplierTel], [fldSupplierFax], [fldSupplierEmail], [fldSupplierWeb], [fldSupplierABN], [fldSupplierContact1], [fldSupplierContact2], [fldSupplierActive], [fldSupplierState], [fldSupplierTerms], [fldSupplierExcludeExport]" _
                        & " FROM [Supplier]" _
                        & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                '++ Create database connection.
                Using scConnection As New SqlConnection(g_strConnectionString)

                    '++ Open database connection.
                    scConnection.Open()

                    '++ Create command object.
                    Using objCommand As New SqlCommand(strSQL, scConnection)

                        '++ Increased command timeout because this is an important function and can not
                        '++ be allowed to fail.
                        objCommand.CommandTimeout = 60

                        '++ Create data adapter.
                        Using objDataAdapter As New SqlDataAdapter(objCommand)

                            '++ Create and fill data table.
                            GetDataTableSort = New clsDtSupplier
                            ' Fill adds rows in the order the server returns them, which follows
                            ' the ORDER BY text, so the row order of the returned table reflects
                            ' strOrderBy.
                            objDataAdapter.Fill(GetDataTableSort)

                        End Using

                    End Using

                    '++ Close database connection.
                    scConnection.Close()

                End Using

            Catch exThread As Threading.ThreadAbortException

                objTrace.Exception(exThread)
                Throw

            Catch exSQL As Exception

                objTrace.Exception(exSQL)
                Throw New ApplicationException("clsDbSupplier.GetDataTable: Error retrieving data from table ""Supplier"": " & exSQL.Message, exSQL)

            End Try

        End Using

    End Function

    ''' <summary>
    ''' Returns every supplier matching all parameters by equality, joined with AND, in a new
    ''' caller-owned clsDtSupplier. With no parameters it returns the whole table, like the
    ''' parameterless overload. A table with no rows, not Nothing, is returned when nothing matches.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal ParamArray aspParams As SqlParameter()) As clsDtSupplier

        Using objTrace As New TraceObject()

            Dim lstWhereFields As New List(Of String)()

            Try

                '++ Create SQL command string.
                Dim strSQL As String = "SELECT [fldSupplierCode], [fldSupplierName], [fldSupplierAddress], [fldSupplierCity], [fldSupplierPostCode], [fldSupplierTel], [fldSupplierFax], [fldSupplierEmail], [fldSupplierWeb], [fldSupplierABN], [fldSupplierContact1], [fldSupplierContact2], [fldSupplierActive], [fldSupplierState], [fldSupplierTerms], [fldSupplierExcludeExport]" _
                        & " FROM [Supplier]"

                '++ Add where clause.
                For Each spCurrent As SqlParameter In aspParams
                    If Not spCurrent.ParameterName.StartsWith("@"c) Then
                        ' This name check runs inside the Try, so a missing '@' is reported
                        ' wrapped with the GetDataTable prefix.
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrent.ParameterName)
                    Else
                        ' Each parameter becomes one equality condition. For example,
                        ' "@fldSupplierActive" gives "[fldSupplierActive] = @fldSupplierActive",
                        ' with the column name taken from the parameter name.
                        lstWhereFields.Add("[" & spCurrent.ParameterName.Trim("@"c) & "] = " & spCurrent.ParameterName)
                    End If
                Next

                ' The WHERE is skipped for an empty parameter list, so the unfiltered SELECT stays
                ' valid.
                If lstWhereFields.Count > 0 Then
                    strSQL += (" WHERE " & Join(lstWhereFields.ToArray(), " AND "))
                End If

                '++ Create database connection.
                Using scConnection As New SqlConnection(g_strConnectionString)

                    '++ Open database connection.
                    scConnection.Open()

                    '++ Create command object.
                    Using objCommand As New SqlCommand(strSQL, scConnection)

                        '++ Increased command timeout because this is an important function and can not
                        '++ be allowed to fail.
                        objCommand.CommandTimeout = 60

                        '++ Add parameters.
                        objCommand.Parameters.AddRange(aspParams)

                        '++ Create data adapter.
                        Using objDataAdapter As New SqlDataAdapter(objCommand)

                            '++ Create and fill data table.
                            GetDataTable = New clsDtSupplier
                            ' The table is filled in place and then returned. Disposing the
                            ' adapter and command afterwards does not affect the rows already
                            ' loaded.
                            objDataAdapter.Fill(GetDataTable)

                        End Using

                    End Using

                    '++ Close database connection.
                    scConnection.Close()

                End Using

            Catch exThread As Threading.ThreadAbortException

                objTrace.Exception(exThread)
                Throw

            Catch exSQL As Exception

                objTrace.Exception(exSQL)
                ' The same wrapping as the other query functions applies: the exception is logged,
                ' then rethrown with the GetDataTable prefix and the original as InnerException.
                Throw New ApplicationException("clsDbSupplier.GetDataTable: Error retrieving data from table ""Supplier"": " & exSQL.Message, exSQL)

            End Try

        End Using

    End Function

#End Region

#End Region

End Class
