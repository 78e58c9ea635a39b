' Writes one row into the POSKit table through SqlClient, using a 15-column parameterized INSERT
' whose text is identical in all four methods. The methods differ only in where the values and the
' key come from. Two take individual values: one generates a new Guid and returns it, the other
' uses a key the caller supplies. Two take a clsDrPOSKit row: InsertAutoKeys generates the key and
' writes it back into the row after the insert, and InsertManualKeys reads the key from the row.
' Each call opens its own connection from g_strConnectionString, runs one statement with a
' 5-second timeout and closes the connection, so no state is shared between calls. Failures are
' passed to objTrace.Exception and then rethrown; ThreadAbortException is rethrown unchanged, and
' every other exception is wrapped in an ApplicationException.
Option Explicit On 

Imports GalneVan.clsDbPOSKit

Partial Public NotInheritable Class clsDbPOSKit

    ''' <summary>
    ''' Each constant equals the matching column name in the INSERT text. The row-based methods use
    ''' these constants as keys into drRow, so renaming a constant without changing the row's
    ''' columns breaks those lookups.
    ''' </summary>
    Public Const FieldNamePOSKitID As String = "POSKitID"
    Public Const FieldNamePOSKitDescription As String = "POSKitDescription"
    Public Const FieldNamePOSKitAltDescription As String = "POSKitAltDescription"
    Public Const FieldNamePOSKitStartDate As String = "POSKitStartDate"
    Public Const FieldNamePOSKitEndDate As String = "POSKitEndDate"
    Public Const FieldNamePOSKitDateDependent As String = "POSKitDateDependent"
    Public Const FieldNamePOSKitCost As String = "POSKitCost"
    Public Const FieldNamePOSKitAllowInterchange As String = "POSKitAllowInterchange"
    Public Const FieldNamePOSKitIsActive As String = "POSKitIsActive"
    Public Const FieldNamePOSKitCreated As String = "POSKitCreated"
    Public Const FieldNamePOSKitModified As String = "POSKitModified"


    ''' <summary>
    ''' Generates the key itself and returns it only after ExecuteNonQuery succeeds; if the insert
    ''' throws, the generated key is never handed out. A String argument of Nothing, or a Nullable
    ''' argument without a value, is stored as SQL NULL. An empty string is not Nothing, so passing
    ''' "" stores an empty string rather than NULL.
    ''' </summary>
    Friend Shared Function Insert( _
    ByVal strProductCode As String, _
    ByVal strPOSKitDescription As String, _
    ByVal strPOSKitAltDescription As String, _
    ByVal dtPOSKitStartDate As Nullable(Of Date), _
    ByVal dtPOSKitEndDate As Nullable(Of Date), _
    ByVal blnPOSKitDateDependent As Nullable(Of Boolean), _
    ByVal decPOSKitCost As Nullable(Of Decimal), _
    ByVal blnPOSKitAllowInterchange As Nullable(Of Boolean), _
    ByVal blnPOSKitIsActive As Nullable(Of Boolean), _
    ByVal dtPOSKitCreated As Nullable(Of Date), _
    ByVal dtPOSKitModified As Nullable(Of Date), _
    ByVal strPosKitForeColor As String, _
    ByVal strPosKitBackColor As String, _
    ByVal intPosKitSortOrder As Nullable(Of Integer) _
    ) As Guid

        ' Wrapping the whole body in Using means objTrace is disposed on the normal return path
        ' and after either catch rethrows.
        Using objTrace As New TraceObject()

            Try

                ' Columns and VALUES placeholders pair up by position, 15 of each, so adding a
                ' column means adding it at the same place in both lists. The placeholders are
                ' then bound to the Parameters.Add calls by name, so the order of those calls does
                ' not matter.
                Dim strSQL As String = _
                  "INSERT INTO [POSKit] (" & _
                    "[POSKitID], " & _
                    "[ProductCode], " & _
                    "[POSKitDescription], " & _
                    "[POSKitAltDescription], " & _
                    "[POSKitStartDate], " & _
                    "[POSKitEndDate], " & _
                    "[POSKitDateDependent], " & _
                    "[POSKitCost], " & _
                    "[POSKitAllowInterchange], " & _
                    "[POSKitIsActive], " & _
                    "[POSKitCreated], " & _
                    "[POSKitModified], " & _
                    "[PosKitForeColor], " & _
                    "[PosKitBackColor], " & _
                    "[PosKitSortOrder]" & _
                  ") VALUES (" & _
                    "@POSKitID, " & _
                    "@ProductCode, " & _
                    "@POSKitDescription, " & _
                    "@POSKitAltDescription, " & _
                    "@POSKitStartDate, " & _
                    "@POSKitEndDate, " & _
                    "@POSKitDateDependent, " & _
                    "@POSKitCost, " & _
                    "@POSKitAllowInterchange, " & _
                    "@POSKitIsActive, " & _
                    "@POSKitCreated, " & _
                    "@POSKitModified, " & _
                    "@PosKitForeColor, " & _
                    "@PosKitBackColor, " & _
                    "@PosKitSortOrder" & _
                  ")"

                ' The key is created on the client before the connection opens, which lets the
                ' method return it without reading anything back from the server.
                Dim guidPOSKitID As Guid = Guid.NewGuid

                Using cnDB As New SqlClient.SqlConnection(g_strConnectionString)
                    ' The connection must be open before ExecuteNonQuery runs on the command built
                    ' from it.
                    cnDB.Open()
                    Using cmDB As New SqlClient.SqlCommand(strSQL, cnDB)
                        ' Five seconds, not the SqlClient default of 30. A statement blocked
                        ' longer than this raises a SqlException, which the general catch below
                        ' wraps.
                        cmDB.CommandTimeout = 5

                        ' The key parameter is the only one with no null branch, because a Guid
                        ' value always exists.
                        cmDB.Parameters.Add("@POSKitID", SqlDbType.UniqueIdentifier).Value = guidPOSKitID

                        ' The parameter is given DBNull.Value rather than Nothing because
                        ' SqlClient treats a parameter whose Value is Nothing as not supplied, and
                        ' the statement would then fail. ProductCode is sent as VarChar
                        ' (non-Unicode), while the two descriptions below use NVarChar.
                        If strProductCode Is Nothing Then
                            cmDB.Parameters.Add("@ProductCode", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            cmDB.Parameters.Add("@ProductCode", SqlDbType.VarChar).Value = strProductCode
                        End If

                        If strPOSKitDescription Is Nothing Then
                            cmDB.Parameters.Add("@POSKitDescription", SqlDbType.NVarChar).Value = DBNull.Value
                        Else
                            cmDB.Parameters.Add("@POSKitDescription", SqlDbType.NVarChar).Value = strPOSKitDescription
                        End If

                        If strPOSKitAltDescription Is Nothing Then
                            cmDB.Parameters.Add("@POSKitAltDescription", SqlDbType.NVarChar).Value = DBNull.Value
                        Else
                            cmDB.Parameters.Add("@POSKitAltDescription", SqlDbType.NVarChar).Value = strPOSKitAltDescription
                        End If

                        ' Example: when dtPOSKitStartDate is Nothing, HasValue is False,
                        ' @POSKitStartDate gets DBNull.Value, and the column is stored as NULL.
                        ' Every Nullable argument below follows this same pattern.
                        If Not dtPOSKitStartDate.HasValue Then
                            cmDB.Parameters.Add("@POSKitStartDate", SqlDbType.DateTime).Value = DBNull.Value
                        Else
                            ' SqlDbType.DateTime accepts only dates from 1753-01-01 to 9999-12-31.
                            ' A Date outside that range, such as Date.MinValue, fails at
                            ' ExecuteNonQuery and surfaces as the wrapped ApplicationException.
                            cmDB.Parameters.Add("@POSKitStartDate", SqlDbType.DateTime).Value = dtPOSKitStartDate
                        End If

                        If Not dtPOSKitEndDate.HasValue Then
                            cmDB.Parameters.Add("@POSKitEndDate", SqlDbType.DateTime).Value = DBNull.Value
                        Else
                            cmDB.Parameters.Add("@POSKitEndDate", SqlDbType.DateTime).Value = dtPOSKitEndDate
                        End If

                        If Not blnPOSKitDateDependent.HasValue Then
                            cmDB.Parameters.Add("@POSKitDateDependent", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            cmDB.Parameters.Add("@POSKitDateDependent", SqlDbType.Bit).Value = blnPOSKitDateDependent
                        End If

                        If Not decPOSKitCost.HasValue Then
                            cmDB.Parameters.Add("@POSKitCost", SqlDbType.Decimal).Value = DBNull.Value
                        Else
                            ' No Precision or Scale is set on this parameter, so they are taken
                            ' from the Decimal value supplied.
                            cmDB.Parameters.Add("@POSKitCost", SqlDbType.Decimal).Value = decPOSKitCost
                        End If

                        If Not blnPOSKitAllowInterchange.HasValue Then
                            cmDB.Parameters.Add("@POSKitAllowInterchange", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            cmDB.Parameters.Add("@POSKitAllowInterchange", SqlDbType.Bit).Value = blnPOSKitAllowInterchange
                        End If

                        If Not blnPOSKitIsActive.HasValue Then
                            cmDB.Parameters.Add("@POSKitIsActive", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            cmDB.Parameters.Add("@POSKitIsActive", SqlDbType.Bit).Value = blnPOSKitIsActive
                        End If

                        If Not dtPOSKitCreated.HasValue Then
                            cmDB.Parameters.Add("@POSKitCreated", SqlDbType.DateTime).Value = DBNull.Value
                        Else
                            cmDB.Parameters.Add("@POSKitCreated", SqlDbType.DateTime).Value = dtPOSKitCreated
                        End If

                        If Not dtPOSKitModified.HasValue Then
                            cmDB.Parameters.Add("@POSKitModified", SqlDbType.DateTime).Value = DBNull.Value
                        Else
                            cmDB.Parameters.Add("@POSKitModified", SqlDbType.DateTime).Value = dtPOSKitModified
                        End If

                        If strPosKitForeColor Is Nothing Then
                            ' Both colour parameters are typed Char, so they are sent as
                            ' non-Unicode text. Nothing becomes NULL in the same way as for the
                            ' other strings.
                            cmDB.Parameters.Add("@PosKitForeColor", SqlDbType.Char).Value = DBNull.Value
                        Else
                            cmDB.Parameters.Add("@PosKitForeColor", SqlDbType.Char).Value = strPosKitForeColor
                        End If

                        If strPosKitBackColor Is Nothing Then
                            cmDB.Parameters.Add("@PosKitBackColor", SqlDbType.Char).Value = DBNull.Value
                        Else
                            cmDB.Parameters.Add("@PosKitBackColor", SqlDbType.Char).Value = strPosKitBackColor
                        End If

                        If Not intPosKitSortOrder.HasValue Then
                            cmDB.Parameters.Add("@PosKitSortOrder", SqlDbType.Int).Value = DBNull.Value
                        Else
                            cmDB.Parameters.Add("@PosKitSortOrder", SqlDbType.Int).Value = intPosKitSortOrder
                        End If

                        ' The affected-row count is ignored. A server-side rejection, such as a
                        ' constraint violation or a type conversion failure, raises here and goes
                        ' to the general catch.
                        cmDB.ExecuteNonQuery()
                    End Using
                    ' End Using would also close the connection when it disposes it; calling Close
                    ' first only releases it a little earlier.
                    cnDB.Close()
                End Using

                ' The Return sits inside both Using blocks' scope, but they have already been
                ' exited by this point, so the connection is closed before the key reaches the
                ' caller.
                Return guidPOSKitID

            Catch eThread As Threading.ThreadAbortException
                ' ThreadAbortException gets its own catch so that it is traced and rethrown with a
                ' bare Throw, keeping its type and stack trace. Without this catch, the general
                ' catch below would wrap it in an ApplicationException.
                objTrace.Exception(eThread)
                Throw

            Catch ex As Exception
                objTrace.Exception(ex)
                ' The method and table name go in front of the original message, and the original
                ' exception is kept as InnerException, so callers can still inspect the underlying
                ' SqlException.
                Throw New ApplicationException("clsDbPOSKit.Insert: Error inserting record to table ""POSKit"": " & ex.Message, ex)

            End Try

        End Using

    End Function


    ''' <summary>
    ''' Same as the Function overload except that the caller supplies the key and nothing is
    ''' returned. Any rejection of that key by the server comes back as the wrapped
    ''' ApplicationException.
    ''' </summary>
    Friend Shared Sub Insert( _
    ByVal guidPOSKitID As Guid, _
    ByVal strProductCode As String, _
    ByVal strPOSKitDescription As String, _
    ByVal strPOSKitAltDescription As String, _
    ByVal dtPOSKitStartDate As Nullable(Of Date), _
    ByVal dtPOSKitEndDate As Nullable(Of Date), _
    ByVal blnPOSKitDateDependent As Nullable(Of Boolean), _
    ByVal decPOSKitCost As Nullable(Of Decimal), _
    ByVal blnPOSKitAllowInterchange As Nullable(Of Boolean), _
    ByVal blnPOSKitIsActive As Nullable(Of Boolean), _
    ByVal dtPOSKitCreated As Nullable(Of Date), _
    ByVal dtPOSKitModified As Nullable(Of Date), _
    ByVal strPosKitForeColor As String, _
    ByVal strPosKitBackColor As String, _
    ByVal intPosKitSortOrder As Nullable(Of Integer) _
    )

        Using objTrace As New TraceObject()

            Try

                ' This statement text is identical in all four methods, so a change to the table's
                ' columns has to be made in each of them.
                Dim strSQL As String = _
                  "INSERT INTO [POSKit] (" & _
                    "[POSKitID], " & _
                    "[ProductCode], " & _
                    "[POSKitDescription], " & _
                    "[POSKitAltDescription], " & _
                    "[POSKitStartDate], " & _
                    "[POSKitEndDate], " & _
                    "[POSKitDateDependent], " & _
                    "[POSKitCost], " & _
                    "[POSKitAllowInterchange], " & _
                    "[POSKitIsActive], " & _
                    "[POSKitCreated], " & _
                    "[POSKitModified], " & _
                    "[PosKitForeColor], " & _
                    "[PosKitBackColor], " & _
                    "[PosKitSortOrder]" & _
                  ") VALUES (" & _
                    "@POSKitID, " & _
                    "@ProductCode, " & _
                    "@POSKitDescription, " & _
                    "@POSKitAltDescription, " & _
                    "@POSKitStartDate, " & _
                    "@POSKitEndDate, " & _
                    "@POSKitDateDependent, " & _
                    "@POSKitCost, " & _
                    "@POSKitAllowInterchange, " & _
                    "@POSKitIsActive, " & _
                    "@POSKitCreated, " & _
                    "@POSKitModified, " & _
                    "@PosKitForeColor, " & _
                    "@PosKitBackColor, " & _
                    "@PosKitSortOrder" & _
                  ")"

                ' A new connection is created for every call, so two inserts never share a
                ' connection or a transaction.
                Using cnDB As New SqlClient.SqlConnection(g_strConnectionString)
                    cnDB.Open()
                    Using cmDB As New SqlClient.SqlCommand(strSQL, cnDB)
                        ' The same 5-second limit applies here as in the other methods.
                        cmDB.CommandTimeout = 5

                        ' The caller's Guid is used as given; no check is made before the
                        ' statement runs.
                        cmDB.Parameters.Add("@POSKitID", SqlDbType.UniqueIdentifier).Value = guidPOSKitID

                        ' From here on, null handling is the same as in the Function overload:
                        ' Nothing, or a Nullable with no value, becomes DBNull.Value.
                        If strProductCode Is Nothing Then
                            cmDB.Parameters.Add("@ProductCode", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            cmDB.Parameters.Add("@ProductCode", SqlDbType.VarChar).Value = strProductCode
                        End If

                        If strPOSKitDescription Is Nothing Then
                            cmDB.Parameters.Add("@POSKitDescription", SqlDbType.NVarChar).Value = DBNull.Value
                        Else
                            cmDB.Parameters.Add("@POSKitDescription", SqlDbType.NVarChar).Value = strPOSKitDescription
                        End If

                        If strPOSKitAltDescription Is Nothing Then
                            cmDB.Parameters.Add("@POSKitAltDescription", SqlDbType.NVarChar).Value = DBNull.Value
                        Else
                            cmDB.Parameters.Add("@POSKitAltDescription", SqlDbType.NVarChar).Value = strPOSKitAltDescription
                        End If

                        If Not dtPOSKitStartDate.HasValue Then
                            cmDB.Parameters.Add("@POSKitStartDate", SqlDbType.DateTime).Value = DBNull.Value
                        Else
                            cmDB.Parameters.Add("@POSKitStartDate", SqlDbType.DateTime).Value = dtPOSKitStartDate
                        End If

                        If Not dtPOSKitEndDate.HasValue Then
                            cmDB.Parameters.Add("@POSKitEndDate", SqlDbType.DateTime).Value = DBNull.Value
                        Else
                            cmDB.Parameters.Add("@POSKitEndDate", SqlDbType.DateTime).Value = dtPOSKitEndDate
                        End If

                        If Not blnPOSKitDateDependent.HasValue Then
                            cmDB.Parameters.Add("@POSKitDateDependent", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            cmDB.Parameters.Add("@POSKitDateDependent", SqlDbType.Bit).Value = blnPOSKitDateDependent
                        End If

                        If Not decPOSKitCost.HasValue Then
                            cmDB.Parameters.Add("@POSKitCost", SqlDbType.Decimal).Value = DBNull.Value
                        Else
                            cmDB.Parameters.Add("@POSKitCost", SqlDbType.Decimal).Value = decPOSKitCost
                        End If

                        If Not blnPOSKitAllowInterchange.HasValue Then
                            cmDB.Parameters.Add("@POSKitAllowInterchange", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            cmDB.Parameters.Add("@POSKitAllowInterchange", SqlDbType.Bit).Value = blnPOSKitAllowInterchange
                        End If

                        If Not blnPOSKitIsActive.HasValue Then
                            cmDB.Parameters.Add("@POSKitIsActive", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            cmDB.Parameters.Add("@POSKitIsActive", SqlDbType.Bit).Value = blnPOSKitIsActive
                        End If

                        If Not dtPOSKitCreated.HasValue Then
                            cmDB.Parameters.Add("@POSKitCreated", SqlDbType.DateTime).Value = DBNull.Value
                        Else
                            cmDB.Parameters.Add("@POSKitCreated", SqlDbType.DateTime).Value = dtPOSKitCreated
                        End If

                        If Not dtPOSKitModified.HasValue Then
                            cmDB.Parameters.Add("@POSKitModified", SqlDbType.DateTime).Value = DBNull.Value
                        Else
                            cmDB.Parameters.Add("@POSKitModified", SqlDbType.DateTime).Value = dtPOSKitModified
                        End If

                        If strPosKitForeColor Is Nothing Then
                            cmDB.Parameters.Add("@PosKitForeColor", SqlDbType.Char).Value = DBNull.Value
                        Else
                            cmDB.Parameters.Add("@PosKitForeColor", SqlDbType.Char).Value = strPosKitForeColor
                        End If

                        If strPosKitBackColor Is Nothing Then
                            cmDB.Parameters.Add("@PosKitBackColor", SqlDbType.Char).Value = DBNull.Value
                        Else
                            cmDB.Parameters.Add("@PosKitBackColor", SqlDbType.Char).Value = strPosKitBackColor
                        End If

                        If Not intPosKitSortOrder.HasValue Then
                            cmDB.Parameters.Add("@PosKitSortOrder", SqlDbType.Int).Value = DBNull.Value
                        Else
                            cmDB.Parameters.Add("@PosKitSortOrder", SqlDbType.Int).Value = intPosKitSortOrder
                        End If

                        ' If this raises, nothing has been written and the exception goes to the
                        ' catches below.
                        cmDB.ExecuteNonQuery()
                    End Using
                    ' This Close comes before the Using block disposes the connection.
                    cnDB.Close()
                End Using

            Catch eThread As Threading.ThreadAbortException
                objTrace.Exception(eThread)
                ' A bare Throw preserves the original ThreadAbortException unchanged.
                Throw

            Catch ex As Exception
                objTrace.Exception(ex)
                ' The wrapped message names the method and table and appends the original message.
                Throw New ApplicationException("clsDbPOSKit.Insert: Error inserting record to table ""POSKit"": " & ex.Message, ex)

            End Try

        End Using

    End Sub


    ''' <summary>
    ''' Reads every value except the key from drRow and generates a new Guid for POSKitID, ignoring
    ''' any key already in the row. After a successful insert it writes that Guid back into drRow,
    ''' so the caller's row then carries the stored key.
    ''' </summary>
    Friend Shared Sub InsertAutoKeys(ByVal drRow As clsDrPOSKit)

        Using objTrace As New TraceObject()

            Try

                Dim strSQL As String = _
                  "INSERT INTO [POSKit] (" & _
                    "[POSKitID], " & _
                    "[ProductCode], " & _
                    "[POSKitDescription], " & _
                    "[POSKitAltDescription], " & _
                    "[POSKitStartDate], " & _
                    "[POSKitEndDate], " & _
                    "[POSKitDateDependent], " & _
                    "[POSKitCost], " & _
                    "[POSKitAllowInterchange], " & _
                    "[POSKitIsActive], " & _
                    "[POSKitCreated], " & _
                    "[POSKitModified], " & _
                    "[PosKitForeColor], " & _
                    "[PosKitBackColor], " & _
                    "[PosKitSortOrder]" & _
                  ") VALUES (" & _
                    "@POSKitID, " & _
                    "@ProductCode, " & _
                    "@POSKitDescription, " & _
                    "@POSKitAltDescription, " & _
                    "@POSKitStartDate, " & _
                    "@POSKitEndDate, " & _
                    "@POSKitDateDependent, " & _
                    "@POSKitCost, " & _
                    "@POSKitAllowInterchange, " & _
                    "@POSKitIsActive, " & _
                    "@POSKitCreated, " & _
                    "@POSKitModified, " & _
                    "@PosKitForeColor, " & _
                    "@PosKitBackColor, " & _
                    "@PosKitSortOrder" & _
                  ")"

                ' The key is generated here rather than read from drRow, and any existing value in
                ' the row's POSKitID field is not sent.
                Dim guidPOSKitID As Guid = Guid.NewGuid

                Using cnDB As New SqlClient.SqlConnection(g_strConnectionString)
                    cnDB.Open()
                    Using cmDB As New SqlClient.SqlCommand(strSQL, cnDB)
                        cmDB.CommandTimeout = 5

                        cmDB.Parameters.Add("@POSKitID", SqlDbType.UniqueIdentifier).Value = guidPOSKitID

                        ' Unlike the value-based overloads, there is no Nothing check here.
                        ' Whatever the row returns for each field, including a DBNull, goes
                        ' straight into the parameter and is converted to the declared SqlDbType
                        ' at execution.
                        cmDB.Parameters.Add("@ProductCode", SqlDbType.VarChar).Value = drRow(FieldNameProductCode)
                        cmDB.Parameters.Add("@POSKitDescription", SqlDbType.NVarChar).Value = drRow(FieldNamePOSKitDescription)
                        cmDB.Parameters.Add("@POSKitAltDescription", SqlDbType.NVarChar).Value = drRow(FieldNamePOSKitAltDescription)
                        cmDB.Parameters.Add("@POSKitStartDate", SqlDbType.DateTime).Value = drRow(FieldNamePOSKitStartDate)
                        cmDB.Parameters.Add("@POSKitEndDate", SqlDbType.DateTime).Value = drRow(FieldNamePOSKitEndDate)
                        cmDB.Parameters.Add("@POSKitDateDependent", SqlDbType.Bit).Value = drRow(FieldNamePOSKitDateDependent)
                        cmDB.Parameters.Add("@POSKitCost", SqlDbType.Decimal).Value = drRow(FieldNamePOSKitCost)
                        cmDB.Parameters.Add("@POSKitAllowInterchange", SqlDbType.Bit).Value = drRow(FieldNamePOSKitAllowInterchange)
                        cmDB.Parameters.Add("@POSKitIsActive", SqlDbType.Bit).Value = drRow(FieldNamePOSKitIsActive)
                        cmDB.Parameters.Add("@POSKitCreated", SqlDbType.DateTime).Value = drRow(FieldNamePOSKitCreated)
                        cmDB.Parameters.Add("@POSKitModified", SqlDbType.DateTime).Value = drRow(FieldNamePOSKitModified)
                        cmDB.Parameters.Add("@PosKitForeColor", SqlDbType.Char).Value = drRow(FieldNamePosKitForeColor)
                        cmDB.Parameters.Add("@PosKitBackColor", SqlDbType.Char).Value = drRow(FieldNamePosKitBackColor)
                        cmDB.Parameters.Add("@PosKitSortOrder", SqlDbType.Int).Value = drRow(FieldNamePosKitSortOrder)

                        ' A conversion failure for any row value, for example text in the cost
                        ' field that cannot become Decimal, raises here and is wrapped below.
                        cmDB.ExecuteNonQuery()

                        ' The key is written back only after ExecuteNonQuery returns. If the
                        ' insert throws, this line is skipped and the row keeps whatever POSKitID
                        ' it had before.
                        drRow(FieldNamePOSKitID) = guidPOSKitID

                    End Using
                    ' Closing happens whether or not the write-back above ran, because the Using
                    ' block ends the same way in both cases.
                    cnDB.Close()
                End Using

            Catch eThread As Threading.ThreadAbortException
                ' ThreadAbortException is traced and rethrown unwrapped, as in the other methods.
                objTrace.Exception(eThread)
                Throw

            Catch ex As Exception
                objTrace.Exception(ex)
                ' This message names InsertAutoKeys so the failure can be traced to the row-based,
                ' generated-key path.
                Throw New ApplicationException("clsDbPOSKit.InsertAutoKeys: Error inserting record to table ""POSKit"": " & ex.Message, ex)

            End Try

        End Using

    End Sub


    ''' <summary>
    ''' Like InsertAutoKeys, all values come from drRow, but here the key is read from the row's
    ''' POSKitID field too. The row is never modified, so the caller must have set the key
    ''' beforehand.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(ByVal drRow As clsDrPOSKit)

        Using objTrace As New TraceObject()

            Try

                Dim strSQL As String = _
                  "INSERT INTO [POSKit] (" & _
                    "[POSKitID], " & _
                    "[ProductCode], " & _
                    "[POSKitDescription], " & _
                    "[POSKitAltDescription], " & _
                    "[POSKitStartDate], " & _
                    "[POSKitEndDate], " & _
                    "[POSKitDateDependent], " & _
                    "[POSKitCost], " & _
                    "[POSKitAllowInterchange], " & _
                    "[POSKitIsActive], " & _
                    "[POSKitCreated], " & _
                    "[POSKitModified], " & _
                    "[PosKitForeColor], " & _
                    "[PosKitBackColor], " & _
                    "[PosKitSortOrder]" & _
                  ") VALUES (" & _
                    "@POSKitID, " & _
                    "@ProductCode, " & _
                    "@POSKitDescription, " & _
                    "@POSKitAltDescription, " & _
                    "@POSKitStartDate, " & _
                    "@POSKitEndDate, " & _
                    "@POSKitDateDependent, " & _
                    "@POSKitCost, " & _
                    "@POSKitAllowInterchange, " & _
                    "@POSKitIsActive, " & _
                    "@POSKitCreated, " & _
                    "@POSKitModified, " & _
                    "@PosKitForeColor, " & _
                    "@PosKitBackColor, " & _
                    "@PosKitSortOrder" & _
                  ")"

                Using cnDB As New SqlClient.SqlConnection(g_strConnectionString)
                    cnDB.Open()
                    Using cmDB As New SqlClient.SqlCommand(strSQL, cnDB)
                        cmDB.CommandTimeout = 5

                        ' The row's POSKitID value is sent as it is. A value that cannot convert
                        ' to UniqueIdentifier fails at ExecuteNonQuery and is wrapped below.
                        cmDB.Parameters.Add("@POSKitID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePOSKitID)
                        ' The remaining fields are copied exactly as in InsertAutoKeys, with no
                        ' Nothing-to-DBNull step.
                        cmDB.Parameters.Add("@ProductCode", SqlDbType.VarChar).Value = drRow(FieldNameProductCode)
                        cmDB.Parameters.Add("@POSKitDescription", SqlDbType.NVarChar).Value = drRow(FieldNamePOSKitDescription)
                        cmDB.Parameters.Add("@POSKitAltDescription", SqlDbType.NVarChar).Value = drRow(FieldNamePOSKitAltDescription)
                        cmDB.Parameters.Add("@POSKitStartDate", SqlDbType.DateTime).Value = drRow(FieldNamePOSKitStartDate)
                        cmDB.Parameters.Add("@POSKitEndDate", SqlDbType.DateTime).Value = drRow(FieldNamePOSKitEndDate)
                        cmDB.Parameters.Add("@POSKitDateDependent", SqlDbType.Bit).Value = drRow(FieldNamePOSKitDateDependent)
                        cmDB.Parameters.Add("@POSKitCost", SqlDbType.Decimal).Value = drRow(FieldNamePOSKitCost)
                        cmDB.Parameters.Add("@POSKitAllowInterchange", SqlDbType.Bit).Value = drRow(FieldNamePOSKitAllowInterchange)
                        cmDB.Parameters.Add("@POSKitIsActive", SqlDbType.Bit).Value = drRow(FieldNamePOSKitIsActive)
                        cmDB.Parameters.Add("@POSKitCreated", SqlDbType.DateTime).Value = drRow(FieldNamePOSKitCreated)
                        cmDB.Parameters.Add("@POSKitModified", SqlDbType.DateTime).Value = drRow(FieldNamePOSKitModified)
                        cmDB.Parameters.Add("@PosKitForeColor", SqlDbType.Char).Value = drRow(FieldNamePosKitForeColor)
                        cmDB.Parameters.Add("@PosKitBackColor", SqlDbType.Char).Value = drRow(FieldNamePosKitBackColor)
                        cmDB.Parameters.Add("@PosKitSortOrder", SqlDbType.Int).Value = drRow(FieldNamePosKitSortOrder)

                        ' Nothing is read back or written into drRow after this call, since the
                        ' key already came from the row.
                        cmDB.ExecuteNonQuery()

                    End Using
                    ' The connection is closed before the Using block disposes it, as in the other
                    ' methods.
                    cnDB.Close()
                End Using

            Catch eThread As Threading.ThreadAbortException
                ' The abort is traced and then rethrown unchanged.
                objTrace.Exception(eThread)
                Throw

            Catch ex As Exception
                objTrace.Exception(ex)
                ' The original exception is kept as InnerException so that details of the server
                ' error are not lost.
                Throw New ApplicationException("clsDbPOSKit.Insert: Error inserting record to table ""POSKit"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

End Class
