' Writes one new row into the POSKit table over a caller-supplied SqlConnection, through four
' shared routines that all send the same fifteen-column parameterized INSERT. Two overloads of
' Insert take every column as a separate argument: the Function creates the POSKitID key itself
' and returns it, and the Sub takes the key from the caller. InsertAutoKeys and InsertManualKeys
' read the column values from a clsDrPOSKit row; the first creates the key and writes it back into
' the row, and the second inserts the key already held in the row. Every routine runs inside a
' TraceObject scope, hands any failure to scope.Exception, and rethrows it, wrapping every
' exception except a thread abort in an ApplicationException.
Imports System.Data.SqlClient
Partial Public NotInheritable Class clsDbPOSKit
    ''' <summary>
    ''' Column-name constants used as keys into drRow.Item by the row-based inserts below; each
    ''' string matches a bracketed column in the INSERT text, so renaming a column means changing
    ''' both the constant and the SQL.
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
    ''' Inserts a new row in the POSKit table.
    ''' </summary>
    ''' <param name="scConnection"></param>
    ''' <param name="strProductCode">Value for the FieldNameProductCode field.
    ''' Permitted to be a null reference.</param>
    ''' <param name="strPOSKitDescription">Value for the FieldNamePOSKitDescription field.
    ''' Permitted to be a null reference.</param>
    ''' <param name="strPOSKitAltDescription">Value for the FieldNamePOSKitAltDescription field.
    ''' Permitted to be a null reference.</param>
    ''' <param name="dtPOSKitStartDate">Value for the FieldNamePOSKitStartDate field.
    ''' Permitted to be a null reference.</param>
    ''' <param name="dtPOSKitEndDate">Value for the FieldNamePOSKitEndDate field.
    ''' Permitted to be a null reference.</param>
    ''' <param name="blnPOSKitDateDependent">Value for the FieldNamePOSKitDateDependent field.
    ''' Permitted to be a null reference.</param>
    ''' <param name="decPOSKitCost">Value for the FieldNamePOSKitCost field.
    ''' Permitted to be a null reference.</param>
    ''' <param name="blnPOSKitAllowInterchange">Value for the FieldNamePOSKitAllowInterchange field.
    ''' Permitted to be a null reference.</param>
    ''' <param name="blnPOSKitIsActive">Value for the FieldNamePOSKitIsActive field.
    ''' Permitted to be a null reference.</param>
    ''' <param name="dtPOSKitCreated">Value for the FieldNamePOSKitCreated field.
    ''' Permitted to be a null reference.</param>
    ''' <param name="dtPOSKitModified">Value for the FieldNamePOSKitModified field.
    ''' Permitted to be a null reference.</param>
    ''' <param name="intPosKitSortOrder">Value for the FieldNamePosKitSortOrder field.
    ''' Permitted to be a null reference.</param>
    ''' <returns>Value for the FieldNamePOSKitID field.</returns>
    ''' <remarks>Generated for "GalneVan" database.</remarks>
    Friend Shared Function Insert(ByVal scConnection As SqlConnection, ByVal strProductCode As String, ByVal strPOSKitDescription As String, ByVal strPOSKitAltDescription As String, ByVal dtPOSKitStartDate As Nullable(Of DateTime), ByVal dtPOSKitEndDate As Nullable(Of DateTime), ByVal blnPOSKitDateDependent As Nullable(Of Boolean), ByVal decPOSKitCost As Nullable(Of Decimal), ByVal blnPOSKitAllowInterchange As Nullable(Of Boolean), ByVal blnPOSKitIsActive As Nullable(Of Boolean), ByVal dtPOSKitCreated As Nullable(Of DateTime), ByVal dtPOSKitModified As Nullable(Of DateTime), ByVal strPosKitForeColor As String, ByVal strPosKitBackColor As String, ByVal intPosKitSortOrder As Nullable(Of Int32)) As System.Guid
        ' The Using block disposes scope on every exit path, including after a rethrow from either
        ' Catch, so no caller has to release it.
        Using scope As New TraceObject
            Try
                ' Lists the fifteen columns and fifteen named placeholders in the same order;
                ' SqlClient binds parameters by name, so the order of the Parameters.Add calls
                ' below does not matter, but every placeholder needs exactly one added parameter
                ' or execution fails. The same text is repeated in all four routines, so a schema
                ' change must edit each copy.
                Dim strSQL As String _
                    = ("INSERT INTO [POSKit] ([POSKitID], [ProductCode], [POSKitDescription], [POSKitAltDescription]" + _
                        ", [POSKitStartDate], [POSKitEndDate], [POSKitDateDependent], [POSKitCost], [POSKitAllowInterchange]" + _
                        ", [POSKitIsActive], [POSKitCreated], [POSKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder]) VALUES (@POSKitID" + _
                        ", @ProductCode, @POSKitDescription, @POSKitAltDescription, @POSKitStartDate, @POSKitEndDate" + _
                        ", @POSKitDateDependent, @POSKitCost, @POSKitAllowInterchange, @POSKitIsActive, @POSKitCreated, @POSKitModified, @PosKitForeColor, @PosKitBackColor, @PosKitSortOrder)")
                ' The key is created on the client before the command runs, so the caller gets the
                ' new POSKitID without a second query to read back a server-generated value.
                Dim guidPOSKitID As System.Guid = System.Guid.NewGuid
                ' The Using disposes only the command; the connection is neither opened nor closed
                ' here, so the caller owns it and must pass it already open. The 5-second
                ' CommandTimeout below is far shorter than the 30-second default, so a blocked
                ' insert ends in a SqlException that the general Catch wraps.
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    '  Setup for performance 
                    scCommand.CommandTimeout = 5
                    ' POSKitID has no null branch because a Guid is a value type and always has a
                    ' value to bind.
                    scCommand.Parameters.Add("@POSKitID", SqlDbType.UniqueIdentifier).Value = guidPOSKitID
                    ' Each optional argument is checked before it is bound because a parameter
                    ' whose Value is Nothing counts as not supplied and the server rejects the
                    ' statement; DBNull.Value is what stores SQL NULL in the column.
                    If strProductCode Is Nothing Then
                        scCommand.Parameters.Add("@ProductCode", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ProductCode", SqlDbType.VarChar).Value = strProductCode
                    End If
                    ' The descriptions are bound as NVarChar, which keeps Unicode text, whereas
                    ' ProductCode above is VarChar; no Size is set, so each parameter is sized
                    ' from the length of the string passed in.
                    If strPOSKitDescription Is Nothing Then
                        scCommand.Parameters.Add("@POSKitDescription", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@POSKitDescription", SqlDbType.NVarChar).Value = strPOSKitDescription
                    End If
                    If strPOSKitAltDescription Is Nothing Then
                        scCommand.Parameters.Add("@POSKitAltDescription", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@POSKitAltDescription", SqlDbType.NVarChar).Value = strPOSKitAltDescription
                    End If
                    ' For a Nullable(Of DateTime), Is Nothing is True when HasValue is False;
                    ' otherwise the boxed DateTime is sent. A value outside the SQL Server
                    ' datetime range, such as DateTime.MinValue, fails at execution and is wrapped
                    ' by the general Catch.
                    If dtPOSKitStartDate Is Nothing Then
                        scCommand.Parameters.Add("@POSKitStartDate", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@POSKitStartDate", SqlDbType.DateTime).Value = dtPOSKitStartDate
                    End If
                    If dtPOSKitEndDate Is Nothing Then
                        scCommand.Parameters.Add("@POSKitEndDate", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@POSKitEndDate", SqlDbType.DateTime).Value = dtPOSKitEndDate
                    End If
                    ' A Boolean bound as Bit is stored as 1 for True and 0 for False; Nothing
                    ' stores NULL, which stays distinct from False.
                    If blnPOSKitDateDependent Is Nothing Then
                        scCommand.Parameters.Add("@POSKitDateDependent", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@POSKitDateDependent", SqlDbType.Bit).Value = blnPOSKitDateDependent
                    End If
                    ' No Precision or Scale is set on the Decimal parameter, so the provider takes
                    ' them from the value passed in, and the column definition decides how that
                    ' value is stored.
                    If decPOSKitCost Is Nothing Then
                        scCommand.Parameters.Add("@POSKitCost", SqlDbType.[Decimal]).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@POSKitCost", SqlDbType.[Decimal]).Value = decPOSKitCost
                    End If
                    If blnPOSKitAllowInterchange Is Nothing Then
                        scCommand.Parameters.Add("@POSKitAllowInterchange", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@POSKitAllowInterchange", SqlDbType.Bit).Value = blnPOSKitAllowInterchange
                    End If
                    ' The IsActive flag gets no default here: a Nothing argument stores NULL
                    ' unless the table itself supplies a value.
                    If blnPOSKitIsActive Is Nothing Then
                        scCommand.Parameters.Add("@POSKitIsActive", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@POSKitIsActive", SqlDbType.Bit).Value = blnPOSKitIsActive
                    End If
                    ' The created and modified timestamps come only from the caller; this routine
                    ' never fills them in, so passing Nothing leaves them NULL.
                    If dtPOSKitCreated Is Nothing Then
                        scCommand.Parameters.Add("@POSKitCreated", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@POSKitCreated", SqlDbType.DateTime).Value = dtPOSKitCreated
                    End If
                    If dtPOSKitModified Is Nothing Then
                        scCommand.Parameters.Add("@POSKitModified", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@POSKitModified", SqlDbType.DateTime).Value = dtPOSKitModified
                    End If
                    ' The colour strings are bound as fixed-length Char with no Size set, so each
                    ' is sized from the string given.
                    If strPosKitForeColor Is Nothing Then
                        scCommand.Parameters.Add("@PosKitForeColor", System.Data.SqlDbType.[Char]).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@PosKitForeColor", System.Data.SqlDbType.[Char]).Value = strPosKitForeColor
                    End If

                    If strPosKitBackColor Is Nothing Then
                        scCommand.Parameters.Add("@PosKitBackColor", System.Data.SqlDbType.[Char]).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@PosKitBackColor", System.Data.SqlDbType.[Char]).Value = strPosKitBackColor
                    End If

                    ' Nothing here stores a NULL sort order, which is different from sort order 0.
                    If intPosKitSortOrder Is Nothing Then
                        scCommand.Parameters.Add("@PosKitSortOrder", System.Data.SqlDbType.Int).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@PosKitSortOrder", System.Data.SqlDbType.Int).Value = intPosKitSortOrder
                    End If

                    ' The affected-row count is ignored; success is judged only by the absence of
                    ' an exception, and any server error goes to the Catch blocks below.
                    scCommand.ExecuteNonQuery()
                End Using
                ' This Return is reached only after ExecuteNonQuery succeeds, so a returned key
                ' always belongs to a row that was written; on failure the caller receives an
                ' exception instead.
                Return guidPOSKitID

            Catch ex As System.Threading.ThreadAbortException
                ' A thread abort is logged and rethrown with a bare Throw, so callers see the
                ' original ThreadAbortException with its stack intact rather than a wrapped error.
                scope.Exception(ex)

                Throw
            Catch ex As Exception
                ' Every other failure is logged and then wrapped. For example, an inner message
                ' "Timeout expired" becomes clsDbPOSKit.Insert: Error inserting record to table
                ' "POSKit": Timeout expired, and the original exception is kept as InnerException.
                scope.Exception(ex)
                Throw New ApplicationException("clsDbPOSKit.Insert: Error inserting record to table " + """POSKit"": " + ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Inserts a new row in the POSKit table.
    ''' </summary>
    ''' <param name="scConnection"></param>
    ''' <param name="guidPOSKitID">Value for the FieldNamePOSKitID field.</param>
    ''' <param name="strProductCode">Value for the FieldNameProductCode field.
    ''' Permitted to be a null reference.</param>
    ''' <param name="strPOSKitDescription">Value for the FieldNamePOSKitDescription field.
    ''' Permitted to be a null reference.</param>
    ''' <param name="strPOSKitAltDescription">Value for the FieldNamePOSKitAltDescription field.
    ''' Permitted to be a null reference.</param>
    ''' <param name="dtPOSKitStartDate">Value for the FieldNamePOSKitStartDate field.
    ''' Permitted to be a null reference.</param>
    ''' <param name="dtPOSKitEndDate">Value for the FieldNamePOSKitEndDate field.
    ''' Permitted to be a null reference.</param>
    ''' <param name="blnPOSKitDateDependent">Value for the FieldNamePOSKitDateDependent field.
    ''' Permitted to be a null reference.</param>
    ''' <param name="decPOSKitCost">Value for the FieldNamePOSKitCost field.
    ''' Permitted to be a null reference.</param>
    ''' <param name="blnPOSKitAllowInterchange">Value for the FieldNamePOSKitAllowInterchange field.
    ''' Permitted to be a null reference.</param>
    ''' <param name="blnPOSKitIsActive">Value for the FieldNamePOSKitIsActive field.
    ''' Permitted to be a null reference.</param>
    ''' <param name="dtPOSKitCreated">Value for the FieldNamePOSKitCreated field.
    ''' Permitted to be a null reference.</param>
    ''' <param name="dtPOSKitModified">Value for the FieldNamePOSKitModified field.
    ''' Permitted to be a null reference.</param>
    ''' <param name="strPosKitForeColor">Value for the FieldNamePosKitForeColor field.
    ''' Permitted to be a null reference.</param>
    ''' <param name="strPosKitBackColor">Value for the FieldNamePosKitBackColor field.
    ''' Permitted to be a null reference.</param>
    ''' <param name="intPosKitSortOrder">Value for the FieldNamePosKitSortOrder field.
    ''' Permitted to be a null reference.</param>
    ''' <remarks>Generated for "GalneVan" database.</remarks>
    Friend Shared Sub Insert(ByVal scConnection As SqlConnection, ByVal guidPOSKitID As System.Guid, ByVal strProductCode As String, ByVal strPOSKitDescription As String, ByVal strPOSKitAltDescription As String, ByVal dtPOSKitStartDate As Nullable(Of DateTime), ByVal dtPOSKitEndDate As Nullable(Of DateTime), ByVal blnPOSKitDateDependent As Nullable(Of Boolean), ByVal decPOSKitCost As Nullable(Of Decimal), ByVal blnPOSKitAllowInterchange As Nullable(Of Boolean), ByVal blnPOSKitIsActive As Nullable(Of Boolean), ByVal dtPOSKitCreated As Nullable(Of DateTime), ByVal dtPOSKitModified As Nullable(Of DateTime), ByVal strPosKitForeColor As String, ByVal strPosKitBackColor As String, ByVal intPosKitSortOrder As Nullable(Of Int32))
        ' Runs the same steps as the Function overload, except that the caller chooses POSKitID
        ' and nothing is returned, so the caller already knows the key of the new row.
        Using scope As New TraceObject
            Try
                ' This is the same INSERT text as the other routines, so a column change must be
                ' repeated here.
                Dim strSQL As String _
                    = ("INSERT INTO [POSKit] ([POSKitID], [ProductCode], [POSKitDescription], [POSKitAltDescription]" + _
                        ", [POSKitStartDate], [POSKitEndDate], [POSKitDateDependent], [POSKitCost], [POSKitAllowInterchange]" + _
                        ", [POSKitIsActive], [POSKitCreated], [POSKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder]) VALUES (@POSKitID" + _
                        ", @ProductCode, @POSKitDescription, @POSKitAltDescription, @POSKitStartDate, @POSKitEndDate" + _
                        ", @POSKitDateDependent, @POSKitCost, @POSKitAllowInterchange, @POSKitIsActive, @POSKitCreated, @POSKitModified, @PosKitForeColor, @PosKitBackColor, @PosKitSortOrder)")
                ' As in the Function, this disposes only the command, runs on the caller's open
                ' connection, and fails after 5 seconds.
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    '  Setup for performance 
                    scCommand.CommandTimeout = 5
                    ' The caller's key is bound unchanged; a value that is already in the table
                    ' makes the server reject the insert, and that rejection reaches the caller as
                    ' a wrapped ApplicationException.
                    scCommand.Parameters.Add("@POSKitID", SqlDbType.UniqueIdentifier).Value = guidPOSKitID
                    ' The same null-to-DBNull mapping as the Function overload applies to every
                    ' optional argument from here on.
                    If strProductCode Is Nothing Then
                        scCommand.Parameters.Add("@ProductCode", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ProductCode", SqlDbType.VarChar).Value = strProductCode
                    End If
                    If strPOSKitDescription Is Nothing Then
                        scCommand.Parameters.Add("@POSKitDescription", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@POSKitDescription", SqlDbType.NVarChar).Value = strPOSKitDescription
                    End If
                    If strPOSKitAltDescription Is Nothing Then
                        scCommand.Parameters.Add("@POSKitAltDescription", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@POSKitAltDescription", SqlDbType.NVarChar).Value = strPOSKitAltDescription
                    End If
                    ' An unset Nullable date stores NULL; a set one is sent as SQL datetime and
                    ' must fall inside that type's range.
                    If dtPOSKitStartDate Is Nothing Then
                        scCommand.Parameters.Add("@POSKitStartDate", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@POSKitStartDate", SqlDbType.DateTime).Value = dtPOSKitStartDate
                    End If
                    If dtPOSKitEndDate Is Nothing Then
                        scCommand.Parameters.Add("@POSKitEndDate", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@POSKitEndDate", SqlDbType.DateTime).Value = dtPOSKitEndDate
                    End If
                    If blnPOSKitDateDependent Is Nothing Then
                        scCommand.Parameters.Add("@POSKitDateDependent", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@POSKitDateDependent", SqlDbType.Bit).Value = blnPOSKitDateDependent
                    End If
                    ' Precision and scale of the cost come from the value passed in, because none
                    ' are set on the parameter.
                    If decPOSKitCost Is Nothing Then
                        scCommand.Parameters.Add("@POSKitCost", SqlDbType.[Decimal]).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@POSKitCost", SqlDbType.[Decimal]).Value = decPOSKitCost
                    End If
                    If blnPOSKitAllowInterchange Is Nothing Then
                        scCommand.Parameters.Add("@POSKitAllowInterchange", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@POSKitAllowInterchange", SqlDbType.Bit).Value = blnPOSKitAllowInterchange
                    End If
                    If blnPOSKitIsActive Is Nothing Then
                        scCommand.Parameters.Add("@POSKitIsActive", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@POSKitIsActive", SqlDbType.Bit).Value = blnPOSKitIsActive
                    End If
                    If dtPOSKitCreated Is Nothing Then
                        scCommand.Parameters.Add("@POSKitCreated", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@POSKitCreated", SqlDbType.DateTime).Value = dtPOSKitCreated
                    End If
                    If dtPOSKitModified Is Nothing Then
                        scCommand.Parameters.Add("@POSKitModified", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@POSKitModified", SqlDbType.DateTime).Value = dtPOSKitModified
                    End If
                    ' The colour values are sent as fixed-length Char, sized from the string
                    ' passed in.
                    If strPosKitForeColor Is Nothing Then
                        scCommand.Parameters.Add("@PosKitForeColor", System.Data.SqlDbType.[Char]).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@PosKitForeColor", System.Data.SqlDbType.[Char]).Value = strPosKitForeColor
                    End If

                    If strPosKitBackColor Is Nothing Then
                        scCommand.Parameters.Add("@PosKitBackColor", System.Data.SqlDbType.[Char]).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@PosKitBackColor", System.Data.SqlDbType.[Char]).Value = strPosKitBackColor
                    End If
                    If intPosKitSortOrder Is Nothing Then
                        scCommand.Parameters.Add("@PosKitSortOrder", System.Data.SqlDbType.Int).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@PosKitSortOrder", System.Data.SqlDbType.Int).Value = intPosKitSortOrder
                    End If

                    ' Success is judged only by the absence of an exception; the returned row
                    ' count is not checked.
                    scCommand.ExecuteNonQuery()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                ' A thread abort is rethrown unchanged after logging, as in the Function overload.
                scope.Exception(ex)

                Throw
            Catch ex As Exception
                ' Other errors are logged and wrapped with the same message prefix as the Function
                ' overload, so the two overloads cannot be told apart by message.
                scope.Exception(ex)
                Throw New ApplicationException("clsDbPOSKit.Insert: Error inserting record to table " + """POSKit"": " + ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Inserts a single row in the database with a newly generated
    ''' primary key value, which is written back to the DataRow.
    ''' </summary>
    ''' <param name="scConnection"></param>
    ''' <param name="drRow">Database row with the POSKitID field.
    ''' </param>
    Friend Shared Sub InsertAutoKeys(ByVal scConnection As SqlConnection, ByVal drRow As clsDrPOSKit)
        ' Takes every column value from drRow and creates a fresh key, so any POSKitID already in
        ' the row is ignored for the insert.
        Using scope As New TraceObject
            Try
                ' This is the same fifteen-column INSERT used by both Insert overloads.
                Dim strSQL As String _
                    = ("INSERT INTO [POSKit] ([POSKitID], [ProductCode], [POSKitDescription], [POSKitAltDescription]" + _
                        ", [POSKitStartDate], [POSKitEndDate], [POSKitDateDependent], [POSKitCost], [POSKitAllowInterchange]" + _
                        ", [POSKitIsActive], [POSKitCreated], [POSKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder]) VALUES (@POSKitID" + _
                        ", @ProductCode, @POSKitDescription, @POSKitAltDescription, @POSKitStartDate, @POSKitEndDate" + _
                        ", @POSKitDateDependent, @POSKitCost, @POSKitAllowInterchange, @POSKitIsActive, @POSKitCreated, @POSKitModified, @PosKitForeColor, @PosKitBackColor, @PosKitSortOrder)")
                ' The new key is created before the command so that it can be written into the row
                ' once the insert has succeeded.
                Dim guidPOSKitID As System.Guid = System.Guid.NewGuid
                ' The command is disposed here; the connection stays open and belongs to the
                ' caller, and the 5-second timeout below applies as in the other routines.
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    '  Setup for performance 
                    scCommand.CommandTimeout = 5
                    scCommand.Parameters.Add("@POSKitID", SqlDbType.UniqueIdentifier).Value = guidPOSKitID
                    ' Row values are bound directly with no null checks, because a null field in a
                    ' DataRow already holds DBNull.Value, which stores SQL NULL. The field is
                    ' looked up by its column-name constant, so each name used must exist as a
                    ' column of drRow.
                    scCommand.Parameters.Add("@ProductCode", System.Data.SqlDbType.[VarChar]).Value = drRow.Item(FieldNameProductCode)
                    scCommand.Parameters.Add("@POSKitDescription", System.Data.SqlDbType.NVarChar).Value = drRow.Item(FieldNamePOSKitDescription)
                    scCommand.Parameters.Add("@POSKitAltDescription", System.Data.SqlDbType.NVarChar).Value = drRow.Item(FieldNamePOSKitAltDescription)
                    ' A row date is sent as SQL datetime, so it must be within that type's range
                    ' or execution fails.
                    scCommand.Parameters.Add("@POSKitStartDate", System.Data.SqlDbType.DateTime).Value = drRow.Item(FieldNamePOSKitStartDate)
                    scCommand.Parameters.Add("@POSKitEndDate", System.Data.SqlDbType.DateTime).Value = drRow.Item(FieldNamePOSKitEndDate)
                    scCommand.Parameters.Add("@POSKitDateDependent", System.Data.SqlDbType.Bit).Value = drRow.Item(FieldNamePOSKitDateDependent)
                    scCommand.Parameters.Add("@POSKitCost", System.Data.SqlDbType.[Decimal]).Value = drRow.Item(FieldNamePOSKitCost)
                    scCommand.Parameters.Add("@POSKitAllowInterchange", System.Data.SqlDbType.Bit).Value = drRow.Item(FieldNamePOSKitAllowInterchange)
                    scCommand.Parameters.Add("@POSKitIsActive", System.Data.SqlDbType.Bit).Value = drRow.Item(FieldNamePOSKitIsActive)
                    scCommand.Parameters.Add("@POSKitCreated", System.Data.SqlDbType.DateTime).Value = drRow.Item(FieldNamePOSKitCreated)
                    scCommand.Parameters.Add("@POSKitModified", System.Data.SqlDbType.DateTime).Value = drRow.Item(FieldNamePOSKitModified)
                    ' The colour fields are bound as Char with no Size, so the parameter length
                    ' follows the length of each row value.
                    scCommand.Parameters.Add("@PosKitForeColor", System.Data.SqlDbType.[Char]).Value = drRow.Item(FieldNamePosKitForeColor)
                    scCommand.Parameters.Add("@PosKitBackColor", System.Data.SqlDbType.[Char]).Value = drRow.Item(FieldNamePosKitBackColor)
                    scCommand.Parameters.Add("@PosKitSortOrder", System.Data.SqlDbType.Int).Value = drRow.Item(FieldNamePosKitSortOrder)
                    ' If this throws, the statement below is skipped, so drRow keeps its old
                    ' POSKitID and is not marked with a key that was never stored.
                    scCommand.ExecuteNonQuery()
                    ' The write-back happens only after a successful insert, so the row's POSKitID
                    ' now matches the stored row; this changes drRow in place, which the caller
                    ' may rely on to read the new key.
                    drRow.Item(FieldNamePOSKitID) = guidPOSKitID
                End Using
            Catch ex As System.Threading.ThreadAbortException
                ' A thread abort is logged and rethrown unchanged, leaving drRow untouched.
                scope.Exception(ex)

                Throw
            Catch ex As Exception
                ' Other failures are wrapped with an InsertAutoKeys prefix, so this routine's
                ' errors can be told apart from those of the Insert overloads.
                scope.Exception(ex)
                Throw New System.ApplicationException("clsDbPOSKit.InsertAutoKeys: Error inserting record to table " + """POSKit"": " + ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Inserts a single row in the database using the provided
    ''' DataRow as the source of the primary key value.
    ''' </summary>
    ''' <param name="scConnection"></param>
    ''' <param name="drRow">Database row with the POSKitID field.
    ''' </param>
    ''' <remarks>Assumes that the primary key value is fully provided. Does not assume the database will provide any values.</remarks>
    Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlConnection, ByVal drRow As clsDrPOSKit)
        ' Inserts drRow exactly as given, its key included, and neither creates a key nor writes
        ' anything back into the row.
        Using scope As New TraceObject
            Try
                ' This is the same INSERT text as the other three routines.
                Dim strSQL As String _
                    = ("INSERT INTO [POSKit] ([POSKitID], [ProductCode], [POSKitDescription], [POSKitAltDescription]" + _
                        ", [POSKitStartDate], [POSKitEndDate], [POSKitDateDependent], [POSKitCost], [POSKitAllowInterchange]" + _
                        ", [POSKitIsActive], [POSKitCreated], [POSKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder]) VALUES (@POSKitID" + _
                        ", @ProductCode, @POSKitDescription, @POSKitAltDescription, @POSKitStartDate, @POSKitEndDate" + _
                        ", @POSKitDateDependent, @POSKitCost, @POSKitAllowInterchange, @POSKitIsActive, @POSKitCreated, @POSKitModified, @PosKitForeColor, @PosKitBackColor, @PosKitSortOrder)")
                ' The command is disposed here and the connection is left open for the caller; the
                ' same 5-second limit applies.
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    ' Setup for performance
                    scCommand.CommandTimeout = 5
                    ' The key comes straight from the row, so the caller must have set POSKitID
                    ' first; a key that already exists makes the server reject the insert, and the
                    ' caller receives it as a wrapped exception.
                    scCommand.Parameters.Add("@POSKitID", System.Data.SqlDbType.UniqueIdentifier).Value = drRow.Item(FieldNamePOSKitID)
                    ' As in InsertAutoKeys, each field is sent as stored in the row, and a DBNull
                    ' field becomes SQL NULL.
                    scCommand.Parameters.Add("@ProductCode", System.Data.SqlDbType.[VarChar]).Value = drRow.Item(FieldNameProductCode)
                    scCommand.Parameters.Add("@POSKitDescription", System.Data.SqlDbType.NVarChar).Value = drRow.Item(FieldNamePOSKitDescription)
                    scCommand.Parameters.Add("@POSKitAltDescription", System.Data.SqlDbType.NVarChar).Value = drRow.Item(FieldNamePOSKitAltDescription)
                    scCommand.Parameters.Add("@POSKitStartDate", System.Data.SqlDbType.DateTime).Value = drRow.Item(FieldNamePOSKitStartDate)
                    scCommand.Parameters.Add("@POSKitEndDate", System.Data.SqlDbType.DateTime).Value = drRow.Item(FieldNamePOSKitEndDate)
                    scCommand.Parameters.Add("@POSKitDateDependent", System.Data.SqlDbType.Bit).Value = drRow.Item(FieldNamePOSKitDateDependent)
                    scCommand.Parameters.Add("@POSKitCost", System.Data.SqlDbType.[Decimal]).Value = drRow.Item(FieldNamePOSKitCost)
                    scCommand.Parameters.Add("@POSKitAllowInterchange", System.Data.SqlDbType.Bit).Value = drRow.Item(FieldNamePOSKitAllowInterchange)
                    scCommand.Parameters.Add("@POSKitIsActive", System.Data.SqlDbType.Bit).Value = drRow.Item(FieldNamePOSKitIsActive)
                    scCommand.Parameters.Add("@POSKitCreated", System.Data.SqlDbType.DateTime).Value = drRow.Item(FieldNamePOSKitCreated)
                    scCommand.Parameters.Add("@POSKitModified", System.Data.SqlDbType.DateTime).Value = drRow.Item(FieldNamePOSKitModified)
                    scCommand.Parameters.Add("@PosKitForeColor", System.Data.SqlDbType.[Char]).Value = drRow.Item(FieldNamePosKitForeColor)
                    scCommand.Parameters.Add("@PosKitBackColor", System.Data.SqlDbType.[Char]).Value = drRow.Item(FieldNamePosKitBackColor)
                    scCommand.Parameters.Add("@PosKitSortOrder", System.Data.SqlDbType.Int).Value = drRow.Item(FieldNamePosKitSortOrder)
                    ' Nothing is written back after the insert because drRow already holds the key
                    ' that was stored.
                    scCommand.ExecuteNonQuery()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                ' A thread abort is rethrown unchanged after logging.
                scope.Exception(ex)

                Throw
            Catch ex As Exception
                ' Other failures are logged and wrapped with the same message prefix as the Insert
                ' overloads, keeping the original exception as InnerException.
                scope.Exception(ex)
                Throw New System.ApplicationException("clsDbPOSKit.Insert: Error inserting record to table " + """POSKit"": " + ex.Message, ex)
            End Try
        End Using
    End Sub

End Class
