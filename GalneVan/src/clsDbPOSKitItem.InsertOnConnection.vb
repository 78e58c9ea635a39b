' Writes single rows into the POSKitItem table over a SqlConnection that the caller provides. All
' five methods run the same thirteen-column parameterized INSERT. The two Insert functions take
' each column as a separate argument, generate the row key with Guid.NewGuid before inserting and
' return it, and one of them also enlists the command in the caller's SqlTransaction. The Insert
' Sub takes the key from the caller, while InsertAutoKeys and InsertManualKeys read every column
' from a clsDrPOSKitItem row through the field-name constants, and InsertAutoKeys writes the
' generated key back into that row. Every method runs inside a modPerformance.TraceObject, reports
' failures to it and rethrows them as ApplicationException, except thread aborts; none of them
' opens, closes or disposes the connection, so the caller owns it and must open it first.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPOSKitItem

#Region " Consts "
    ''' <summary>
    ''' Column names of the POSKitItem table; InsertAutoKeys and InsertManualKeys pass these to the
    ''' clsDrPOSKitItem indexer, so each value has to match the name the row uses for that column.
    ''' </summary>
    Public Const FieldNamePOSKitItemID As String = "POSKitItemID"
    Public Const FieldNamePOSKitID As String = "POSKitID"
    Public Const FieldNamePOSKitItemQty As String = "POSKitItemQty"
    Public Const FieldNamePOSKitItemTolerance As String = "POSKitItemTolerance"
    ''' <summary>
    ''' The constant's value, the INSERT column and the @ parameter all use this same spelling, so
    ''' renaming it means changing all three together or the row lookup and the INSERT stop
    ''' matching.
    ''' </summary>
    Public Const FieldNamePOSKitItmeAllowInterchange As String = "POSKitItmeAllowInterchange"
    ''' <summary>
    ''' Stored as a Bit; no method here gives it a default, so leaving it out stores NULL rather
    ''' than an active or inactive value.
    ''' </summary>
    Public Const FieldNamePOSKitItemIsActive As String = "POSKitItemIsActive"
    ''' <summary>
    ''' Created and Modified are ordinary columns filled from the arguments or the row; nothing here
    ''' sets them to the current time.
    ''' </summary>
    Public Const FieldNamePOSKitItemCreated As String = "POSKitItemCreated"
    Public Const FieldNamePOSKitItemModified As String = "POSKitItemModified"
#End Region

#Region " Insert "

    '**
    '- Insert Method
    '**
    Friend Shared Function Insert( _
        ByVal scConnection As SqlConnection, _
        ByVal guidPOSKitID As System.Nullable(Of Guid), _
        ByVal strProductCode As String, _
        ByVal intProductCategoryID As System.Nullable(Of Integer), _
        ByVal intProductTypeID As System.Nullable(Of Integer), _
        ByVal intProductLocationID As System.Nullable(Of Integer), _
        ByVal strProductGrade As String, _
        ByVal decPOSKitItemQty As System.Nullable(Of Decimal), _
        ByVal decPOSKitItemTolerance As System.Nullable(Of Decimal), _
        ByVal blnPOSKitItmeAllowInterchange As System.Nullable(Of Boolean), _
        ByVal blnPOSKitItemIsActive As System.Nullable(Of Boolean), _
        ByVal dtPOSKitItemCreated As System.Nullable(Of Date), _
        ByVal dtPOSKitItemModified As System.Nullable(Of Date) _
    ) As System.Guid

        ' Inserts one row under a newly generated key and returns that key. Every argument except
        ' the connection may be empty, and each empty one is stored as NULL. The Using block
        ' disposes the trace object whether the method returns or throws.
        Using objT As New modPerformance.TraceObject

            Try


                'Insert record into database
                Dim strSQL As String = "INSERT INTO [POSKitItem] ([POSKitItemID], [POSKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [POSKitItemQty], [POSKitItemTolerance], [POSKitItmeAllowInterchange], [POSKitItemIsActive], [POSKitItemCreated], [POSKitItemModified]) VALUES (@POSKitItemID, @POSKitID, @ProductCode, @ProductCategoryID, @ProductTypeID, @ProductLocationID, @ProductGrade, @POSKitItemQty, @POSKitItemTolerance, @POSKitItmeAllowInterchange, @POSKitItemIsActive, @POSKitItemCreated, @POSKitItemModified)"
                ' The key is created on the client before the INSERT, so the caller gets it back
                ' without a second query; it is returned only after ExecuteNonQuery succeeds, so a
                ' failed insert never hands out an id.
                Dim guidTempPOSKitItemID As Guid = Guid.NewGuid

                ' The command is not enlisted in any transaction; if the caller has a local
                ' transaction pending on this connection, SqlClient refuses to run it and the
                ' error is wrapped below, so such callers need the overload that takes a
                ' SqlTransaction.
                Using cmdTemp As New SqlCommand(strSQL, scConnection)
                    ' CommandTimeout is in seconds: if the INSERT has not finished within 5
                    ' seconds, for example while it waits on another session's lock, a
                    ' SqlException is raised and rewrapped as ApplicationException.
                    cmdTemp.CommandTimeout = 5
                    ' Parameters are matched to strSQL by name, not by position, so each @ name
                    ' added here must appear in the SQL text; the key is bound unconditionally
                    ' because it was just generated.
                    cmdTemp.Parameters.Add("@POSKitItemID", Data.SqlDbType.UniqueIdentifier).Value = guidTempPOSKitItemID
                    ' For a Nullable, both Is Nothing and Not HasValue pick out the empty case. An
                    ' empty value is sent as DBNull.Value because a parameter whose Value is
                    ' Nothing counts as not supplied and makes the command fail.
                    If guidPOSKitID Is Nothing OrElse Not guidPOSKitID.HasValue Then
                        cmdTemp.Parameters.Add("@POSKitID", Data.SqlDbType.UniqueIdentifier).Value = DBNull.Value
                    Else
                        cmdTemp.Parameters.Add("@POSKitID", Data.SqlDbType.UniqueIdentifier).Value = guidPOSKitID
                    End If
                    ' Strings have no HasValue, so only a Nothing reference becomes NULL; any
                    ' other string, including an empty one, is sent as text.
                    If strProductCode Is Nothing Then
                        cmdTemp.Parameters.Add("@ProductCode", Data.SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        cmdTemp.Parameters.Add("@ProductCode", Data.SqlDbType.NVarChar).Value = strProductCode
                    End If
                    ' For example, intProductCategoryID = 12 binds 12 to the Int parameter, while
                    ' Nothing leaves the column NULL; every nullable argument below follows the
                    ' same pattern.
                    If intProductCategoryID Is Nothing OrElse Not intProductCategoryID.HasValue Then
                        cmdTemp.Parameters.Add("@ProductCategoryID", Data.SqlDbType.Int).Value = DBNull.Value
                    Else
                        cmdTemp.Parameters.Add("@ProductCategoryID", Data.SqlDbType.Int).Value = intProductCategoryID
                    End If
                    If intProductTypeID Is Nothing OrElse Not intProductTypeID.HasValue Then
                        cmdTemp.Parameters.Add("@ProductTypeID", Data.SqlDbType.Int).Value = DBNull.Value
                    Else
                        cmdTemp.Parameters.Add("@ProductTypeID", Data.SqlDbType.Int).Value = intProductTypeID
                    End If
                    If intProductLocationID Is Nothing OrElse Not intProductLocationID.HasValue Then
                        cmdTemp.Parameters.Add("@ProductLocationID", Data.SqlDbType.Int).Value = DBNull.Value
                    Else
                        cmdTemp.Parameters.Add("@ProductLocationID", Data.SqlDbType.Int).Value = intProductLocationID
                    End If
                    If strProductGrade Is Nothing Then
                        cmdTemp.Parameters.Add("@ProductGrade", Data.SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        cmdTemp.Parameters.Add("@ProductGrade", Data.SqlDbType.NVarChar).Value = strProductGrade
                    End If
                    ' No Precision or Scale is set on the Decimal parameters, so the column's own
                    ' definition governs how the value is stored, and a value too large for the
                    ' column makes the INSERT fail.
                    If decPOSKitItemQty Is Nothing OrElse Not decPOSKitItemQty.HasValue Then
                        cmdTemp.Parameters.Add("@POSKitItemQty", Data.SqlDbType.Decimal).Value = DBNull.Value
                    Else
                        cmdTemp.Parameters.Add("@POSKitItemQty", Data.SqlDbType.Decimal).Value = decPOSKitItemQty
                    End If
                    If decPOSKitItemTolerance Is Nothing OrElse Not decPOSKitItemTolerance.HasValue Then
                        cmdTemp.Parameters.Add("@POSKitItemTolerance", Data.SqlDbType.Decimal).Value = DBNull.Value
                    Else
                        cmdTemp.Parameters.Add("@POSKitItemTolerance", Data.SqlDbType.Decimal).Value = decPOSKitItemTolerance
                    End If
                    ' A Bit parameter stores True as 1 and False as 0; an empty Nullable gives
                    ' NULL, which is a third state distinct from False.
                    If blnPOSKitItmeAllowInterchange Is Nothing OrElse Not blnPOSKitItmeAllowInterchange.HasValue Then
                        cmdTemp.Parameters.Add("@POSKitItmeAllowInterchange", Data.SqlDbType.Bit).Value = DBNull.Value
                    Else
                        cmdTemp.Parameters.Add("@POSKitItmeAllowInterchange", Data.SqlDbType.Bit).Value = blnPOSKitItmeAllowInterchange
                    End If
                    If blnPOSKitItemIsActive Is Nothing OrElse Not blnPOSKitItemIsActive.HasValue Then
                        cmdTemp.Parameters.Add("@POSKitItemIsActive", Data.SqlDbType.Bit).Value = DBNull.Value
                    Else
                        cmdTemp.Parameters.Add("@POSKitItemIsActive", Data.SqlDbType.Bit).Value = blnPOSKitItemIsActive
                    End If
                    ' SqlDbType.DateTime covers only the SQL datetime range, so a Date below its
                    ' minimum, such as Date.MinValue, is rejected at execution and comes back as
                    ' the wrapped ApplicationException.
                    If dtPOSKitItemCreated Is Nothing OrElse Not dtPOSKitItemCreated.HasValue Then
                        cmdTemp.Parameters.Add("@POSKitItemCreated", Data.SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        cmdTemp.Parameters.Add("@POSKitItemCreated", Data.SqlDbType.DateTime).Value = dtPOSKitItemCreated
                    End If
                    If dtPOSKitItemModified Is Nothing OrElse Not dtPOSKitItemModified.HasValue Then
                        cmdTemp.Parameters.Add("@POSKitItemModified", Data.SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        cmdTemp.Parameters.Add("@POSKitItemModified", Data.SqlDbType.DateTime).Value = dtPOSKitItemModified
                    End If
                    ' Either the row is inserted or an exception is thrown; the affected-row count
                    ' that ExecuteNonQuery returns is not examined.
                    cmdTemp.ExecuteNonQuery()
                End Using

                'Return result
                Return guidTempPOSKitItemID


            Catch exp As System.Threading.ThreadAbortException
                ' A thread abort is reported to the trace object and rethrown with a bare Throw,
                ' which keeps its type and stack, so callers see the abort itself rather than an
                ' ApplicationException.
                objT.Exception(exp)
                Throw
            Catch exp As Exception
                ' Any other failure, such as a timeout, a constraint violation or a closed
                ' connection, is reported and then wrapped with the method and table in the
                ' message. The original is kept as InnerException for callers that need the SQL
                ' error details.
                objT.Exception(exp)
                Throw New System.ApplicationException("clsDbPOSKitItem.Insert: Error inserting record to table ""POSKitItem"": " & exp.Message, exp)
            End Try
        End Using

    End Function


    '**
    '- Insert Method
    '**
    Friend Shared Sub Insert( _
        ByVal scConnection As SqlConnection, _
        ByVal guidPOSKitItemID As System.Guid, _
        ByVal guidPOSKitID As System.Nullable(Of Guid), _
        ByVal strProductCode As String, _
        ByVal intProductCategoryID As System.Nullable(Of Integer), _
        ByVal intProductTypeID As System.Nullable(Of Integer), _
        ByVal intProductLocationID As System.Nullable(Of Integer), _
        ByVal strProductGrade As String, _
        ByVal decPOSKitItemQty As System.Nullable(Of Decimal), _
        ByVal decPOSKitItemTolerance As System.Nullable(Of Decimal), _
        ByVal blnPOSKitItmeAllowInterchange As System.Nullable(Of Boolean), _
        ByVal blnPOSKitItemIsActive As System.Nullable(Of Boolean), _
        ByVal dtPOSKitItemCreated As System.Nullable(Of Date), _
        ByVal dtPOSKitItemModified As System.Nullable(Of Date) _
    )

        ' Works like the generating Insert, except that the caller supplies the key; nothing is
        ' returned because the caller already holds it.
        Using objT As New modPerformance.TraceObject

            Try

            'Insert record into database
                Dim strSQL As String = "INSERT INTO [POSKitItem] ([POSKitItemID], [POSKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [POSKitItemQty], [POSKitItemTolerance], [POSKitItmeAllowInterchange], [POSKitItemIsActive], [POSKitItemCreated], [POSKitItemModified]) VALUES (@POSKitItemID, @POSKitID, @ProductCode, @ProductCategoryID, @ProductTypeID, @ProductLocationID, @ProductGrade, @POSKitItemQty, @POSKitItemTolerance, @POSKitItmeAllowInterchange, @POSKitItemIsActive, @POSKitItemCreated, @POSKitItemModified)"

                ' This command is not enlisted in a transaction either, so the pending-transaction
                ' rule described for the first Insert applies here too.
                Using cmdTemp As New SqlCommand(strSQL, scConnection)
                    cmdTemp.CommandTimeout = 5
                    ' The caller's key is written as given with no check beforehand; any key,
                    ' including one already in the table, goes straight to the database, and a
                    ' rejection there comes back as the wrapped exception.
                    cmdTemp.Parameters.Add("@POSKitItemID", Data.SqlDbType.UniqueIdentifier).Value = guidPOSKitItemID
                    ' Empty Nullable arguments map to DBNull exactly as in the generating
                    ' overload; for example, decPOSKitItemQty = 2.5 binds 2.5, and Nothing binds
                    ' NULL.
                    If guidPOSKitID Is Nothing OrElse Not guidPOSKitID.HasValue Then
                        cmdTemp.Parameters.Add("@POSKitID", Data.SqlDbType.UniqueIdentifier).Value = DBNull.Value
                    Else
                        cmdTemp.Parameters.Add("@POSKitID", Data.SqlDbType.UniqueIdentifier).Value = guidPOSKitID
                    End If
                    ' As before, only a Nothing string becomes NULL.
                    If strProductCode Is Nothing Then
                        cmdTemp.Parameters.Add("@ProductCode", Data.SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        cmdTemp.Parameters.Add("@ProductCode", Data.SqlDbType.NVarChar).Value = strProductCode
                    End If
                    If intProductCategoryID Is Nothing OrElse Not intProductCategoryID.HasValue Then
                        cmdTemp.Parameters.Add("@ProductCategoryID", Data.SqlDbType.Int).Value = DBNull.Value
                    Else
                        cmdTemp.Parameters.Add("@ProductCategoryID", Data.SqlDbType.Int).Value = intProductCategoryID
                    End If
                    If intProductTypeID Is Nothing OrElse Not intProductTypeID.HasValue Then
                        cmdTemp.Parameters.Add("@ProductTypeID", Data.SqlDbType.Int).Value = DBNull.Value
                    Else
                        cmdTemp.Parameters.Add("@ProductTypeID", Data.SqlDbType.Int).Value = intProductTypeID
                    End If
                    If intProductLocationID Is Nothing OrElse Not intProductLocationID.HasValue Then
                        cmdTemp.Parameters.Add("@ProductLocationID", Data.SqlDbType.Int).Value = DBNull.Value
                    Else
                        cmdTemp.Parameters.Add("@ProductLocationID", Data.SqlDbType.Int).Value = intProductLocationID
                    End If
                    If strProductGrade Is Nothing Then
                        cmdTemp.Parameters.Add("@ProductGrade", Data.SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        cmdTemp.Parameters.Add("@ProductGrade", Data.SqlDbType.NVarChar).Value = strProductGrade
                    End If
                    If decPOSKitItemQty Is Nothing OrElse Not decPOSKitItemQty.HasValue Then
                        cmdTemp.Parameters.Add("@POSKitItemQty", Data.SqlDbType.Decimal).Value = DBNull.Value
                    Else
                        cmdTemp.Parameters.Add("@POSKitItemQty", Data.SqlDbType.Decimal).Value = decPOSKitItemQty
                    End If
                    If decPOSKitItemTolerance Is Nothing OrElse Not decPOSKitItemTolerance.HasValue Then
                        cmdTemp.Parameters.Add("@POSKitItemTolerance", Data.SqlDbType.Decimal).Value = DBNull.Value
                    Else
                        cmdTemp.Parameters.Add("@POSKitItemTolerance", Data.SqlDbType.Decimal).Value = decPOSKitItemTolerance
                    End If
                    If blnPOSKitItmeAllowInterchange Is Nothing OrElse Not blnPOSKitItmeAllowInterchange.HasValue Then
                        cmdTemp.Parameters.Add("@POSKitItmeAllowInterchange", Data.SqlDbType.Bit).Value = DBNull.Value
                    Else
                        cmdTemp.Parameters.Add("@POSKitItmeAllowInterchange", Data.SqlDbType.Bit).Value = blnPOSKitItmeAllowInterchange
                    End If
                    If blnPOSKitItemIsActive Is Nothing OrElse Not blnPOSKitItemIsActive.HasValue Then
                        cmdTemp.Parameters.Add("@POSKitItemIsActive", Data.SqlDbType.Bit).Value = DBNull.Value
                    Else
                        cmdTemp.Parameters.Add("@POSKitItemIsActive", Data.SqlDbType.Bit).Value = blnPOSKitItemIsActive
                    End If
                    If dtPOSKitItemCreated Is Nothing OrElse Not dtPOSKitItemCreated.HasValue Then
                        cmdTemp.Parameters.Add("@POSKitItemCreated", Data.SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        cmdTemp.Parameters.Add("@POSKitItemCreated", Data.SqlDbType.DateTime).Value = dtPOSKitItemCreated
                    End If
                    If dtPOSKitItemModified Is Nothing OrElse Not dtPOSKitItemModified.HasValue Then
                        cmdTemp.Parameters.Add("@POSKitItemModified", Data.SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        cmdTemp.Parameters.Add("@POSKitItemModified", Data.SqlDbType.DateTime).Value = dtPOSKitItemModified
                    End If
                    ' This runs on the caller's connection, which must already be open; the method
                    ' does not close it afterwards.
                    cmdTemp.ExecuteNonQuery()
                End Using

            Catch exp As System.Threading.ThreadAbortException
                ' The abort is rethrown unchanged, as in the first Insert.
                objT.Exception(exp)
                Throw
            Catch exp As Exception
                ' Any other failure is wrapped the same way as in the first Insert; its message
                ' names Insert just as that overload's does.
                objT.Exception(exp)
                Throw New System.ApplicationException("clsDbPOSKitItem.Insert: Error inserting record to table ""POSKitItem"": " & exp.Message, exp)
            End Try
        End Using
    End Sub

    '**
    '- InsertAutoKeys Method
    '**
    Friend Shared Sub InsertAutoKeys(ByVal scConnection As SqlConnection, ByVal drRow As clsDrPOSKitItem)

        ' Inserts the values held in drRow under a freshly generated key, then stores that key in
        ' the row's POSKitItemID column so the row and the table agree. Any key already in the row
        ' is ignored by the INSERT and overwritten once it succeeds.
        Using objT As New modPerformance.TraceObject

            Try

                'Insert record into database
                Dim strSQL As String = "INSERT INTO [POSKitItem] ([POSKitItemID], [POSKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [POSKitItemQty], [POSKitItemTolerance], [POSKitItmeAllowInterchange], [POSKitItemIsActive], [POSKitItemCreated], [POSKitItemModified]) VALUES (@POSKitItemID, @POSKitID, @ProductCode, @ProductCategoryID, @ProductTypeID, @ProductLocationID, @ProductGrade, @POSKitItemQty, @POSKitItemTolerance, @POSKitItmeAllowInterchange, @POSKitItemIsActive, @POSKitItemCreated, @POSKitItemModified)"
                ' The key is generated before the command is built, so the same value is bound to
                ' @POSKitItemID and later written into drRow.
                Dim guidTempPOSKitItemID As Guid = Guid.NewGuid

                Using cmdTemp As New SqlCommand(strSQL, scConnection)
                    cmdTemp.CommandTimeout = 5
                    ' The row's own POSKitItemID is not read at any point in this method.
                    cmdTemp.Parameters.Add("@POSKitItemID", Data.SqlDbType.UniqueIdentifier).Value = guidTempPOSKitItemID
                    ' Each value is bound exactly as the row's indexer returns it, with none of
                    ' the Nothing-to-DBNull mapping the argument overloads do, so a missing value
                    ' must already be DBNull in the row to reach the table as NULL.
                    cmdTemp.Parameters.Add("@POSKitID", Data.SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePOSKitID)
                    cmdTemp.Parameters.Add("@ProductCode", Data.SqlDbType.NVarChar).Value = drRow(FieldNameProductCode)
                    cmdTemp.Parameters.Add("@ProductCategoryID", Data.SqlDbType.Int).Value = drRow(FieldNameProductCategoryID)
                    cmdTemp.Parameters.Add("@ProductTypeID", Data.SqlDbType.Int).Value = drRow(FieldNameProductTypeID)
                    cmdTemp.Parameters.Add("@ProductLocationID", Data.SqlDbType.Int).Value = drRow(FieldNameProductLocationID)
                    ' Row values are not checked against the declared SqlDbType here; one that
                    ' cannot be converted fails at execution and is wrapped below.
                    cmdTemp.Parameters.Add("@ProductGrade", Data.SqlDbType.NVarChar).Value = drRow(FieldNameProductGrade)
                    cmdTemp.Parameters.Add("@POSKitItemQty", Data.SqlDbType.Decimal).Value = drRow(FieldNamePOSKitItemQty)
                    cmdTemp.Parameters.Add("@POSKitItemTolerance", Data.SqlDbType.Decimal).Value = drRow(FieldNamePOSKitItemTolerance)
                    cmdTemp.Parameters.Add("@POSKitItmeAllowInterchange", Data.SqlDbType.Bit).Value = drRow(FieldNamePOSKitItmeAllowInterchange)
                    cmdTemp.Parameters.Add("@POSKitItemIsActive", Data.SqlDbType.Bit).Value = drRow(FieldNamePOSKitItemIsActive)
                    cmdTemp.Parameters.Add("@POSKitItemCreated", Data.SqlDbType.DateTime).Value = drRow(FieldNamePOSKitItemCreated)
                    cmdTemp.Parameters.Add("@POSKitItemModified", Data.SqlDbType.DateTime).Value = drRow(FieldNamePOSKitItemModified)
                    ' The key is written into drRow only after this call returns, so if the INSERT
                    ' throws, the row keeps whatever key it held before.
                    cmdTemp.ExecuteNonQuery()

                    'Set autocolumn value
                    drRow(FieldNamePOSKitItemID) = guidTempPOSKitItemID
                End Using


            Catch exp As System.Threading.ThreadAbortException
                ' The abort is rethrown as is, and drRow has not been changed on this path.
                objT.Exception(exp)
                Throw
            Catch exp As Exception
                ' Any other failure is wrapped with InsertAutoKeys in the message, and the row's
                ' key is left as it was before the call.
                objT.Exception(exp)
                Throw New System.ApplicationException("clsDbPOSKitItem.InsertAutoKeys: Error inserting record to table ""POSKitItem"": " & exp.Message, exp)
            End Try
        End Using

    End Sub

    '**
    '- InsertManualKeys Method
    '**
    Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlConnection, ByVal drRow As clsDrPOSKitItem)

        ' Inserts drRow exactly as it stands, including its own POSKitItemID, and changes nothing
        ' in the row; the key has to be set before the call.
        Using objT As New modPerformance.TraceObject

            Try

                'Insert record into database
                Dim strSQL As String = "INSERT INTO [POSKitItem] ([POSKitItemID], [POSKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [POSKitItemQty], [POSKitItemTolerance], [POSKitItmeAllowInterchange], [POSKitItemIsActive], [POSKitItemCreated], [POSKitItemModified]) VALUES (@POSKitItemID, @POSKitID, @ProductCode, @ProductCategoryID, @ProductTypeID, @ProductLocationID, @ProductGrade, @POSKitItemQty, @POSKitItemTolerance, @POSKitItmeAllowInterchange, @POSKitItemIsActive, @POSKitItemCreated, @POSKitItemModified)"

                ' This command is not enlisted in a transaction, so the same connection rules
                ' apply as for the argument-based Insert methods.
                Using cmdTemp As New SqlCommand(strSQL, scConnection)
                    cmdTemp.CommandTimeout = 5
                    ' The key comes from the row. If the row holds DBNull there, NULL is sent for
                    ' the key column and the database decides whether to accept it.
                    cmdTemp.Parameters.Add("@POSKitItemID", Data.SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePOSKitItemID)
                    ' The remaining values are bound from the row with no NULL mapping, exactly as
                    ' in InsertAutoKeys.
                    cmdTemp.Parameters.Add("@POSKitID", Data.SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePOSKitID)
                    cmdTemp.Parameters.Add("@ProductCode", Data.SqlDbType.NVarChar).Value = drRow(FieldNameProductCode)
                    cmdTemp.Parameters.Add("@ProductCategoryID", Data.SqlDbType.Int).Value = drRow(FieldNameProductCategoryID)
                    cmdTemp.Parameters.Add("@ProductTypeID", Data.SqlDbType.Int).Value = drRow(FieldNameProductTypeID)
                    cmdTemp.Parameters.Add("@ProductLocationID", Data.SqlDbType.Int).Value = drRow(FieldNameProductLocationID)
                    cmdTemp.Parameters.Add("@ProductGrade", Data.SqlDbType.NVarChar).Value = drRow(FieldNameProductGrade)
                    cmdTemp.Parameters.Add("@POSKitItemQty", Data.SqlDbType.Decimal).Value = drRow(FieldNamePOSKitItemQty)
                    cmdTemp.Parameters.Add("@POSKitItemTolerance", Data.SqlDbType.Decimal).Value = drRow(FieldNamePOSKitItemTolerance)
                    cmdTemp.Parameters.Add("@POSKitItmeAllowInterchange", Data.SqlDbType.Bit).Value = drRow(FieldNamePOSKitItmeAllowInterchange)
                    cmdTemp.Parameters.Add("@POSKitItemIsActive", Data.SqlDbType.Bit).Value = drRow(FieldNamePOSKitItemIsActive)
                    cmdTemp.Parameters.Add("@POSKitItemCreated", Data.SqlDbType.DateTime).Value = drRow(FieldNamePOSKitItemCreated)
                    cmdTemp.Parameters.Add("@POSKitItemModified", Data.SqlDbType.DateTime).Value = drRow(FieldNamePOSKitItemModified)
                    ' No write-back follows, unlike InsertAutoKeys, because the row already
                    ' carries the key that was inserted.
                    cmdTemp.ExecuteNonQuery()
                End Using


            Catch exp As System.Threading.ThreadAbortException
                ' The abort is reported and rethrown unchanged.
                objT.Exception(exp)
                Throw
            Catch exp As Exception
                ' Any other failure is reported and wrapped, keeping the original as
                ' InnerException.
                objT.Exception(exp)
                Throw New System.ApplicationException("clsDbPOSKitItem.Insert: Error inserting record to table ""POSKitItem"": " & exp.Message, exp)
            End Try
        End Using
    End Sub

    '**
    '- Insert Method
    '**
    Friend Shared Function Insert( _
        ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, _
        ByVal guidPOSKitID As System.Nullable(Of Guid), _
        ByVal strProductCode As String, _
        ByVal intProductCategoryID As System.Nullable(Of Integer), _
        ByVal intProductTypeID As System.Nullable(Of Integer), _
        ByVal intProductLocationID As System.Nullable(Of Integer), _
        ByVal strProductGrade As String, _
        ByVal decPOSKitItemQty As System.Nullable(Of Decimal), _
        ByVal decPOSKitItemTolerance As System.Nullable(Of Decimal), _
        ByVal blnPOSKitItmeAllowInterchange As System.Nullable(Of Boolean), _
        ByVal blnPOSKitItemIsActive As System.Nullable(Of Boolean), _
        ByVal dtPOSKitItemCreated As System.Nullable(Of Date), _
        ByVal dtPOSKitItemModified As System.Nullable(Of Date) _
    ) As System.Guid

        ' Works like the first Insert but runs inside the caller's SqlTransaction. The returned
        ' key names a row that becomes permanent only when the caller commits and disappears on
        ' rollback.
        Using objT As New modPerformance.TraceObject

            Try


                'Insert record into database
                Dim strSQL As String = "INSERT INTO [POSKitItem] ([POSKitItemID], [POSKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [POSKitItemQty], [POSKitItemTolerance], [POSKitItmeAllowInterchange], [POSKitItemIsActive], [POSKitItemCreated], [POSKitItemModified]) VALUES (@POSKitItemID, @POSKitID, @ProductCode, @ProductCategoryID, @ProductTypeID, @ProductLocationID, @ProductGrade, @POSKitItemQty, @POSKitItemTolerance, @POSKitItmeAllowInterchange, @POSKitItemIsActive, @POSKitItemCreated, @POSKitItemModified)"
                ' The key is generated before the INSERT, so the caller can use it in further
                ' statements within the same transaction before committing.
                Dim guidTempPOSKitItemID As Guid = Guid.NewGuid

                ' Passing stTransaction enlists the command, and the transaction must belong to
                ' scConnection or SqlClient refuses the command, an error that is wrapped below.
                ' Commit and rollback are left to the caller, even when this method throws.
                Using cmdTemp As New SqlCommand(strSQL, scConnection, stTransaction)
                    ' The 5-second limit applies to this one INSERT, and time spent waiting on
                    ' locks held by other transactions counts against it.
                    cmdTemp.CommandTimeout = 5
                    cmdTemp.Parameters.Add("@POSKitItemID", Data.SqlDbType.UniqueIdentifier).Value = guidTempPOSKitItemID
                    If guidPOSKitID Is Nothing OrElse Not guidPOSKitID.HasValue Then
                        cmdTemp.Parameters.Add("@POSKitID", Data.SqlDbType.UniqueIdentifier).Value = DBNull.Value
                    Else
                        cmdTemp.Parameters.Add("@POSKitID", Data.SqlDbType.UniqueIdentifier).Value = guidPOSKitID
                    End If
                    If strProductCode Is Nothing Then
                        cmdTemp.Parameters.Add("@ProductCode", Data.SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        cmdTemp.Parameters.Add("@ProductCode", Data.SqlDbType.NVarChar).Value = strProductCode
                    End If
                    If intProductCategoryID Is Nothing OrElse Not intProductCategoryID.HasValue Then
                        cmdTemp.Parameters.Add("@ProductCategoryID", Data.SqlDbType.Int).Value = DBNull.Value
                    Else
                        cmdTemp.Parameters.Add("@ProductCategoryID", Data.SqlDbType.Int).Value = intProductCategoryID
                    End If
                    If intProductTypeID Is Nothing OrElse Not intProductTypeID.HasValue Then
                        cmdTemp.Parameters.Add("@ProductTypeID", Data.SqlDbType.Int).Value = DBNull.Value
                    Else
                        cmdTemp.Parameters.Add("@ProductTypeID", Data.SqlDbType.Int).Value = intProductTypeID
                    End If
                    If intProductLocationID Is Nothing OrElse Not intProductLocationID.HasValue Then
                        cmdTemp.Parameters.Add("@ProductLocationID", Data.SqlDbType.Int).Value = DBNull.Value
                    Else
                        cmdTemp.Parameters.Add("@ProductLocationID", Data.SqlDbType.Int).Value = intProductLocationID
                    End If
                    If strProductGrade Is Nothing Then
                        cmdTemp.Parameters.Add("@ProductGrade", Data.SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        cmdTemp.Parameters.Add("@ProductGrade", Data.SqlDbType.NVarChar).Value = strProductGrade
                    End If
                    If decPOSKitItemQty Is Nothing OrElse Not decPOSKitItemQty.HasValue Then
                        cmdTemp.Parameters.Add("@POSKitItemQty", Data.SqlDbType.Decimal).Value = DBNull.Value
                    Else
                        cmdTemp.Parameters.Add("@POSKitItemQty", Data.SqlDbType.Decimal).Value = decPOSKitItemQty
                    End If
                    If decPOSKitItemTolerance Is Nothing OrElse Not decPOSKitItemTolerance.HasValue Then
                        cmdTemp.Parameters.Add("@POSKitItemTolerance", Data.SqlDbType.Decimal).Value = DBNull.Value
                    Else
                        cmdTemp.Parameters.Add("@POSKitItemTolerance", Data.SqlDbType.Decimal).Value = decPOSKitItemTolerance
                    End If
                    If blnPOSKitItmeAllowInterchange Is Nothing OrElse Not blnPOSKitItmeAllowInterchange.HasValue Then
                        cmdTemp.Parameters.Add("@POSKitItmeAllowInterchange", Data.SqlDbType.Bit).Value = DBNull.Value
                    Else
                        cmdTemp.Parameters.Add("@POSKitItmeAllowInterchange", Data.SqlDbType.Bit).Value = blnPOSKitItmeAllowInterchange
                    End If
                    If blnPOSKitItemIsActive Is Nothing OrElse Not blnPOSKitItemIsActive.HasValue Then
                        cmdTemp.Parameters.Add("@POSKitItemIsActive", Data.SqlDbType.Bit).Value = DBNull.Value
                    Else
                        cmdTemp.Parameters.Add("@POSKitItemIsActive", Data.SqlDbType.Bit).Value = blnPOSKitItemIsActive
                    End If
                    If dtPOSKitItemCreated Is Nothing OrElse Not dtPOSKitItemCreated.HasValue Then
                        cmdTemp.Parameters.Add("@POSKitItemCreated", Data.SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        cmdTemp.Parameters.Add("@POSKitItemCreated", Data.SqlDbType.DateTime).Value = dtPOSKitItemCreated
                    End If
                    If dtPOSKitItemModified Is Nothing OrElse Not dtPOSKitItemModified.HasValue Then
                        cmdTemp.Parameters.Add("@POSKitItemModified", Data.SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        cmdTemp.Parameters.Add("@POSKitItemModified", Data.SqlDbType.DateTime).Value = dtPOSKitItemModified
                    End If
                    ' If this throws, the method neither rolls back nor commits, so the caller's
                    ' error handling must end the transaction.
                    cmdTemp.ExecuteNonQuery()
                End Using

                'Return result
                Return guidTempPOSKitItemID


            Catch exp As System.Threading.ThreadAbortException
                ' The abort is reported and rethrown unchanged, and the transaction stays with the
                ' caller.
                objT.Exception(exp)
                Throw
            Catch exp As Exception
                ' Any other failure is wrapped with the original as InnerException; the
                ' transaction is left open for the caller to roll back.
                objT.Exception(exp)
                Throw New System.ApplicationException("clsDbPOSKitItem.Insert: Error inserting record to table ""POSKitItem"": " & exp.Message, exp)
            End Try
        End Using

    End Function

#End Region

End Class
