' Updates and reads rows of the DISCOUNTTYPE table with parameterized SQL through SqlClient. The
' Update overloads come in three groups: one opens its own connection from g_strConnectionString,
' one runs on a caller's open connection, and one also enlists in a caller's SqlTransaction. Each
' group takes explicit column values, a clsDrDISCOUNTTYPE row, or an ID plus SqlParameters whose
' names become column names. The GetDataRow functions fill a clsDtDISCOUNTTYPE and return its
' first row, or Nothing when the query finds none. Every method runs inside a TraceObject, hands
' any exception to it, rethrows ThreadAbortException as is and wraps all others in
' ApplicationException.
Option Strict Off
Option Explicit On

Imports System.Data
Imports System.Data.SqlClient
Imports System.Collections.Generic

Partial Public NotInheritable Class clsDbDISCOUNTTYPE

#Region "Public Constants"

#End Region

#Region "Update Methods"

    'Update methods
    Friend Shared Sub Update(ByVal lngfldDiscountTypeID As Long, _
                             ByVal strfldDiscountTypeDescription As String, _
                             ByVal blnfldDiscountTypeActive As Boolean, _
                             ByVal decfldDiscountTypePercentage As Nullable(Of Decimal))

        ' The TraceObject lives for the whole call, and the Using disposes it on both the normal
        ' and the exception path.
        Using objPerformance As New GalneVan.modPerformance.TraceObject()

            Try
                ' All three non-key columns are overwritten together. A value that should stay the
                ' same must be passed in again. If no row has this ID the statement affects zero
                ' rows, and no error is raised.
                Dim strSQL As String = "UPDATE [DISCOUNTTYPE] SET " _
                                        & "[fldDiscountTypeDescription] = @fldDiscountTypeDescription, " _
                                        & "[fldDiscountTypeActive] = @fldDiscountTypeActive, " _
                                        & "[fldDiscountTypePercentage] = @fldDiscountTypePercentage " _
                                        & "WHERE [fldDiscountTypeID] = @fldDiscountTypeID"

                ' This overload owns its connection. The Using disposes it even when
                ' ExecuteNonQuery throws, so the explicit Close below only runs on the success
                ' path.
                Using scConnection As New SqlConnection(g_strConnectionString)

                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        ' The timeout is five seconds. A slower statement raises a SqlException,
                        ' which the general catch below wraps.
                        scCommand.CommandTimeout = 5

                        scCommand.Parameters.Add("@fldDiscountTypeID", SqlDbType.BigInt).Value = lngfldDiscountTypeID
                        scCommand.Parameters.Add("@fldDiscountTypeDescription", SqlDbType.VarChar).Value = strfldDiscountTypeDescription
                        scCommand.Parameters.Add("@fldDiscountTypeActive", SqlDbType.Bit).Value = blnfldDiscountTypeActive
                        ' Only the percentage goes through a null check. An empty Nullable is sent
                        ' as DBNull, so the column becomes NULL, while 12.5D is sent as the Money
                        ' value 12.5. The other arguments are assigned as given.
                        If decfldDiscountTypePercentage Is Nothing Then
                            scCommand.Parameters.Add("@fldDiscountTypePercentage", SqlDbType.Money).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@fldDiscountTypePercentage", SqlDbType.Money).Value = decfldDiscountTypePercentage
                        End If


                        ' The count of affected rows is discarded, so callers cannot tell an
                        ' updated row from a missing ID.
                        scCommand.ExecuteNonQuery()

                    End Using
                    scConnection.Close()

                End Using

            Catch ex As System.Threading.ThreadAbortException
                ' The abort exception is passed to the trace object and then rethrown with its
                ' type and stack intact, so it is not turned into an ApplicationException.
                objPerformance.Exception(ex)
                Throw
            Catch ex As Exception
                objPerformance.Exception(ex)
                ' Any other failure becomes an ApplicationException whose message is the fixed
                ' prefix plus the original message. The original is kept as InnerException for
                ' callers that need the SqlException details.
                Throw New ApplicationException("clsDbDISCOUNTTYPE.Update: Error updating record in table ""DISCOUNTTYPE"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Same statement as the value overload, but the four values are read from the typed row by
    ''' column name. A DBNull already stored in the row is sent unchanged, so no Nullable
    ''' translation is needed here.
    ''' </summary>
    Friend Shared Sub Update(ByVal drRow As clsDrDISCOUNTTYPE)

        Using objPerformance As New GalneVan.modPerformance.TraceObject()

            Try
                Dim strSQL As String = "UPDATE [DISCOUNTTYPE] SET " _
                                        & "[fldDiscountTypeDescription] = @fldDiscountTypeDescription, " _
                                        & "[fldDiscountTypeActive] = @fldDiscountTypeActive, " _
                                        & "[fldDiscountTypePercentage] = @fldDiscountTypePercentage " _
                                        & "WHERE [fldDiscountTypeID] = @fldDiscountTypeID"

                Using scConnection As New SqlConnection(g_strConnectionString)

                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 5

                        ' The key comes from the row's own ID column, so the row that is written
                        ' is the one whose ID the DataRow currently holds.
                        scCommand.Parameters.Add("@fldDiscountTypeID", SqlDbType.BigInt).Value = drRow(FieldNamefldDiscountTypeID)
                        scCommand.Parameters.Add("@fldDiscountTypeDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldDiscountTypeDescription)
                        scCommand.Parameters.Add("@fldDiscountTypeActive", SqlDbType.Bit).Value = drRow(FieldNamefldDiscountTypeActive)
                        scCommand.Parameters.Add("@fldDiscountTypePercentage", SqlDbType.Money).Value = drRow(FieldNamefldDiscountTypePercentage)

                        scCommand.ExecuteNonQuery()

                    End Using
                    scConnection.Close()

                End Using

            Catch ex As System.Threading.ThreadAbortException
                objPerformance.Exception(ex)
                Throw
            Catch ex As Exception
                objPerformance.Exception(ex)
                Throw New ApplicationException("clsDbDISCOUNTTYPE.Update: Error updating record in table ""DISCOUNTTYPE"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Updates only the columns the caller names. Each SqlParameter's name, minus its leading @, is
    ''' used as the column name, and its value is bound to that same name.
    ''' </summary>
    Friend Shared Sub Update(ByVal lngfldDiscountTypeID As Long, _
                             ByVal ParamArray aspParams() As SqlParameter)

        Using objPerformance As New GalneVan.modPerformance.TraceObject()

            Try
                Dim astrFieldAssignments As New List(Of String)

                ' With no parameters the SET list stays empty and the server rejects the
                ' statement. That rejection surfaces as the wrapped ApplicationException below.
                For Each spParam In aspParams

                    ' This check throws inside the Try, so the general catch wraps it a second
                    ' time. The caller sees "clsDbDISCOUNTTYPE.Update: Error updating record ...:
                    ' Parameter name missing leading '@'...".
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' For example, a parameter named @fldDiscountTypeActive yields
                    ' "[fldDiscountTypeActive] = @fldDiscountTypeActive". TrimStart removes every
                    ' leading @, so "@@x" maps to column [x].
                    astrFieldAssignments.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
                Next

                ' Two parameters, such as @fldDiscountTypeDescription and @fldDiscountTypeActive,
                ' produce "SET [fldDiscountTypeDescription] = @fldDiscountTypeDescription,
                ' [fldDiscountTypeActive] = @fldDiscountTypeActive WHERE [fldDiscountTypeID] =
                ' @fldDiscountTypeID".
                Dim strSQL As String = "UPDATE [DISCOUNTTYPE] SET " & String.Join(", ", astrFieldAssignments.ToArray()) & " " _
                                       & "WHERE [fldDiscountTypeID] = @fldDiscountTypeID"

                Using scConnection As New SqlConnection(g_strConnectionString)

                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 5

                        ' The key parameter is always added here, so the caller's array must not
                        ' also contain a parameter named @fldDiscountTypeID.
                        scCommand.Parameters.Add("@fldDiscountTypeID", SqlDbType.BigInt).Value = lngfldDiscountTypeID
                        ' AddRange places the caller's SqlParameter objects in this command's
                        ' collection. ADO.NET lets a parameter belong to only one collection, so
                        ' passing the same instances to a second call raises an error, which
                        ' surfaces wrapped.
                        scCommand.Parameters.AddRange(aspParams)

                        scCommand.ExecuteNonQuery()

                    End Using
                    scConnection.Close()

                End Using

            Catch ex As System.Threading.ThreadAbortException
                objPerformance.Exception(ex)
                Throw
            Catch ex As Exception
                objPerformance.Exception(ex)
                Throw New ApplicationException("clsDbDISCOUNTTYPE.Update: Error updating record in table ""DISCOUNTTYPE"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

    'Update methods
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, _
                             ByVal lngfldDiscountTypeID As Long, _
                             ByVal strfldDiscountTypeDescription As String, _
                             ByVal blnfldDiscountTypeActive As Boolean, _
                             ByVal decfldDiscountTypePercentage As Nullable(Of Decimal))

        ' Runs on a connection the caller supplies and owns. The connection must already be open,
        ' because ExecuteNonQuery fails on a closed one. This method neither opens nor closes it.
        Using objPerformance As New GalneVan.modPerformance.TraceObject()

            Try
                Dim strSQL As String = "UPDATE [DISCOUNTTYPE] SET " _
                                        & "[fldDiscountTypeDescription] = @fldDiscountTypeDescription, " _
                                        & "[fldDiscountTypeActive] = @fldDiscountTypeActive, " _
                                        & "[fldDiscountTypePercentage] = @fldDiscountTypePercentage " _
                                        & "WHERE [fldDiscountTypeID] = @fldDiscountTypeID"

                ' Only the command is disposed here. The caller's connection stays open for
                ' further work after the update.
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5

                    scCommand.Parameters.Add("@fldDiscountTypeID", SqlDbType.BigInt).Value = lngfldDiscountTypeID
                    scCommand.Parameters.Add("@fldDiscountTypeDescription", SqlDbType.VarChar).Value = strfldDiscountTypeDescription
                    scCommand.Parameters.Add("@fldDiscountTypeActive", SqlDbType.Bit).Value = blnfldDiscountTypeActive
                    ' An empty percentage is sent as DBNull and a set one as its decimal value,
                    ' the same as in the overload that owns its connection.
                    If decfldDiscountTypePercentage Is Nothing Then
                        scCommand.Parameters.Add("@fldDiscountTypePercentage", SqlDbType.Money).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldDiscountTypePercentage", SqlDbType.Money).Value = decfldDiscountTypePercentage
                    End If


                    scCommand.ExecuteNonQuery()

                End Using

            Catch ex As System.Threading.ThreadAbortException
                objPerformance.Exception(ex)
                Throw
            Catch ex As Exception
                objPerformance.Exception(ex)
                Throw New ApplicationException("clsDbDISCOUNTTYPE.Update: Error updating record in table ""DISCOUNTTYPE"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' The typed-row variant on a caller-owned, already open connection. Column values are read
    ''' from drRow exactly as in the self-connecting row overload.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, _
                             ByVal drRow As clsDrDISCOUNTTYPE)

        Using objPerformance As New GalneVan.modPerformance.TraceObject()

            Try
                Dim strSQL As String = "UPDATE [DISCOUNTTYPE] SET " _
                                        & "[fldDiscountTypeDescription] = @fldDiscountTypeDescription, " _
                                        & "[fldDiscountTypeActive] = @fldDiscountTypeActive, " _
                                        & "[fldDiscountTypePercentage] = @fldDiscountTypePercentage " _
                                        & "WHERE [fldDiscountTypeID] = @fldDiscountTypeID"

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5

                    ' The key is taken from the row, so the WHERE clause targets the ID the row
                    ' holds at call time.
                    scCommand.Parameters.Add("@fldDiscountTypeID", SqlDbType.BigInt).Value = drRow(FieldNamefldDiscountTypeID)
                    scCommand.Parameters.Add("@fldDiscountTypeDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldDiscountTypeDescription)
                    scCommand.Parameters.Add("@fldDiscountTypeActive", SqlDbType.Bit).Value = drRow(FieldNamefldDiscountTypeActive)
                    scCommand.Parameters.Add("@fldDiscountTypePercentage", SqlDbType.Money).Value = drRow(FieldNamefldDiscountTypePercentage)

                    scCommand.ExecuteNonQuery()

                End Using

            Catch ex As System.Threading.ThreadAbortException
                objPerformance.Exception(ex)
                Throw
            Catch ex As Exception
                objPerformance.Exception(ex)
                Throw New ApplicationException("clsDbDISCOUNTTYPE.Update: Error updating record in table ""DISCOUNTTYPE"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' The partial-column variant on a caller-owned connection. Parameter names are validated and
    ''' turned into SET assignments just as in the self-connecting version.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, _
                             ByVal lngfldDiscountTypeID As Long, _
                             ByVal ParamArray aspParams() As SqlParameter)

        Using objPerformance As New GalneVan.modPerformance.TraceObject()

            Try
                Dim astrFieldAssignments As New List(Of String)

                For Each spParam In aspParams

                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' The column name is the parameter name with its leading @ characters removed.
                    ' The parameter itself is bound under its full name.
                    astrFieldAssignments.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
                Next

                Dim strSQL As String = "UPDATE [DISCOUNTTYPE] SET " & String.Join(", ", astrFieldAssignments.ToArray()) & " " _
                                       & "WHERE [fldDiscountTypeID] = @fldDiscountTypeID"

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5

                    scCommand.Parameters.Add("@fldDiscountTypeID", SqlDbType.BigInt).Value = lngfldDiscountTypeID
                    ' The caller's parameters join this command's collection after the key
                    ' parameter. Their order does not matter, because they are bound by name.
                    scCommand.Parameters.AddRange(aspParams)

                    scCommand.ExecuteNonQuery()

                End Using

            Catch ex As System.Threading.ThreadAbortException
                objPerformance.Exception(ex)
                Throw
            Catch ex As Exception
                objPerformance.Exception(ex)
                Throw New ApplicationException("clsDbDISCOUNTTYPE.Update: Error updating record in table ""DISCOUNTTYPE"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

    'Update methods
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, _
                             ByVal stTransaction As SqlTransaction, _
                             ByVal lngfldDiscountTypeID As Long, _
                             ByVal strfldDiscountTypeDescription As String, _
                             ByVal blnfldDiscountTypeActive As Boolean, _
                             ByVal decfldDiscountTypePercentage As Nullable(Of Decimal))

        ' Runs inside a caller's transaction. SqlClient requires a command on a connection with a
        ' pending local transaction to be given that transaction. Commit and rollback are left to
        ' the caller, and a failure here does not roll anything back.
        Using objPerformance As New GalneVan.modPerformance.TraceObject()

            Try
                Dim strSQL As String = "UPDATE [DISCOUNTTYPE] SET " _
                                        & "[fldDiscountTypeDescription] = @fldDiscountTypeDescription, " _
                                        & "[fldDiscountTypeActive] = @fldDiscountTypeActive, " _
                                        & "[fldDiscountTypePercentage] = @fldDiscountTypePercentage " _
                                        & "WHERE [fldDiscountTypeID] = @fldDiscountTypeID"

                ' Passing stTransaction to the constructor enlists the command, so the update
                ' becomes visible only if the caller commits.
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 5

                    scCommand.Parameters.Add("@fldDiscountTypeID", SqlDbType.BigInt).Value = lngfldDiscountTypeID
                    scCommand.Parameters.Add("@fldDiscountTypeDescription", SqlDbType.VarChar).Value = strfldDiscountTypeDescription
                    scCommand.Parameters.Add("@fldDiscountTypeActive", SqlDbType.Bit).Value = blnfldDiscountTypeActive
                    ' An empty percentage becomes DBNull, and therefore NULL in the column, within
                    ' the caller's transaction.
                    If decfldDiscountTypePercentage Is Nothing Then
                        scCommand.Parameters.Add("@fldDiscountTypePercentage", SqlDbType.Money).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldDiscountTypePercentage", SqlDbType.Money).Value = decfldDiscountTypePercentage
                    End If


                    scCommand.ExecuteNonQuery()

                End Using

            Catch ex As System.Threading.ThreadAbortException
                objPerformance.Exception(ex)
                Throw
            Catch ex As Exception
                objPerformance.Exception(ex)
                Throw New ApplicationException("clsDbDISCOUNTTYPE.Update: Error updating record in table ""DISCOUNTTYPE"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' The typed-row variant inside a caller's transaction. The values come from drRow's columns,
    ''' and the key comes from its ID column.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, _
                             ByVal stTransaction As SqlTransaction, _
                             ByVal drRow As clsDrDISCOUNTTYPE)

        Using objPerformance As New GalneVan.modPerformance.TraceObject()

            Try
                Dim strSQL As String = "UPDATE [DISCOUNTTYPE] SET " _
                                        & "[fldDiscountTypeDescription] = @fldDiscountTypeDescription, " _
                                        & "[fldDiscountTypeActive] = @fldDiscountTypeActive, " _
                                        & "[fldDiscountTypePercentage] = @fldDiscountTypePercentage " _
                                        & "WHERE [fldDiscountTypeID] = @fldDiscountTypeID"

                ' The command shares both the connection and the transaction, so it sees any
                ' uncommitted changes the caller made earlier in that transaction.
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 5

                    scCommand.Parameters.Add("@fldDiscountTypeID", SqlDbType.BigInt).Value = drRow(FieldNamefldDiscountTypeID)
                    scCommand.Parameters.Add("@fldDiscountTypeDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldDiscountTypeDescription)
                    scCommand.Parameters.Add("@fldDiscountTypeActive", SqlDbType.Bit).Value = drRow(FieldNamefldDiscountTypeActive)
                    scCommand.Parameters.Add("@fldDiscountTypePercentage", SqlDbType.Money).Value = drRow(FieldNamefldDiscountTypePercentage)

                    scCommand.ExecuteNonQuery()

                End Using

            Catch ex As System.Threading.ThreadAbortException
                objPerformance.Exception(ex)
                Throw
            Catch ex As Exception
                objPerformance.Exception(ex)
                Throw New ApplicationException("clsDbDISCOUNTTYPE.Update: Error updating record in table ""DISCOUNTTYPE"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' The partial-column variant inside a caller's transaction. It combines the name-to-column
    ''' mapping with transaction enlistment.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, _
                             ByVal stTransaction As SqlTransaction, _
                             ByVal lngfldDiscountTypeID As Long, _
                             ByVal ParamArray aspParams() As SqlParameter)

        Using objPerformance As New GalneVan.modPerformance.TraceObject()

            Try
                Dim astrFieldAssignments As New List(Of String)

                For Each spParam In aspParams

                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' For example, @fldDiscountTypePercentage becomes "[fldDiscountTypePercentage]
                    ' = @fldDiscountTypePercentage". A name without the leading @ is rejected just
                    ' above.
                    astrFieldAssignments.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
                Next

                Dim strSQL As String = "UPDATE [DISCOUNTTYPE] SET " & String.Join(", ", astrFieldAssignments.ToArray()) & " " _
                                       & "WHERE [fldDiscountTypeID] = @fldDiscountTypeID"

                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 5

                    scCommand.Parameters.Add("@fldDiscountTypeID", SqlDbType.BigInt).Value = lngfldDiscountTypeID
                    ' The caller's parameters are bound alongside the key, and all of them run
                    ' within stTransaction.
                    scCommand.Parameters.AddRange(aspParams)

                    scCommand.ExecuteNonQuery()

                End Using

            Catch ex As System.Threading.ThreadAbortException
                objPerformance.Exception(ex)
                Throw
            Catch ex As Exception
                objPerformance.Exception(ex)
                Throw New ApplicationException("clsDbDISCOUNTTYPE.Update: Error updating record in table ""DISCOUNTTYPE"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

#End Region

#Region "GetDataRow Methods"

    ''' <summary>
    ''' Reads the whole table and returns its first row, or Nothing when the table is empty. There
    ''' is no ORDER BY, so which row comes first is whatever order the server returns.
    ''' </summary>
    Friend Shared Function GetDataRow() As clsDrDISCOUNTTYPE

        Using objPerformance As New GalneVan.modPerformance.TraceObject()

            ' Starts as Nothing, so an empty result set flows through to the Return unchanged.
            Dim drRow As clsDrDISCOUNTTYPE = Nothing

            Try
                Dim strSQL As String = "SELECT " _
                                        & "[fldDiscountTypeID], " _
                                        & "[fldDiscountTypeDescription], " _
                                        & "[fldDiscountTypeActive], " _
                                        & "[fldDiscountTypePercentage] " _
                                        & "FROM [DISCOUNTTYPE]"

                Using scConnection As New SqlConnection(g_strConnectionString)

                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 5

                        Using odaAdapter As New SqlDataAdapter(scCommand)
                            Using dt As New clsDtDISCOUNTTYPE

                                ' The connection is already open, so Fill leaves it open. Every
                                ' row is loaded even though only the first is used.
                                odaAdapter.Fill(dt)

                                If dt.Rows.Count > 0 Then
                                    ' The cast relies on clsDtDISCOUNTTYPE producing rows of type
                                    ' clsDrDISCOUNTTYPE. Any other row type would raise
                                    ' InvalidCastException, and the catch below wraps it.
                                    drRow = CType(dt.Rows(0), clsDrDISCOUNTTYPE)
                                End If

                            End Using
                        End Using

                    End Using
                    scConnection.Close()

                End Using

            Catch ex As System.Threading.ThreadAbortException
                objPerformance.Exception(ex)
                Throw
            Catch ex As Exception
                objPerformance.Exception(ex)
                ' Read failures are wrapped the same way as update failures, using the GetDataRow
                ' prefix and keeping the original exception as InnerException.
                Throw New ApplicationException("clsDbDISCOUNTTYPE.GetDataRow: Error retrieving data from table ""DISCOUNTTYPE"": " & ex.Message, ex)
            End Try

            ' The Return sits after the Try and inside the TraceObject Using, so the trace object
            ' is disposed after the result is chosen.
            Return drRow

        End Using

    End Function

    ''' <summary>
    ''' Returns the first row whose columns equal every given parameter. Each parameter name, minus
    ''' its @, is the column it filters on, and the conditions are combined with AND.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal ParamArray aspParams() As SqlParameter) As clsDrDISCOUNTTYPE

        Using objPerformance As New GalneVan.modPerformance.TraceObject()

            Dim drRow As clsDrDISCOUNTTYPE = Nothing

            Try
                Dim strSQL As String
                Dim astrWhereConditions As New List(Of String)

                strSQL = "SELECT " _
                                        & "[fldDiscountTypeID], " _
                                        & "[fldDiscountTypeDescription], " _
                                        & "[fldDiscountTypeActive], " _
                                        & "[fldDiscountTypePercentage] " _
                                        & "FROM [DISCOUNTTYPE]"

                ' The loop validates names and builds one equality condition per parameter. A bad
                ' name throws inside the Try and is wrapped by the general catch.
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Trim strips @ from both ends of the name. For example,
                    ' @fldDiscountTypeActive gives "[fldDiscountTypeActive] =
                    ' @fldDiscountTypeActive".
                    astrWhereConditions.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next

                ' With no parameters no WHERE clause is added, and the function behaves like the
                ' parameterless GetDataRow.
                If astrWhereConditions.Count > 0 Then
                    ' For example, @fldDiscountTypeActive and @fldDiscountTypeID give " WHERE
                    ' [fldDiscountTypeActive] = @fldDiscountTypeActive AND [fldDiscountTypeID] =
                    ' @fldDiscountTypeID". A parameter whose value is DBNull makes "= NULL", which
                    ' matches no row under default ANSI_NULLS, so Nothing is returned.
                    strSQL &= " WHERE " & Join(astrWhereConditions.ToArray, " AND ")
                End If

                Using scConnection As New SqlConnection(g_strConnectionString)

                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 5

                        ' The parameters are bound by the same names used in the WHERE text, and
                        ' they now belong to this command's collection.
                        scCommand.Parameters.AddRange(aspParams)

                        Using odaAdapter As New SqlDataAdapter(scCommand)
                            Using dt As New clsDtDISCOUNTTYPE

                                odaAdapter.Fill(dt)

                                If dt.Rows.Count > 0 Then
                                    ' Only the first matching row is kept. If several rows match,
                                    ' the one returned depends on server order.
                                    drRow = CType(dt.Rows(0), clsDrDISCOUNTTYPE)
                                End If

                            End Using
                        End Using

                    End Using
                    scConnection.Close()

                End Using

            Catch ex As System.Threading.ThreadAbortException
                objPerformance.Exception(ex)
                Throw
            Catch ex As Exception
                objPerformance.Exception(ex)
                Throw New ApplicationException("clsDbDISCOUNTTYPE.GetDataRow: Error retrieving data from table ""DISCOUNTTYPE"": " & ex.Message, ex)
            End Try

            Return drRow

        End Using

    End Function

    ''' <summary>
    ''' Like GetDataRow with parameters, except that string-valued parameters are compared with
    ''' LIKE. The caller supplies any wildcards, and all conditions are still combined with AND.
    ''' </summary>
    Friend Shared Function GetDataRowLike(ByVal ParamArray aspParams() As SqlParameter) As clsDrDISCOUNTTYPE

        Using objPerformance As New GalneVan.modPerformance.TraceObject()

            Dim drRow As clsDrDISCOUNTTYPE = Nothing

            Try
                Dim strSQL As String
                Dim astrWhereConditions As New List(Of String)

                strSQL = "SELECT " _
                                        & "[fldDiscountTypeID], " _
                                        & "[fldDiscountTypeDescription], " _
                                        & "[fldDiscountTypeActive], " _
                                        & "[fldDiscountTypePercentage] " _
                                        & "FROM [DISCOUNTTYPE]"

                ' The comparison is chosen from the runtime type of each parameter's Value, not
                ' from its SqlDbType.
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ElseIf TypeOf spParam.Value Is String Then
                        astrWhereConditions.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        ' Non-string values, such as a Long ID, a Boolean flag or DBNull, use
                        ' plain equality. A DBNull value therefore matches no row.
                        astrWhereConditions.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next

                If astrWhereConditions.Count > 0 Then
                    ' Conditions are joined with " AND ", so a row must satisfy every equality and
                    ' LIKE condition to be returned.
                    strSQL &= " WHERE " & Join(astrWhereConditions.ToArray, " AND ")
                End If

                Using scConnection As New SqlConnection(g_strConnectionString)

                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 5

                        ' Values are still bound as parameters, so wildcard characters in a string
                        ' act as LIKE patterns and are never spliced into the SQL text.
                        scCommand.Parameters.AddRange(aspParams)

                        Using odaAdapter As New SqlDataAdapter(scCommand)
                            Using dt As New clsDtDISCOUNTTYPE

                                odaAdapter.Fill(dt)

                                If dt.Rows.Count > 0 Then
                                    ' As in the other reads, only the first matching row is
                                    ' returned, and Nothing is returned when no row satisfies the
                                    ' conditions.
                                    drRow = CType(dt.Rows(0), clsDrDISCOUNTTYPE)
                                End If

                            End Using
                        End Using

                    End Using
                    scConnection.Close()

                End Using

            Catch ex As System.Threading.ThreadAbortException
                objPerformance.Exception(ex)
                Throw
            Catch ex As Exception
                objPerformance.Exception(ex)
                ' The wrapped message uses the GetDataRow prefix, and the original exception is
                ' kept as InnerException.
                Throw New ApplicationException("clsDbDISCOUNTTYPE.GetDataRow: Error retrieving data from table ""DISCOUNTTYPE"": " & ex.Message, ex)
            End Try

            ' The Return happens inside the TraceObject Using, after the connection and adapter
            ' have been disposed.
            Return drRow

        End Using

    End Function

#End Region

End Class
