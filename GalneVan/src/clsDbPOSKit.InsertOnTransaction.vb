' Writes one record to the POSKit table over a connection and transaction that the caller
' supplies, in four variants that share the same fifteen-column INSERT text, a five-second command
' timeout and the same failure handling. The two Insert overloads take each column as its own
' argument: one makes the key itself and returns it, the other stores a key the caller passes in.
' InsertAutoKeys and InsertManualKeys read every value from a clsDrPOSKit row through the
' column-name constants. Only InsertAutoKeys makes a new key and then writes it back into the row.
' None of them commits or rolls back, so the transaction's outcome stays with the caller.
Option Explicit On
Option Strict On

Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPOSKit

    ''' <summary>
    ''' Column names, used as keys into clsDrPOSKit rows by InsertAutoKeys and InsertManualKeys;
    ''' each matches the bracketed column of the same name in the INSERT text, so renaming one
    ''' without the other breaks that pairing.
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
    ''' <summary>
    ''' Created and Modified are stored exactly as supplied; no method here stamps the current time
    ''' into them.
    ''' </summary>
    Public Const FieldNamePOSKitCreated As String = "POSKitCreated"
    Public Const FieldNamePOSKitModified As String = "POSKitModified"

    ''' <summary>
    ''' Generates the new record's key itself, binds each argument, runs the insert and returns that
    ''' key. A String argument that is Nothing, or a Nullable without a value, is stored as SQL
    ''' NULL.
    ''' </summary>
    Friend Overloads Shared Function Insert( _
     ByVal scConnection As SqlClient.SqlConnection, _
     ByVal stTransaction As SqlClient.SqlTransaction, _
     ByVal strProductCode As String, _
     ByVal strPOSKitDescription As String, _
     ByVal strPOSKitAltDescription As String, _
     ByVal dtPOSKitStartDate As Date?, _
     ByVal dtPOSKitEndDate As Date?, _
     ByVal blnPOSKitDateDependent As Boolean?, _
     ByVal decPOSKitCost As Decimal?, _
     ByVal blnPOSKitAllowInterchange As Boolean?, _
     ByVal blnPOSKitIsActive As Boolean?, _
     ByVal dtPOSKitCreated As Date?, _
     ByVal dtPOSKitModified As Date?, _
     ByVal strPosKitForeColor As String, _
     ByVal strPosKitBackColor As String, _
     ByVal intPosKitSortOrder As Integer?) As Guid
        ' The Using spans the whole body, so the trace object is disposed after the catch blocks
        ' have reported an exception, and also on a normal return.
        Using LO_Performance As New TraceObject()
            Try
                Dim strSQL As String
                Dim guidPOSKitID As Guid

                ' Fifteen columns and fifteen placeholders, listed in the same order. A new column
                ' has to be added to this text, to the same text in the other three methods, and
                ' as a parameter in each method; a placeholder with no matching parameter fails
                ' when the command runs.
                strSQL = "INSERT INTO [POSKit] " & _
                        "([POSKitID], [ProductCode], [POSKitDescription], [POSKitAltDescription], [POSKitStartDate], [POSKitEndDate], [POSKitDateDependent], [POSKitCost], [POSKitAllowInterchange], " & _
                        "[POSKitIsActive], [POSKitCreated], [POSKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder]) " & _
                    "VALUES (@POSKitID, @ProductCode, @POSKitDescription, @POSKitAltDescription, @POSKitStartDate, @POSKitEndDate, @POSKitDateDependent, @POSKitCost, @POSKitAllowInterchange, " & _
                        "@POSKitIsActive, @POSKitCreated, @POSKitModified, @PosKitForeColor, @PosKitBackColor, @PosKitSortOrder)"

                ' The key is made on the client before the command runs, so it is known without
                ' reading anything back from the server.
                guidPOSKitID = Guid.NewGuid()

                ' Create Instance of Command Object
                Using myCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    ' Five seconds; if the server has not finished by then, SqlClient throws, and
                    ' the general catch below wraps the exception.
                    myCommand.CommandTimeout = 5

                    ' Add Parameters
                    myCommand.Parameters.Add("@POSKitID", SqlDbType.UniqueIdentifier).Value = guidPOSKitID

                    ' Only Nothing becomes NULL; any other string, a zero-length one included, is
                    ' sent as it is.
                    If (strProductCode Is Nothing) Then
                        myCommand.Parameters.Add("@ProductCode", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        myCommand.Parameters.Add("@ProductCode", SqlDbType.VarChar).Value = strProductCode
                    End If

                    If (strPOSKitDescription Is Nothing) Then
                        myCommand.Parameters.Add("@POSKitDescription", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        myCommand.Parameters.Add("@POSKitDescription", SqlDbType.NVarChar).Value = strPOSKitDescription
                    End If

                    If (strPOSKitAltDescription Is Nothing) Then
                        myCommand.Parameters.Add("@POSKitAltDescription", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        myCommand.Parameters.Add("@POSKitAltDescription", SqlDbType.NVarChar).Value = strPOSKitAltDescription
                    End If

                    ' HasValue = False maps to DBNull. Otherwise the Nullable is boxed as the
                    ' plain Date it holds, so the parameter receives an ordinary DateTime.
                    If (dtPOSKitStartDate.HasValue = False) Then
                        myCommand.Parameters.Add("@POSKitStartDate", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        myCommand.Parameters.Add("@POSKitStartDate", SqlDbType.DateTime).Value = dtPOSKitStartDate
                    End If

                    If (dtPOSKitEndDate.HasValue = False) Then
                        myCommand.Parameters.Add("@POSKitEndDate", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        myCommand.Parameters.Add("@POSKitEndDate", SqlDbType.DateTime).Value = dtPOSKitEndDate
                    End If

                    ' The three Bit flags follow the same rule: no value gives NULL, True or False
                    ' gives 1 or 0.
                    If (blnPOSKitDateDependent.HasValue = False) Then
                        myCommand.Parameters.Add("@POSKitDateDependent", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        myCommand.Parameters.Add("@POSKitDateDependent", SqlDbType.Bit).Value = blnPOSKitDateDependent
                    End If

                    ' Cost is sent as a Decimal parameter; a missing value becomes NULL rather
                    ' than zero.
                    If (decPOSKitCost.HasValue = False) Then
                        myCommand.Parameters.Add("@POSKitCost", SqlDbType.Decimal).Value = DBNull.Value
                    Else
                        myCommand.Parameters.Add("@POSKitCost", SqlDbType.Decimal).Value = decPOSKitCost
                    End If

                    If (blnPOSKitAllowInterchange.HasValue = False) Then
                        myCommand.Parameters.Add("@POSKitAllowInterchange", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        myCommand.Parameters.Add("@POSKitAllowInterchange", SqlDbType.Bit).Value = blnPOSKitAllowInterchange
                    End If

                    If (blnPOSKitIsActive.HasValue = False) Then
                        myCommand.Parameters.Add("@POSKitIsActive", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        myCommand.Parameters.Add("@POSKitIsActive", SqlDbType.Bit).Value = blnPOSKitIsActive
                    End If

                    ' A caller that leaves Created or Modified empty gets NULL in those columns,
                    ' not a timestamp.
                    If (dtPOSKitCreated.HasValue = False) Then
                        myCommand.Parameters.Add("@POSKitCreated", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        myCommand.Parameters.Add("@POSKitCreated", SqlDbType.DateTime).Value = dtPOSKitCreated
                    End If

                    If (dtPOSKitModified.HasValue = False) Then
                        myCommand.Parameters.Add("@POSKitModified", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        myCommand.Parameters.Add("@POSKitModified", SqlDbType.DateTime).Value = dtPOSKitModified
                    End If

                    ' The two colour strings go as fixed-length Char parameters, with Nothing
                    ' giving NULL just as for the other strings.
                    If (strPosKitForeColor Is Nothing) Then
                        myCommand.Parameters.Add("@PosKitForeColor", SqlDbType.Char).Value = DBNull.Value
                    Else
                        myCommand.Parameters.Add("@PosKitForeColor", SqlDbType.Char).Value = strPosKitForeColor
                    End If

                    If (strPosKitBackColor Is Nothing) Then
                        myCommand.Parameters.Add("@PosKitBackColor", SqlDbType.Char).Value = DBNull.Value
                    Else
                        myCommand.Parameters.Add("@PosKitBackColor", SqlDbType.Char).Value = strPosKitBackColor
                    End If

                    ' Without a value, sort order is stored as NULL and no default ordering number
                    ' is applied here.
                    If (intPosKitSortOrder.HasValue = False) Then
                        myCommand.Parameters.Add("@PosKitSortOrder", SqlDbType.Int).Value = DBNull.Value
                    Else
                        myCommand.Parameters.Add("@PosKitSortOrder", SqlDbType.Int).Value = intPosKitSortOrder
                    End If
                    ' Runs inside the caller's transaction, and the affected-row count is
                    ' discarded. A duplicate key, a constraint violation or the timeout is raised
                    ' here as an exception.
                    myCommand.ExecuteNonQuery()
                End Using
                ' Reached only after ExecuteNonQuery returns, so a key is never handed back for an
                ' insert that failed.
                Return guidPOSKitID
            Catch exp As System.Threading.ThreadAbortException
                LO_Performance.Exception(exp)
                Throw
            Catch exp As Exception
                ' Every other failure is reported to the trace object first, then wrapped.
                LO_Performance.Exception(exp)
                ' The wrapper keeps the original as InnerException. For a timeout, the message
                ' reads "clsDbPOSKit.Insert: Error inserting record to table "POSKit": " followed
                ' by the SqlClient timeout text, so callers looking for SqlException must look at
                ' InnerException.
                Throw New System.ApplicationException("clsDbPOSKit.Insert: Error inserting record to table ""POSKit"": " + exp.Message, exp)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Same as the overload above, except that the caller chooses the key and nothing is returned.
    ''' A key already in the table makes the insert fail, and the failure reaches the caller as the
    ''' wrapped ApplicationException.
    ''' </summary>
    Friend Overloads Shared Sub Insert( _
     ByVal scConnection As SqlClient.SqlConnection, _
     ByVal stTransaction As SqlClient.SqlTransaction, _
     ByVal guidPOSKitID As Guid, _
     ByVal strProductCode As String, _
     ByVal strPOSKitDescription As String, _
     ByVal strPOSKitAltDescription As String, _
     ByVal dtPOSKitStartDate As Date?, _
     ByVal dtPOSKitEndDate As Date?, _
     ByVal blnPOSKitDateDependent As Boolean?, _
     ByVal decPOSKitCost As Decimal?, _
     ByVal blnPOSKitAllowInterchange As Boolean?, _
     ByVal blnPOSKitIsActive As Boolean?, _
     ByVal dtPOSKitCreated As Date?, _
     ByVal dtPOSKitModified As Date?, _
     ByVal strPosKitForeColor As String, _
     ByVal strPosKitBackColor As String, _
     ByVal intPosKitSortOrder As Integer?)
        ' Disposed after either catch block has run, as in the overload above.
        Using LO_Performance As New TraceObject()
            Try
                Dim strSQL As String

                ' Must stay identical in columns and order to the other three INSERT texts.
                strSQL = "INSERT INTO [POSKit] " & _
                        "([POSKitID], [ProductCode], [POSKitDescription], [POSKitAltDescription], [POSKitStartDate], [POSKitEndDate], [POSKitDateDependent], [POSKitCost], [POSKitAllowInterchange], " & _
                        "[POSKitIsActive], [POSKitCreated], [POSKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder]) " & _
                    "VALUES (@POSKitID, @ProductCode, @POSKitDescription, @POSKitAltDescription, @POSKitStartDate, @POSKitEndDate, @POSKitDateDependent, @POSKitCost, @POSKitAllowInterchange, " & _
                        "@POSKitIsActive, @POSKitCreated, @POSKitModified, @PosKitForeColor, @PosKitBackColor, @PosKitSortOrder)"

                ' Create Instance of Command Object
                Using myCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    ' Same five-second limit; a timeout ends up in the general catch.
                    myCommand.CommandTimeout = 5

                    ' Add Parameters
                    myCommand.Parameters.Add("@POSKitID", SqlDbType.UniqueIdentifier).Value = guidPOSKitID

                    ' As before, only Nothing maps to NULL for the string arguments.
                    If (strProductCode Is Nothing) Then
                        myCommand.Parameters.Add("@ProductCode", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        myCommand.Parameters.Add("@ProductCode", SqlDbType.VarChar).Value = strProductCode
                    End If

                    If (strPOSKitDescription Is Nothing) Then
                        myCommand.Parameters.Add("@POSKitDescription", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        myCommand.Parameters.Add("@POSKitDescription", SqlDbType.NVarChar).Value = strPOSKitDescription
                    End If

                    If (strPOSKitAltDescription Is Nothing) Then
                        myCommand.Parameters.Add("@POSKitAltDescription", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        myCommand.Parameters.Add("@POSKitAltDescription", SqlDbType.NVarChar).Value = strPOSKitAltDescription
                    End If

                    ' Dates, flags, cost and sort order all follow the HasValue rule: no value
                    ' gives DBNull, otherwise the held value is bound.
                    If (dtPOSKitStartDate.HasValue = False) Then
                        myCommand.Parameters.Add("@POSKitStartDate", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        myCommand.Parameters.Add("@POSKitStartDate", SqlDbType.DateTime).Value = dtPOSKitStartDate
                    End If

                    If (dtPOSKitEndDate.HasValue = False) Then
                        myCommand.Parameters.Add("@POSKitEndDate", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        myCommand.Parameters.Add("@POSKitEndDate", SqlDbType.DateTime).Value = dtPOSKitEndDate
                    End If

                    If (blnPOSKitDateDependent.HasValue = False) Then
                        myCommand.Parameters.Add("@POSKitDateDependent", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        myCommand.Parameters.Add("@POSKitDateDependent", SqlDbType.Bit).Value = blnPOSKitDateDependent
                    End If

                    If (decPOSKitCost.HasValue = False) Then
                        myCommand.Parameters.Add("@POSKitCost", SqlDbType.Decimal).Value = DBNull.Value
                    Else
                        myCommand.Parameters.Add("@POSKitCost", SqlDbType.Decimal).Value = decPOSKitCost
                    End If

                    If (blnPOSKitAllowInterchange.HasValue = False) Then
                        myCommand.Parameters.Add("@POSKitAllowInterchange", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        myCommand.Parameters.Add("@POSKitAllowInterchange", SqlDbType.Bit).Value = blnPOSKitAllowInterchange
                    End If

                    If (blnPOSKitIsActive.HasValue = False) Then
                        myCommand.Parameters.Add("@POSKitIsActive", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        myCommand.Parameters.Add("@POSKitIsActive", SqlDbType.Bit).Value = blnPOSKitIsActive
                    End If

                    ' Created and Modified are not filled in automatically here either.
                    If (dtPOSKitCreated.HasValue = False) Then
                        myCommand.Parameters.Add("@POSKitCreated", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        myCommand.Parameters.Add("@POSKitCreated", SqlDbType.DateTime).Value = dtPOSKitCreated
                    End If

                    If (dtPOSKitModified.HasValue = False) Then
                        myCommand.Parameters.Add("@POSKitModified", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        myCommand.Parameters.Add("@POSKitModified", SqlDbType.DateTime).Value = dtPOSKitModified
                    End If

                    ' Fore and back colours are bound as Char; Nothing gives NULL.
                    If (strPosKitForeColor Is Nothing) Then
                        myCommand.Parameters.Add("@PosKitForeColor", SqlDbType.Char).Value = DBNull.Value
                    Else
                        myCommand.Parameters.Add("@PosKitForeColor", SqlDbType.Char).Value = strPosKitForeColor
                    End If

                    If (strPosKitBackColor Is Nothing) Then
                        myCommand.Parameters.Add("@PosKitBackColor", SqlDbType.Char).Value = DBNull.Value
                    Else
                        myCommand.Parameters.Add("@PosKitBackColor", SqlDbType.Char).Value = strPosKitBackColor
                    End If

                    If (intPosKitSortOrder.HasValue = False) Then
                        myCommand.Parameters.Add("@PosKitSortOrder", SqlDbType.Int).Value = DBNull.Value
                    Else
                        myCommand.Parameters.Add("@PosKitSortOrder", SqlDbType.Int).Value = intPosKitSortOrder
                    End If
                    ' The caller's key goes straight into the insert, so a repeated call with the
                    ' same key fails on the second run.
                    myCommand.ExecuteNonQuery()
                End Using
            Catch exp As System.Threading.ThreadAbortException
                ' A thread abort is reported, then rethrown without wrapping.
                LO_Performance.Exception(exp)
                Throw
            Catch exp As Exception
                LO_Performance.Exception(exp)
                ' Same wrapping as in the overload above, including the "clsDbPOSKit.Insert"
                ' prefix.
                Throw New System.ApplicationException("clsDbPOSKit.Insert: Error inserting record to table ""POSKit"": " + exp.Message, exp)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Makes a new key, inserts the values held in drRow, and only after the insert succeeds writes
    ''' the key into the row's POSKitID column. If the insert fails, the row keeps whatever ID it
    ''' had before.
    ''' </summary>
    Friend Overloads Shared Sub InsertAutoKeys( _
     ByVal scConnection As SqlClient.SqlConnection, _
     ByVal stTransaction As SqlClient.SqlTransaction, _
     ByVal drRow As clsDbPOSKit.clsDrPOSKit)
        ' Disposed after reporting, on both the success and the failure path.
        Using LO_Performance As New TraceObject()
            Try
                Dim strSQL As String
                Dim guidPOSKitID As Guid

                ' Same column list and order as the other three INSERT texts.
                strSQL = "INSERT INTO [POSKit] " & _
                        "([POSKitID], [ProductCode], [POSKitDescription], [POSKitAltDescription], [POSKitStartDate], [POSKitEndDate], [POSKitDateDependent], [POSKitCost], [POSKitAllowInterchange], " & _
                        "[POSKitIsActive], [POSKitCreated], [POSKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder]) " & _
                    "VALUES (@POSKitID, @ProductCode, @POSKitDescription, @POSKitAltDescription, @POSKitStartDate, @POSKitEndDate, @POSKitDateDependent, @POSKitCost, @POSKitAllowInterchange, " & _
                        "@POSKitIsActive, @POSKitCreated, @POSKitModified, @PosKitForeColor, @PosKitBackColor, @PosKitSortOrder)"

                ' A fresh key is always made here; any POSKitID already in the row is ignored and
                ' then overwritten.
                guidPOSKitID = Guid.NewGuid()

                ' Create Instance of Command Object
                Using myCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    ' Five-second timeout, as in the other methods.
                    myCommand.CommandTimeout = 5

                    ' Add Parameters
                    myCommand.Parameters.Add("@POSKitID", SqlDbType.UniqueIdentifier).Value = guidPOSKitID
                    ' Each value is bound exactly as the row's indexer returns it. Unlike Insert,
                    ' there is no step that turns Nothing into DBNull, so an absent value has to
                    ' be held in the row as DBNull.
                    myCommand.Parameters.Add("@ProductCode", SqlDbType.VarChar).Value = drRow(FieldNameProductCode)
                    myCommand.Parameters.Add("@POSKitDescription", SqlDbType.NVarChar).Value = drRow(FieldNamePOSKitDescription)
                    myCommand.Parameters.Add("@POSKitAltDescription", SqlDbType.NVarChar).Value = drRow(FieldNamePOSKitAltDescription)
                    ' Dates, flags and cost come from the row by the same constants; each
                    ' SqlDbType has to fit the kind of value the row holds for that column.
                    myCommand.Parameters.Add("@POSKitStartDate", SqlDbType.DateTime).Value = drRow(FieldNamePOSKitStartDate)
                    myCommand.Parameters.Add("@POSKitEndDate", SqlDbType.DateTime).Value = drRow(FieldNamePOSKitEndDate)
                    myCommand.Parameters.Add("@POSKitDateDependent", SqlDbType.Bit).Value = drRow(FieldNamePOSKitDateDependent)
                    myCommand.Parameters.Add("@POSKitCost", SqlDbType.Decimal).Value = drRow(FieldNamePOSKitCost)
                    myCommand.Parameters.Add("@POSKitAllowInterchange", SqlDbType.Bit).Value = drRow(FieldNamePOSKitAllowInterchange)
                    myCommand.Parameters.Add("@POSKitIsActive", SqlDbType.Bit).Value = drRow(FieldNamePOSKitIsActive)
                    myCommand.Parameters.Add("@POSKitCreated", SqlDbType.DateTime).Value = drRow(FieldNamePOSKitCreated)
                    myCommand.Parameters.Add("@POSKitModified", SqlDbType.DateTime).Value = drRow(FieldNamePOSKitModified)
                    ' The colour and sort-order values come from the row under the constants
                    ' FieldNamePosKitForeColor, FieldNamePosKitBackColor and
                    ' FieldNamePosKitSortOrder.
                    myCommand.Parameters.Add("@PosKitForeColor", SqlDbType.Char).Value = drRow(FieldNamePosKitForeColor)
                    myCommand.Parameters.Add("@PosKitBackColor", SqlDbType.Char).Value = drRow(FieldNamePosKitBackColor)
                    myCommand.Parameters.Add("@PosKitSortOrder", SqlDbType.Int).Value = drRow(FieldNamePosKitSortOrder)
                    ' Runs inside the caller's transaction; if it throws, the write-back below is
                    ' skipped.
                    myCommand.ExecuteNonQuery()

                    ' Written after a successful insert. If the caller later rolls the transaction
                    ' back, the row still holds this key although no such record is stored.
                    drRow(FieldNamePOSKitID) = guidPOSKitID
                End Using
            Catch exp As System.Threading.ThreadAbortException
                ' A thread abort is reported and rethrown as it is.
                LO_Performance.Exception(exp)
                Throw
            Catch exp As Exception
                LO_Performance.Exception(exp)
                ' Other failures are wrapped with the "clsDbPOSKit.InsertAutoKeys" prefix, and the
                ' original is kept as InnerException.
                Throw New System.ApplicationException("clsDbPOSKit.InsertAutoKeys: Error inserting record to table ""POSKit"": " + exp.Message, exp)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Inserts drRow using the POSKitID the row already holds and leaves the row unchanged. A key
    ''' already in the table makes the insert fail.
    ''' </summary>
    Friend Overloads Shared Sub InsertManualKeys( _
     ByVal scConnection As SqlClient.SqlConnection, _
     ByVal stTransaction As SqlClient.SqlTransaction, _
     ByVal drRow As clsDbPOSKit.clsDrPOSKit)
        ' Disposed after reporting, as in the other methods.
        Using LO_Performance As New TraceObject()
            Try
                Dim strSQL As String

                ' Same fifteen columns in the same order as the other statements.
                strSQL = "INSERT INTO [POSKit] " & _
                        "([POSKitID], [ProductCode], [POSKitDescription], [POSKitAltDescription], [POSKitStartDate], [POSKitEndDate], [POSKitDateDependent], [POSKitCost], [POSKitAllowInterchange], " & _
                        "[POSKitIsActive], [POSKitCreated], [POSKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder]) " & _
                    "VALUES (@POSKitID, @ProductCode, @POSKitDescription, @POSKitAltDescription, @POSKitStartDate, @POSKitEndDate, @POSKitDateDependent, @POSKitCost, @POSKitAllowInterchange, " & _
                        "@POSKitIsActive, @POSKitCreated, @POSKitModified, @PosKitForeColor, @PosKitBackColor, @PosKitSortOrder)"

                ' Create Instance of Command Object
                Using myCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    ' Five-second limit; a timeout is wrapped by the general catch.
                    myCommand.CommandTimeout = 5

                    ' Add Parameters
                    myCommand.Parameters.Add("@POSKitID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePOSKitID)
                    ' As in InsertAutoKeys, each row value is bound as returned, with no
                    ' conversion from Nothing to DBNull; the key above also comes from the row, so
                    ' it has to be set before this call.
                    myCommand.Parameters.Add("@ProductCode", SqlDbType.VarChar).Value = drRow(FieldNameProductCode)
                    myCommand.Parameters.Add("@POSKitDescription", SqlDbType.NVarChar).Value = drRow(FieldNamePOSKitDescription)
                    myCommand.Parameters.Add("@POSKitAltDescription", SqlDbType.NVarChar).Value = drRow(FieldNamePOSKitAltDescription)
                    myCommand.Parameters.Add("@POSKitStartDate", SqlDbType.DateTime).Value = drRow(FieldNamePOSKitStartDate)
                    myCommand.Parameters.Add("@POSKitEndDate", SqlDbType.DateTime).Value = drRow(FieldNamePOSKitEndDate)
                    myCommand.Parameters.Add("@POSKitDateDependent", SqlDbType.Bit).Value = drRow(FieldNamePOSKitDateDependent)
                    myCommand.Parameters.Add("@POSKitCost", SqlDbType.Decimal).Value = drRow(FieldNamePOSKitCost)
                    myCommand.Parameters.Add("@POSKitAllowInterchange", SqlDbType.Bit).Value = drRow(FieldNamePOSKitAllowInterchange)
                    myCommand.Parameters.Add("@POSKitIsActive", SqlDbType.Bit).Value = drRow(FieldNamePOSKitIsActive)
                    myCommand.Parameters.Add("@POSKitCreated", SqlDbType.DateTime).Value = drRow(FieldNamePOSKitCreated)
                    myCommand.Parameters.Add("@POSKitModified", SqlDbType.DateTime).Value = drRow(FieldNamePOSKitModified)
                    myCommand.Parameters.Add("@PosKitForeColor", SqlDbType.Char).Value = drRow(FieldNamePosKitForeColor)
                    myCommand.Parameters.Add("@PosKitBackColor", SqlDbType.Char).Value = drRow(FieldNamePosKitBackColor)
                    myCommand.Parameters.Add("@PosKitSortOrder", SqlDbType.Int).Value = drRow(FieldNamePosKitSortOrder)
                    ' A duplicate or missing key is reported here, inside the caller's
                    ' transaction.
                    myCommand.ExecuteNonQuery()
                End Using
            Catch exp As System.Threading.ThreadAbortException
                ' A thread abort is reported and rethrown unwrapped.
                LO_Performance.Exception(exp)
                Throw
            Catch exp As Exception
                LO_Performance.Exception(exp)
                ' This wrapper uses the "clsDbPOSKit.Insert" prefix, so its message text alone
                ' does not show which of the two Insert-named paths failed; the inner exception
                ' holds the detail.
                Throw New System.ApplicationException("clsDbPOSKit.Insert: Error inserting record to table ""POSKit"": " + exp.Message, exp)
            End Try
        End Using
    End Sub

End Class
