' Updates rows of the POSKitItem table in SQL Server through ADO.NET, and reads one row back.
' There are three ways to update: typed arguments that rewrite every non-key column, a typed data
' row whose column values are copied into the same statement, or a caller-chosen set of
' SqlParameters that rewrites only the named columns. Each of these has a twin that also takes a
' SqlTransaction. Every update runs on a connection the caller has already opened and finds the
' record by POSKitItemID, while GetDataRow opens its own connection. All methods run inside a
' performance trace object, log any exception to it, and rethrow it wrapped in an
' ApplicationException, except a thread abort, which passes through unchanged.
Partial Public NotInheritable Class clsDbPOSKitItem
    ''' <summary>
    ''' These constants are column names used as keys into the typed data row by the row-based
    ''' Update overloads. Each value must match the column name in the SQL text exactly, or the row
    ''' lookup fails before any statement is sent.
    ''' </summary>
    Public Const FieldNamePOSKitItemID As String = "POSKitItemID"
    Public Const FieldNamePOSKitID As String = "POSKitID"
    Public Const FieldNamePOSKitItemQty As String = "POSKitItemQty"
    Public Const FieldNamePOSKitItemTolerance As String = "POSKitItemTolerance"
    ''' <summary>
    ''' The spelling of this value is the same as the column and parameter name in every statement
    ''' in this class, so the two must be changed together.
    ''' </summary>
    Public Const FieldNamePOSKitItmeAllowInterchange As String = "POSKitItmeAllowInterchange"
    Public Const FieldNamePOSKitItemIsActive As String = "POSKitItemIsActive"
    ''' <summary>
    ''' Nothing in this class fills the Created and Modified columns automatically. Every full
    ''' update writes whatever the caller supplies, including NULL.
    ''' </summary>
    Public Const FieldNamePOSKitItemCreated As String = "POSKitItemCreated"
    Public Const FieldNamePOSKitItemModified As String = "POSKitItemModified"

    ''' <summary>
    '''   Update record in table "POSKitItem"
    ''' </summary>
    ''' <param name="scConnection">Open and valid SqlConnection object</param>
    ''' <param name="guidPOSKitItemID">Guid POSKitItemID</param>
    ''' <param name="guidPOSKitID">Guid POSKitID</param>
    ''' <param name="strProductCode">String ProductCode</param>
    ''' <param name="intProductCategoryID">Integer ProductCategoryID</param>
    ''' <param name="intProductTypeID">Integer ProductTypeID</param>
    ''' <param name="intProductLocationID">Integer ProductLocationID</param>
    ''' <param name="strProductGrade">String ProductGrade</param>
    ''' <param name="decPOSKitItemQty">Decimal POSKitItemQty</param>
    ''' <param name="decPOSKitItemTolerance">Decimal POSKitItemTolerance</param>
    ''' <param name="blnPOSKitItmeAllowInterchange">Boolean POSKitItmeAllowInterchange</param>
    ''' <param name="blnPOSKitItemIsActive">Boolean POSKitItemIsActive</param>
    ''' <param name="dtPOSKitItemCreated">Date POSKitItemCreated</param>
    ''' <param name="dtPOSKitItemModified">Date POSKitItemModified</param>
    ''' <remarks>Any excess parameters will be ignored</remarks>
    Friend Shared Sub Update(
     ByVal scConnection As SqlClient.SqlConnection, _
     ByVal guidPOSKitItemID As System.Guid, _
     ByVal guidPOSKitID As System.Nullable(Of System.Guid), _
     ByVal strProductCode As String, _
     ByVal intProductCategoryID As System.Nullable(Of Integer), _
     ByVal intProductTypeID As System.Nullable(Of Integer), _
     ByVal intProductLocationID As System.Nullable(Of Integer), _
     ByVal strProductGrade As String, _
     ByVal decPOSKitItemQty As System.Nullable(Of Decimal), _
     ByVal decPOSKitItemTolerance As System.Nullable(Of Decimal), _
     ByVal blnPOSKitItmeAllowInterchange As System.Nullable(Of Boolean), _
     ByVal blnPOSKitItemIsActive As System.Nullable(Of Boolean), _
     ByVal dtPOSKitItemCreated As System.Nullable(Of DateTime), _
     ByVal dtPOSKitItemModified As System.Nullable(Of DateTime) _
    )
        ' The trace object covers the whole call and is disposed when the Using block ends, even
        ' when an exception leaves it. The catch blocks log to it before rethrowing.
        Using objPerformanceTrace As New modPerformance.TraceObject()
            Try
                ' The statement rewrites all twelve non-key columns. A caller who wants to change
                ' one column must still pass the current values of the others, because any
                ' argument left as Nothing clears its column to NULL.
                Dim strSQL As String = "UPDATE [POSKitItem] SET [POSKitID] = @POSKitID, [ProductCode] = @ProductCode, [ProductCategoryID] = @ProductCategoryID, [ProductTypeID] = @ProductTypeID, [ProductLocationID] = @ProductLocationID, [ProductGrade] = @ProductGrade, [POSKitItemQty] = @POSKitItemQty, [POSKitItemTolerance] = @POSKitItemTolerance, [POSKitItmeAllowInterchange] = @POSKitItmeAllowInterchange, [POSKitItemIsActive] = @POSKitItemIsActive, [POSKitItemCreated] = @POSKitItemCreated, [POSKitItemModified] = @POSKitItemModified WHERE [POSKitItemID] = @POSKitItemID"

                ' The command uses the caller's connection as it is. This method never opens or
                ' closes it, so the connection must already be open and stays open afterwards.
                Using objSqlCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    ' The timeout is five seconds. A statement that runs longer, for example
                    ' because it is blocked by a lock, raises a SqlException, which arrives at the
                    ' caller wrapped by the general handler below.
                    objSqlCommand.CommandTimeout = 5

                    ' The key is a plain Guid and cannot be NULL. Guid.Empty is sent as a normal
                    ' value and matches only a row stored with that key.
                    objSqlCommand.Parameters.Add("@POSKitItemID", SqlDbType.UniqueIdentifier).Value = guidPOSKitItemID
                    ' A parameter whose Value is Nothing is not sent at all, and SqlClient then
                    ' fails with a missing-parameter error. So every nullable argument without a
                    ' value is mapped to DBNull.Value, which writes SQL NULL.
                    If (guidPOSKitID.HasValue = False) Then
                        objSqlCommand.Parameters.Add("@POSKitID", SqlDbType.UniqueIdentifier).Value = System.DBNull.Value
                    Else
                        ' Assigning a Nullable that has a value to the Object-typed Value boxes
                        ' the underlying Guid, so the parameter receives a plain Guid.
                        objSqlCommand.Parameters.Add("@POSKitID", SqlDbType.UniqueIdentifier).Value = guidPOSKitID
                    End If
                    ' Strings are tested only for Nothing. A zero-length string is not Nothing, so
                    ' it is written as a zero-length value and not as NULL.
                    If (strProductCode Is Nothing) Then
                        objSqlCommand.Parameters.Add("@ProductCode", SqlDbType.NVarChar).Value = System.DBNull.Value
                    Else
                        objSqlCommand.Parameters.Add("@ProductCode", SqlDbType.NVarChar).Value = strProductCode
                    End If
                    If (intProductCategoryID.HasValue = False) Then
                        objSqlCommand.Parameters.Add("@ProductCategoryID", SqlDbType.Int).Value = System.DBNull.Value
                    Else
                        objSqlCommand.Parameters.Add("@ProductCategoryID", SqlDbType.Int).Value = intProductCategoryID
                    End If
                    If (intProductTypeID.HasValue = False) Then
                        objSqlCommand.Parameters.Add("@ProductTypeID", SqlDbType.Int).Value = System.DBNull.Value
                    Else
                        objSqlCommand.Parameters.Add("@ProductTypeID", SqlDbType.Int).Value = intProductTypeID
                    End If
                    If (intProductLocationID.HasValue = False) Then
                        objSqlCommand.Parameters.Add("@ProductLocationID", SqlDbType.Int).Value = System.DBNull.Value
                    Else
                        objSqlCommand.Parameters.Add("@ProductLocationID", SqlDbType.Int).Value = intProductLocationID
                    End If
                    If (strProductGrade Is Nothing) Then
                        objSqlCommand.Parameters.Add("@ProductGrade", SqlDbType.NVarChar).Value = System.DBNull.Value
                    Else
                        objSqlCommand.Parameters.Add("@ProductGrade", SqlDbType.NVarChar).Value = strProductGrade
                    End If
                    ' No precision or scale is set. The value goes out with its own precision and
                    ' scale, and the server converts it to the column's type. A value that does
                    ' not fit fails the whole statement.
                    If (decPOSKitItemQty.HasValue = False) Then
                        objSqlCommand.Parameters.Add("@POSKitItemQty", SqlDbType.Decimal).Value = System.DBNull.Value
                    Else
                        objSqlCommand.Parameters.Add("@POSKitItemQty", SqlDbType.Decimal).Value = decPOSKitItemQty
                    End If
                    If (decPOSKitItemTolerance.HasValue = False) Then
                        objSqlCommand.Parameters.Add("@POSKitItemTolerance", SqlDbType.Decimal).Value = System.DBNull.Value
                    Else
                        objSqlCommand.Parameters.Add("@POSKitItemTolerance", SqlDbType.Decimal).Value = decPOSKitItemTolerance
                    End If
                    ' Bit parameters carry True as 1 and False as 0. Without a value, the column
                    ' becomes NULL, not False.
                    If (blnPOSKitItmeAllowInterchange.HasValue = False) Then
                        objSqlCommand.Parameters.Add("@POSKitItmeAllowInterchange", SqlDbType.Bit).Value = System.DBNull.Value
                    Else
                        objSqlCommand.Parameters.Add("@POSKitItmeAllowInterchange", SqlDbType.Bit).Value = blnPOSKitItmeAllowInterchange
                    End If
                    If (blnPOSKitItemIsActive.HasValue = False) Then
                        objSqlCommand.Parameters.Add("@POSKitItemIsActive", SqlDbType.Bit).Value = System.DBNull.Value
                    Else
                        objSqlCommand.Parameters.Add("@POSKitItemIsActive", SqlDbType.Bit).Value = blnPOSKitItemIsActive
                    End If
                    ' SqlDbType.DateTime has a narrower range than .NET DateTime. A value below
                    ' it, such as DateTime.MinValue, fails when the command executes and reaches
                    ' the caller as the wrapped ApplicationException.
                    If (dtPOSKitItemCreated.HasValue = False) Then
                        objSqlCommand.Parameters.Add("@POSKitItemCreated", SqlDbType.DateTime).Value = System.DBNull.Value
                    Else
                        objSqlCommand.Parameters.Add("@POSKitItemCreated", SqlDbType.DateTime).Value = dtPOSKitItemCreated
                    End If
                    If (dtPOSKitItemModified.HasValue = False) Then
                        objSqlCommand.Parameters.Add("@POSKitItemModified", SqlDbType.DateTime).Value = System.DBNull.Value
                    Else
                        objSqlCommand.Parameters.Add("@POSKitItemModified", SqlDbType.DateTime).Value = dtPOSKitItemModified
                    End If

                    ' The count of affected rows is discarded. If no record has the given
                    ' POSKitItemID, nothing changes and the method returns normally.
                    objSqlCommand.ExecuteNonQuery()
                End Using
            Catch exThreadAbort As System.Threading.ThreadAbortException
                ' This handler must stay above the general one, because Catch clauses are tested
                ' in order and the general clause would otherwise catch the thread abort and wrap
                ' it.
                objPerformanceTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                objPerformanceTrace.Exception(ex)
                ' Every other failure is wrapped with a prefix that names the method and the
                ' table. The original exception is kept as InnerException, so its type and stack
                ' trace are still available.
                Throw New System.ApplicationException("clsDbPOSKitItem.Update: Error updating record in table ""POSKitItem"": " + ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    '''   Update record in table "POSKitItem"
    ''' </summary>
    ''' <param name="scConnection">Open and valid SqlConnection object</param>
    ''' <param name="drRow">Data Row to update</param>
    ''' <remarks>The PK is used to find the record to update while the other columns are updated</remarks>
    Friend Shared Sub Update( _
      ByVal scConnection As SqlClient.SqlConnection, _
      ByVal drRow As clsDrPOSKitItem _
    )
        Using objPerformanceTrace As New modPerformance.TraceObject()
            Try
                ' This text is identical to the typed-argument overload, so both paths write the
                ' same columns. A column added to one statement needs adding to all the fixed
                ' statements.
                Dim strSQL As String = "UPDATE [POSKitItem] SET [POSKitID] = @POSKitID, [ProductCode] = @ProductCode, [ProductCategoryID] = @ProductCategoryID, [ProductTypeID] = @ProductTypeID, [ProductLocationID] = @ProductLocationID, [ProductGrade] = @ProductGrade, [POSKitItemQty] = @POSKitItemQty, [POSKitItemTolerance] = @POSKitItemTolerance, [POSKitItmeAllowInterchange] = @POSKitItmeAllowInterchange, [POSKitItemIsActive] = @POSKitItemIsActive, [POSKitItemCreated] = @POSKitItemCreated, [POSKitItemModified] = @POSKitItemModified WHERE [POSKitItemID] = @POSKitItemID"

                Using objSqlCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    objSqlCommand.CommandTimeout = 5

                    ' Every value is read from the row by column name, including the key. So the
                    ' row's current POSKitItemID value decides which record is updated.
                    objSqlCommand.Parameters.Add("@POSKitItemID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePOSKitItemID)
                    ' There is no null check here. A DataRow, which this type is cast from in
                    ' GetDataRow, returns DBNull.Value for a null column, and that already writes
                    ' SQL NULL.
                    objSqlCommand.Parameters.Add("@POSKitID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePOSKitID)
                    objSqlCommand.Parameters.Add("@ProductCode", SqlDbType.NVarChar).Value = drRow(FieldNameProductCode)
                    objSqlCommand.Parameters.Add("@ProductCategoryID", SqlDbType.Int).Value = drRow(FieldNameProductCategoryID)
                    objSqlCommand.Parameters.Add("@ProductTypeID", SqlDbType.Int).Value = drRow(FieldNameProductTypeID)
                    objSqlCommand.Parameters.Add("@ProductLocationID", SqlDbType.Int).Value = drRow(FieldNameProductLocationID)
                    objSqlCommand.Parameters.Add("@ProductGrade", SqlDbType.NVarChar).Value = drRow(FieldNameProductGrade)
                    objSqlCommand.Parameters.Add("@POSKitItemQty", SqlDbType.Decimal).Value = drRow(FieldNamePOSKitItemQty)
                    objSqlCommand.Parameters.Add("@POSKitItemTolerance", SqlDbType.Decimal).Value = drRow(FieldNamePOSKitItemTolerance)
                    objSqlCommand.Parameters.Add("@POSKitItmeAllowInterchange", SqlDbType.Bit).Value = drRow(FieldNamePOSKitItmeAllowInterchange)
                    objSqlCommand.Parameters.Add("@POSKitItemIsActive", SqlDbType.Bit).Value = drRow(FieldNamePOSKitItemIsActive)
                    objSqlCommand.Parameters.Add("@POSKitItemCreated", SqlDbType.DateTime).Value = drRow(FieldNamePOSKitItemCreated)
                    objSqlCommand.Parameters.Add("@POSKitItemModified", SqlDbType.DateTime).Value = drRow(FieldNamePOSKitItemModified)

                    ' Nothing here calls AcceptChanges, so the row's RowState is left as it was
                    ' after the write.
                    objSqlCommand.ExecuteNonQuery()
                End Using
            Catch exThreadAbort As System.Threading.ThreadAbortException
                objPerformanceTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                objPerformanceTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbPOSKitItem.Update: Error updating record in table ""POSKitItem"": " + ex.Message, ex)
            End Try
        End Using

    End Sub

    ''' <summary>
    '''   Update record in table "POSKitItem"
    ''' </summary>
    ''' <param name="scConnection">Open and valid SqlConnection object</param>
    ''' <param name="guidPOSKitItemID">Guid POSKitItemID</param>
    ''' <param name="aspParams">Array of SqlParameters (SqlParameters should be created with Me.Item(<fieldname>) helper function.)</param>
    ''' <remarks></remarks>
    Friend Shared Sub Update( _
      ByVal scConnection As SqlClient.SqlConnection, _
      ByVal guidPOSKitItemID As System.Guid, _
      ByVal ParamArray aspParams As SqlClient.SqlParameter() _
    )
        Using objPerformanceTrace As New modPerformance.TraceObject()
            Dim strSQL As String
            ' One "[column] = @parameter" fragment is collected for each supplied parameter, in
            ' the order the caller passed them.
            Dim lstUpdates As New List(Of String)

            Try
                ' Every name is checked and turned into SQL text before the command is built. If
                ' any name is rejected, nothing is sent to the server.
                For Each spParam As SqlClient.SqlParameter In aspParams
                    ' The column name is made by stripping the '@', and the same name is used as
                    ' the placeholder. A name without it could not serve as both. The exception is
                    ' raised inside the Try, so the general handler wraps it once more under the
                    ' usual prefix.
                    If (spParam.ParameterName.StartsWith("@") = False) Then
                        Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " + spParam.ParameterName)
                    End If
                    ' TrimStart removes every leading '@', not just one. Whatever follows becomes
                    ' a bracketed column identifier placed directly in the SQL, so it must name an
                    ' existing POSKitItem column.
                    lstUpdates.Add("[" + spParam.ParameterName.TrimStart(New Char() {"@"c}) + "] = " + spParam.ParameterName)
                Next
                ' Example: parameters @ProductCode and @POSKitItemQty give "UPDATE [POSKitItem]
                ' SET [ProductCode] = @ProductCode, [POSKitItemQty] = @POSKitItemQty WHERE
                ' [POSKitItemID] = @POSKitItemID". With no parameters, SET is followed directly by
                ' WHERE, the server rejects the statement, and the caller gets the wrapped
                ' exception.
                strSQL = "UPDATE [POSKitItem] SET " + String.Join(", ", lstUpdates.ToArray()) + " WHERE [POSKitItemID] = @POSKitItemID"

                Using objSqlCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    objSqlCommand.CommandTimeout = 5

                    ' The key is added separately from the caller's parameters. Columns that are
                    ' not named keep their stored values.
                    objSqlCommand.Parameters.Add("@POSKitItemID", SqlDbType.UniqueIdentifier).Value = guidPOSKitItemID
                    ' The caller's parameter objects are attached as they are, so the SqlDbType,
                    ' size and Value they were built with are used unchanged. A Value of Nothing
                    ' still needs to be DBNull.Value to write NULL.
                    objSqlCommand.Parameters.AddRange(aspParams)
                    ' As in the fixed overloads, an unknown key updates zero rows without raising
                    ' an error.
                    objSqlCommand.ExecuteNonQuery()
                End Using
            Catch exThreadAbort As System.Threading.ThreadAbortException
                objPerformanceTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                objPerformanceTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbPOSKitItem.Update: Error updating record in table ""POSKitItem"": " + ex.Message, ex)
            End Try
        End Using

    End Sub

    ''' <summary>
    '''   Update record in table "POSKitItem"
    ''' </summary>
    ''' <param name="scConnection">Open and valid SqlConnection object</param>
    ''' <param name="stTransaction">Open and valid Transaction object</param>
    ''' <param name="guidPOSKitItemID">Guid POSKitItemID</param>
    ''' <param name="guidPOSKitID">Guid POSKitID</param>
    ''' <param name="strProductCode">String ProductCode</param>
    ''' <param name="intProductCategoryID">Integer ProductCategoryID</param>
    ''' <param name="intProductTypeID">Integer ProductTypeID</param>
    ''' <param name="intProductLocationID">Integer ProductLocationID</param>
    ''' <param name="strProductGrade">String ProductGrade</param>
    ''' <param name="decPOSKitItemQty">Decimal POSKitItemQty</param>
    ''' <param name="decPOSKitItemTolerance">Decimal POSKitItemTolerance</param>
    ''' <param name="blnPOSKitItmeAllowInterchange">Boolean POSKitItmeAllowInterchange</param>
    ''' <param name="blnPOSKitItemIsActive">Boolean POSKitItemIsActive</param>
    ''' <param name="dtPOSKitItemCreated">Date POSKitItemCreated</param>
    ''' <param name="dtPOSKitItemModified">Date POSKitItemModified</param>
    ''' <remarks>Any excess parameters will be ignored</remarks>
    Friend Shared Sub Update( _
      ByVal scConnection As SqlClient.SqlConnection, _
      ByVal stTransaction As SqlClient.SqlTransaction, _
      ByVal guidPOSKitItemID As System.Guid, _
      ByVal guidPOSKitID As System.Nullable(Of System.Guid), _
      ByVal strProductCode As String, _
      ByVal intProductCategoryID As System.Nullable(Of Integer), _
      ByVal intProductTypeID As System.Nullable(Of Integer), _
      ByVal intProductLocationID As System.Nullable(Of Integer), _
      ByVal strProductGrade As String, _
      ByVal decPOSKitItemQty As System.Nullable(Of Decimal), _
      ByVal decPOSKitItemTolerance As System.Nullable(Of Decimal), _
      ByVal blnPOSKitItmeAllowInterchange As System.Nullable(Of Boolean), _
      ByVal blnPOSKitItemIsActive As System.Nullable(Of Boolean), _
      ByVal dtPOSKitItemCreated As System.Nullable(Of DateTime), _
      ByVal dtPOSKitItemModified As System.Nullable(Of DateTime) _
    )
        Using objPerformanceTrace As New modPerformance.TraceObject()
            Try
                ' This is the same full-column statement as the non-transaction overload. Only how
                ' the command is created differs.
                Dim strSQL As String = "UPDATE [POSKitItem] SET [POSKitID] = @POSKitID, [ProductCode] = @ProductCode, [ProductCategoryID] = @ProductCategoryID, [ProductTypeID] = @ProductTypeID, [ProductLocationID] = @ProductLocationID, [ProductGrade] = @ProductGrade, [POSKitItemQty] = @POSKitItemQty, [POSKitItemTolerance] = @POSKitItemTolerance, [POSKitItmeAllowInterchange] = @POSKitItmeAllowInterchange, [POSKitItemIsActive] = @POSKitItemIsActive, [POSKitItemCreated] = @POSKitItemCreated, [POSKitItemModified] = @POSKitItemModified WHERE [POSKitItemID] = @POSKitItemID"

                ' The three-argument constructor enlists the command in stTransaction, which must
                ' belong to scConnection. SqlClient refuses to run a command on a connection that
                ' has a pending local transaction unless the command carries that transaction.
                ' Commit and rollback are left to the caller.
                Using objSqlCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    objSqlCommand.CommandTimeout = 5

                    objSqlCommand.Parameters.Add("@POSKitItemID", SqlDbType.UniqueIdentifier).Value = guidPOSKitItemID
                    ' Nullable arguments without a value become DBNull.Value here for the same
                    ' reason as in the non-transaction overload.
                    If (guidPOSKitID.HasValue = False) Then
                        objSqlCommand.Parameters.Add("@POSKitID", SqlDbType.UniqueIdentifier).Value = System.DBNull.Value
                    Else
                        objSqlCommand.Parameters.Add("@POSKitID", SqlDbType.UniqueIdentifier).Value = guidPOSKitID
                    End If
                    ' As before, only Nothing becomes NULL; a zero-length string is written as is.
                    If (strProductCode Is Nothing) Then
                        objSqlCommand.Parameters.Add("@ProductCode", SqlDbType.NVarChar).Value = System.DBNull.Value
                    Else
                        objSqlCommand.Parameters.Add("@ProductCode", SqlDbType.NVarChar).Value = strProductCode
                    End If
                    If (intProductCategoryID.HasValue = False) Then
                        objSqlCommand.Parameters.Add("@ProductCategoryID", SqlDbType.Int).Value = System.DBNull.Value
                    Else
                        objSqlCommand.Parameters.Add("@ProductCategoryID", SqlDbType.Int).Value = intProductCategoryID
                    End If
                    If (intProductTypeID.HasValue = False) Then
                        objSqlCommand.Parameters.Add("@ProductTypeID", SqlDbType.Int).Value = System.DBNull.Value
                    Else
                        objSqlCommand.Parameters.Add("@ProductTypeID", SqlDbType.Int).Value = intProductTypeID
                    End If
                    If (intProductLocationID.HasValue = False) Then
                        objSqlCommand.Parameters.Add("@ProductLocationID", SqlDbType.Int).Value = System.DBNull.Value
                    Else
                        objSqlCommand.Parameters.Add("@ProductLocationID", SqlDbType.Int).Value = intProductLocationID
                    End If
                    If (strProductGrade Is Nothing) Then
                        objSqlCommand.Parameters.Add("@ProductGrade", SqlDbType.NVarChar).Value = System.DBNull.Value
                    Else
                        objSqlCommand.Parameters.Add("@ProductGrade", SqlDbType.NVarChar).Value = strProductGrade
                    End If
                    If (decPOSKitItemQty.HasValue = False) Then
                        objSqlCommand.Parameters.Add("@POSKitItemQty", SqlDbType.Decimal).Value = System.DBNull.Value
                    Else
                        objSqlCommand.Parameters.Add("@POSKitItemQty", SqlDbType.Decimal).Value = decPOSKitItemQty
                    End If
                    If (decPOSKitItemTolerance.HasValue = False) Then
                        objSqlCommand.Parameters.Add("@POSKitItemTolerance", SqlDbType.Decimal).Value = System.DBNull.Value
                    Else
                        objSqlCommand.Parameters.Add("@POSKitItemTolerance", SqlDbType.Decimal).Value = decPOSKitItemTolerance
                    End If
                    If (blnPOSKitItmeAllowInterchange.HasValue = False) Then
                        objSqlCommand.Parameters.Add("@POSKitItmeAllowInterchange", SqlDbType.Bit).Value = System.DBNull.Value
                    Else
                        objSqlCommand.Parameters.Add("@POSKitItmeAllowInterchange", SqlDbType.Bit).Value = blnPOSKitItmeAllowInterchange
                    End If
                    If (blnPOSKitItemIsActive.HasValue = False) Then
                        objSqlCommand.Parameters.Add("@POSKitItemIsActive", SqlDbType.Bit).Value = System.DBNull.Value
                    Else
                        objSqlCommand.Parameters.Add("@POSKitItemIsActive", SqlDbType.Bit).Value = blnPOSKitItemIsActive
                    End If
                    ' Created and Modified are written exactly as given, and the server's datetime
                    ' range applies.
                    If (dtPOSKitItemCreated.HasValue = False) Then
                        objSqlCommand.Parameters.Add("@POSKitItemCreated", SqlDbType.DateTime).Value = System.DBNull.Value
                    Else
                        objSqlCommand.Parameters.Add("@POSKitItemCreated", SqlDbType.DateTime).Value = dtPOSKitItemCreated
                    End If
                    If (dtPOSKitItemModified.HasValue = False) Then
                        objSqlCommand.Parameters.Add("@POSKitItemModified", SqlDbType.DateTime).Value = System.DBNull.Value
                    Else
                        objSqlCommand.Parameters.Add("@POSKitItemModified", SqlDbType.DateTime).Value = dtPOSKitItemModified
                    End If

                    ' The update becomes permanent only when the caller commits stTransaction. A
                    ' rollback undoes it even though this call returned normally.
                    objSqlCommand.ExecuteNonQuery()
                End Using
            Catch exThreadAbort As System.Threading.ThreadAbortException
                objPerformanceTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                objPerformanceTrace.Exception(ex)
                ' The wrapped exception does not roll back stTransaction. The caller decides what
                ' happens to the transaction.
                Throw New System.ApplicationException("clsDbPOSKitItem.Update: Error updating record in table ""POSKitItem"": " + ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    '''   Update record in table "POSKitItem"
    ''' </summary>
    ''' <param name="scConnection">Open and valid SqlConnection object</param>
    ''' <param name="stTransaction">Open and valid Transaction object</param>
    ''' <param name="drRow">Data Row to update</param>
    ''' <remarks>The PK is used to find the record to update while the other columns are updated</remarks>
    Friend Shared Sub Update( _
      ByVal scConnection As SqlClient.SqlConnection, _
      ByVal stTransaction As SqlClient.SqlTransaction, _
      ByVal drRow As clsDrPOSKitItem _
    )
        Using objPerformanceTrace As New modPerformance.TraceObject()
            Try
                Dim strSQL As String = "UPDATE [POSKitItem] SET [POSKitID] = @POSKitID, [ProductCode] = @ProductCode, [ProductCategoryID] = @ProductCategoryID, [ProductTypeID] = @ProductTypeID, [ProductLocationID] = @ProductLocationID, [ProductGrade] = @ProductGrade, [POSKitItemQty] = @POSKitItemQty, [POSKitItemTolerance] = @POSKitItemTolerance, [POSKitItmeAllowInterchange] = @POSKitItmeAllowInterchange, [POSKitItemIsActive] = @POSKitItemIsActive, [POSKitItemCreated] = @POSKitItemCreated, [POSKitItemModified] = @POSKitItemModified WHERE [POSKitItemID] = @POSKitItemID"

                ' The command runs inside stTransaction, so the row's values become permanent only
                ' when the caller commits.
                Using objSqlCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    objSqlCommand.CommandTimeout = 5

                    ' The key comes from the row's current value, exactly as in the row overload
                    ' without a transaction.
                    objSqlCommand.Parameters.Add("@POSKitItemID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePOSKitItemID)
                    objSqlCommand.Parameters.Add("@POSKitID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePOSKitID)
                    objSqlCommand.Parameters.Add("@ProductCode", SqlDbType.NVarChar).Value = drRow(FieldNameProductCode)
                    objSqlCommand.Parameters.Add("@ProductCategoryID", SqlDbType.Int).Value = drRow(FieldNameProductCategoryID)
                    objSqlCommand.Parameters.Add("@ProductTypeID", SqlDbType.Int).Value = drRow(FieldNameProductTypeID)
                    objSqlCommand.Parameters.Add("@ProductLocationID", SqlDbType.Int).Value = drRow(FieldNameProductLocationID)
                    objSqlCommand.Parameters.Add("@ProductGrade", SqlDbType.NVarChar).Value = drRow(FieldNameProductGrade)
                    objSqlCommand.Parameters.Add("@POSKitItemQty", SqlDbType.Decimal).Value = drRow(FieldNamePOSKitItemQty)
                    objSqlCommand.Parameters.Add("@POSKitItemTolerance", SqlDbType.Decimal).Value = drRow(FieldNamePOSKitItemTolerance)
                    objSqlCommand.Parameters.Add("@POSKitItmeAllowInterchange", SqlDbType.Bit).Value = drRow(FieldNamePOSKitItmeAllowInterchange)
                    objSqlCommand.Parameters.Add("@POSKitItemIsActive", SqlDbType.Bit).Value = drRow(FieldNamePOSKitItemIsActive)
                    objSqlCommand.Parameters.Add("@POSKitItemCreated", SqlDbType.DateTime).Value = drRow(FieldNamePOSKitItemCreated)
                    objSqlCommand.Parameters.Add("@POSKitItemModified", SqlDbType.DateTime).Value = drRow(FieldNamePOSKitItemModified)

                    ' The affected-row count is ignored here too, and the row's RowState is not
                    ' changed.
                    objSqlCommand.ExecuteNonQuery()
                End Using
            Catch exThreadAbort As System.Threading.ThreadAbortException
                objPerformanceTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                objPerformanceTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbPOSKitItem.Update: Error updating record in table ""POSKitItem"": " + ex.Message, ex)
            End Try
        End Using

    End Sub

    ''' <summary>
    '''   Update record in table "POSKitItem"
    ''' </summary>
    ''' <param name="scConnection">Open and valid SqlConnection object</param>
    ''' <param name="stTransaction">Open and valid Transaction object</param>
    ''' <param name="guidPOSKitItemID">Guid POSKitItemID</param>
    ''' <param name="aspParams">Array of SqlParameters (SqlParameters should be created with Me.Item(<fieldname>) helper function.)</param>
    ''' <remarks></remarks>
    Friend Shared Sub Update( _
      ByVal scConnection As SqlClient.SqlConnection, _
      ByVal stTransaction As SqlClient.SqlTransaction, _
      ByVal guidPOSKitItemID As System.Guid, _
      ByVal ParamArray aspParams As SqlClient.SqlParameter() _
    )
        Using objPerformanceTrace As New modPerformance.TraceObject()
            Dim strSQL As String
            ' These fragments build the SET list just as in the non-transaction parameter-array
            ' overload.
            Dim lstUpdates As New List(Of String)

            Try
                ' Name checks run before the command exists, so a bad name raises an exception
                ' without touching the transaction's work.
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If (spParam.ParameterName.StartsWith("@") = False) Then
                        Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " + spParam.ParameterName)
                    End If
                    lstUpdates.Add("[" + spParam.ParameterName.TrimStart(New Char() {"@"c}) + "] = " + spParam.ParameterName)
                Next
                ' The SET list follows the caller's parameter order. The key is matched only by
                ' the WHERE clause and never appears in the SET list.
                strSQL = "UPDATE [POSKitItem] SET " + String.Join(", ", lstUpdates.ToArray()) + " WHERE [POSKitItemID] = @POSKitItemID"

                ' The command is enlisted in the caller's transaction, as in the other transaction
                ' overloads.
                Using objSqlCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    objSqlCommand.CommandTimeout = 5

                    objSqlCommand.Parameters.Add("@POSKitItemID", SqlDbType.UniqueIdentifier).Value = guidPOSKitItemID
                    ' The caller's parameters are added after the key. Their order does not matter
                    ' because SqlClient binds them by name.
                    objSqlCommand.Parameters.AddRange(aspParams)
                    objSqlCommand.ExecuteNonQuery()
                End Using
            Catch exThreadAbort As System.Threading.ThreadAbortException
                objPerformanceTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                objPerformanceTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbPOSKitItem.Update: Error updating record in table ""POSKitItem"": " + ex.Message, ex)
            End Try
        End Using

    End Sub

    ''' <summary>
    '''   Retrieve single row
    ''' </summary>
    ''' <returns>Matching datarow or nothing</returns>
    Friend Shared Function GetDataRow() As clsDrPOSKitItem
        ' Like the updates, this runs inside a trace object that records any exception before it
        ' is rethrown.
        Using objPerformanceTrace As New modPerformance.TraceObject()
            ' This stays Nothing unless the query returns at least one row.
            Dim drReturn As clsDrPOSKitItem = Nothing

            Try
                ' The query has no WHERE or ORDER BY, so it reads the whole table. Which row comes
                ' first is up to the server and is not guaranteed to be stable between calls.
                Dim strSQL As String = "SELECT [POSKitItemID], [POSKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [POSKitItemQty], [POSKitItemTolerance], [POSKitItmeAllowInterchange], [POSKitItemIsActive], [POSKitItemCreated], [POSKitItemModified] FROM [POSKitItem]"

                ' Unlike the updates, this opens its own connection from g_strConnectionString and
                ' takes no transaction. So it cannot see changes another connection has not
                ' committed yet.
                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scmdSqlCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                        ' The same five-second timeout applies, and it covers reading the whole
                        ' table.
                        scmdSqlCommand.CommandTimeout = 5

                        Using sdaSqlDataAdapter As New SqlClient.SqlDataAdapter(scmdSqlCommand)
                            ' Filling the typed table makes each row an instance of
                            ' clsDrPOSKitItem, which is what allows the cast below. Fill matches
                            ' the result columns to the table's columns by name.
                            Using dtPOSKitItem As New clsDtPOSKitItem()
                                ' Fill loads every row the query returns into memory, even though
                                ' only the first one is kept.
                                sdaSqlDataAdapter.Fill(dtPOSKitItem)
                                If (dtPOSKitItem.Rows.Count > 0) Then
                                    ' For an empty table this line is skipped, and the method
                                    ' returns Nothing instead of raising an exception.
                                    drReturn = CType(dtPOSKitItem.Rows(0), clsDrPOSKitItem)
                                End If
                            End Using        'dtPOSKitItem
                        End Using            'sdaSqlDataAdapter
                    End Using    'scmdSqlCommand

                    ' The connection is closed explicitly here. The enclosing Using would also
                    ' close it, including when an exception skips this line.
                    scConnection.Close()
                End Using        'scConnection

                ' Success
            Catch exThreadAbort As System.Threading.ThreadAbortException
                objPerformanceTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                objPerformanceTrace.Exception(ex)
                ' Failures are wrapped with a prefix naming GetDataRow and the table, and the
                ' original exception is kept as InnerException.
                Throw New System.ApplicationException("clsDbPOSKitItem.GetDataRow: Error retrieving data from table ""POSKitItem"": " + ex.Message, ex)
            End Try

            ' The return happens after the Try, so it is reached only when no exception was
            ' raised. The result is either the first row read or Nothing.
            Return drReturn

        End Using

    End Function

End Class
