' Writes single rows into the PosKit SQL Server table through a parameterized INSERT statement.
' All five methods run the same fifteen-column statement. They differ in where the values come
' from: separate typed arguments, or a clsDrPosKit row read through the column-name constants.
' They also differ in who owns the connection: one pair opens and closes its own connection from
' g_strConnectionString, one pair runs on a connection the caller supplies, and one Insert also
' joins the caller's transaction. Each call is wrapped in a TraceObject that is told about any
' exception. A thread abort is rethrown unchanged, and any other error is rethrown as an
' ApplicationException carrying the table name and the original exception.
Option Explicit On
Option Infer Off

Imports System.Data
Imports System.Data.SqlClient
Imports GalneVan.modGlobals


Partial Public NotInheritable Class clsDbPosKit

#Region " Constants "

    'Table Constants
    Public Const FieldNamePosKitID As String = "PosKitID"
    ''' <summary>
    ''' Each PosKit column has a name constant and a matching SqlDbType constant. The name constants
    ''' are the keys InsertManualKeys uses to read values out of a clsDrPosKit row. The literal
    ''' SqlDbType given to each parameter in every method agrees with these type constants. A
    ''' renamed or retyped column has to change here and in every parameter block.
    ''' </summary>
    Public Const FieldTypePosKitID As SqlDbType = SqlDbType.UniqueIdentifier

    ''' <summary>
    ''' ProductCode is sent as non-Unicode VarChar. The Insert overloads map a Nothing code to SQL
    ''' NULL instead of sending an unset parameter.
    ''' </summary>
    Public Const FieldNameProductCode As String = "ProductCode"
    Public Const FieldTypeProductCode As SqlDbType = SqlDbType.VarChar

    ''' <summary>
    ''' The two descriptions are NVarChar, so they carry Unicode text, unlike ProductCode and the
    ''' colors.
    ''' </summary>
    Public Const FieldNamePosKitDescription As String = "PosKitDescription"
    Public Const FieldTypePosKitDescription As SqlDbType = SqlDbType.NVarChar

    Public Const FieldNamePosKitAltDescription As String = "PosKitAltDescription"
    Public Const FieldTypePosKitAltDescription As SqlDbType = SqlDbType.NVarChar

    ''' <summary>
    ''' The start and end dates are the only date columns the Insert overloads accept as Nullable(Of
    ''' DateTime). An empty value is written as NULL.
    ''' </summary>
    Public Const FieldNamePosKitStartDate As String = "PosKitStartDate"
    Public Const FieldTypePosKitStartDate As SqlDbType = SqlDbType.DateTime

    Public Const FieldNamePosKitEndDate As String = "PosKitEndDate"
    Public Const FieldTypePosKitEndDate As SqlDbType = SqlDbType.DateTime

    ''' <summary>
    ''' The DateDependent, AllowInterchange and IsActive flags are Bit columns. The Insert overloads
    ''' take them as plain Booleans, so they are never written as NULL there.
    ''' </summary>
    Public Const FieldNamePosKitDateDependent As String = "PosKitDateDependent"
    Public Const FieldTypePosKitDateDependent As SqlDbType = SqlDbType.Bit

    Public Const FieldNamePosKitCost As String = "PosKitCost"
    Public Const FieldTypePosKitCost As SqlDbType = SqlDbType.Decimal

    Public Const FieldNamePosKitAllowInterchange As String = "PosKitAllowInterchange"
    Public Const FieldTypePosKitAllowInterchange As SqlDbType = SqlDbType.Bit

    Public Const FieldNamePosKitIsActive As String = "PosKitIsActive"
    Public Const FieldTypePosKitIsActive As SqlDbType = SqlDbType.Bit

    ''' <summary>
    ''' Created and Modified are taken as plain DateTime by the Insert overloads, so both are always
    ''' written with a value.
    ''' </summary>
    Public Const FieldNamePosKitCreated As String = "PosKitCreated"
    Public Const FieldTypePosKitCreated As SqlDbType = SqlDbType.DateTime

    Public Const FieldNamePosKitModified As String = "PosKitModified"
    Public Const FieldTypePosKitModified As SqlDbType = SqlDbType.DateTime

    ''' <summary>
    ''' The colors are fixed-length Char columns. A Nothing color is written as NULL by the Insert
    ''' overloads.
    ''' </summary>
    Public Const FieldNamePosKitForeColor As String = "PosKitForeColor"
    Public Const FieldTypePosKitForeColor As SqlDbType = SqlDbType.Char

    Public Const FieldNamePosKitBackColor As String = "PosKitBackColor"
    Public Const FieldTypePosKitBackColor As SqlDbType = SqlDbType.Char

    ''' <summary>
    ''' SortOrder is the only optional integer column, taken as Nullable(Of Integer) by the Insert
    ''' overloads.
    ''' </summary>
    Public Const FieldNamePosKitSortOrder As String = "PosKitSortOrder"
    Public Const FieldTypePosKitSortOrder As SqlDbType = SqlDbType.Int

#End Region

#Region " Methods "


    ''' <summary>
    ''' Insert Procedure
    ''' </summary>
    Friend Overloads Shared Sub Insert( _
        ByVal guidPosKitID As Guid, _
        ByVal strProductCode As String, _
        ByVal strPosKitDescription As String, _
        ByVal strPosKitAltDescription As String, _
        ByVal dtPosKitStartDate As Nullable(Of DateTime), _
        ByVal dtPosKitEndDate As Nullable(Of DateTime), _
        ByVal blnPosKitDateDependent As Boolean, _
        ByVal decPosKitCost As Decimal, _
        ByVal blnPosKitAllowInterchange As Boolean, _
        ByVal blnPosKitIsActive As Boolean, _
        ByVal dtPosKitCreated As DateTime, _
        ByVal dtPosKitModified As DateTime, _
        ByVal strPosKitForeColor As String, _
        ByVal strPosKitBackColor As String, _
        ByVal intPosKitSortOrder As Nullable(Of Integer) _
        )

        ' Opens a private connection, runs the INSERT, and closes it, so each call is its own unit
        ' of work. Use the scConnection overloads to put several inserts on one connection or in
        ' one transaction. The TraceObject spans the whole call and is disposed at End Using
        ' whether the insert succeeds or throws.
        Using objPerfTiming As New TraceObject

            Try

                ' All five methods share this exact column list and these parameter names. A
                ' column added to PosKit must be added to every copy of the statement and to every
                ' parameter block. A name used in VALUES but never added as a parameter makes SQL
                ' Server reject the statement as an undeclared variable.
                Const strSqlProc As String = _
                    "INSERT INTO [PosKit] ([PosKitID], [ProductCode], [PosKitDescription], " & _
                        "[PosKitAltDescription], [PosKitStartDate], [PosKitEndDate], " & _
                        "[PosKitDateDependent], [PosKitCost], [PosKitAllowInterchange], [PosKitIsActive], " & _
                        "[PosKitCreated], [PosKitModified], [PosKitForeColor], [PosKitBackColor], " & _
                        "[PosKitSortOrder]) " & _
                  "VALUES (@PosKitID, @ProductCode, @PosKitDescription, @PosKitAltDescription, " & _
                        "@PosKitStartDate, @PosKitEndDate, @PosKitDateDependent, @PosKitCost, " & _
                        "@PosKitAllowInterchange, @PosKitIsActive, @PosKitCreated, @PosKitModified, " & _
                        "@PosKitForeColor, @PosKitBackColor, @PosKitSortOrder)"

                ' The connection is opened before the command is built because ExecuteNonQuery
                ' needs an open connection.
                Using SqlConnection As New SqlConnection(g_strConnectionString)
                    SqlConnection.Open()

                    Using sqlCommand As New SqlCommand(strSqlProc, SqlConnection)

                        ' This raises the timeout from the SqlCommand default of 30 seconds to 60.
                        ' A timeout surfaces as a SqlException, which the general Catch wraps.
                        sqlCommand.CommandTimeout = 60

                        With sqlCommand.Parameters

                            ' The key comes from the caller, and nothing here generates or checks
                            ' it. Any duplicate-key error comes back from the server and is
                            ' wrapped by the Catch below.
                            .Add("@PosKitID", SqlDbType.UniqueIdentifier).Value = guidPosKitID
                            ' A Nothing string must become DBNull.Value. SqlClient treats a
                            ' parameter whose Value is Nothing as not supplied and fails the
                            ' statement, while DBNull sends SQL NULL.
                            If strProductCode Is Nothing Then
                                .Add("@ProductCode", SqlDbType.VarChar).Value = DBNull.Value
                            Else
                                .Add("@ProductCode", SqlDbType.VarChar).Value = strProductCode
                            End If
                            .Add("@PosKitDescription", SqlDbType.NVarChar).Value = strPosKitDescription
                            .Add("@PosKitAltDescription", SqlDbType.NVarChar).Value = strPosKitAltDescription
                            ' HasValue picks the branch. For example, dtPosKitStartDate = Nothing
                            ' takes the first branch and the column is written as NULL. A set date
                            ' is boxed as its underlying DateTime and sent as that value.
                            If Not dtPosKitStartDate.HasValue Then
                                .Add("@PosKitStartDate", SqlDbType.DateTime).Value = DBNull.Value
                            Else
                                .Add("@PosKitStartDate", SqlDbType.DateTime).Value = dtPosKitStartDate
                            End If
                            If Not dtPosKitEndDate.HasValue Then
                                .Add("@PosKitEndDate", SqlDbType.DateTime).Value = DBNull.Value
                            Else
                                .Add("@PosKitEndDate", SqlDbType.DateTime).Value = dtPosKitEndDate
                            End If
                            ' Booleans go out as Bit, so True is stored as 1 and False as 0.
                            .Add("@PosKitDateDependent", SqlDbType.Bit).Value = blnPosKitDateDependent
                            .Add("@PosKitCost", SqlDbType.Decimal).Value = decPosKitCost
                            .Add("@PosKitAllowInterchange", SqlDbType.Bit).Value = blnPosKitAllowInterchange
                            .Add("@PosKitIsActive", SqlDbType.Bit).Value = blnPosKitIsActive
                            ' A default DateTime value lies outside the range of
                            ' SqlDbType.DateTime. Passing one for Created or Modified makes
                            ' ExecuteNonQuery throw, and that error is wrapped by the general
                            ' Catch.
                            .Add("@PosKitCreated", SqlDbType.DateTime).Value = dtPosKitCreated
                            .Add("@PosKitModified", SqlDbType.DateTime).Value = dtPosKitModified
                            ' The colors follow the same Nothing-to-DBNull rule as ProductCode.
                            If strPosKitForeColor Is Nothing Then
                                .Add("@PosKitForeColor", SqlDbType.Char).Value = DBNull.Value
                            Else
                                .Add("@PosKitForeColor", SqlDbType.Char).Value = strPosKitForeColor
                            End If
                            If strPosKitBackColor Is Nothing Then
                                .Add("@PosKitBackColor", SqlDbType.Char).Value = DBNull.Value
                            Else
                                .Add("@PosKitBackColor", SqlDbType.Char).Value = strPosKitBackColor
                            End If
                            ' SortOrder is optional. Nothing writes NULL, while a value such as 5
                            ' is boxed and sent as Int 5.
                            If Not intPosKitSortOrder.HasValue Then
                                .Add("@PosKitSortOrder", SqlDbType.Int).Value = DBNull.Value
                            Else
                                .Add("@PosKitSortOrder", SqlDbType.Int).Value = intPosKitSortOrder
                            End If
                        End With

                        ' The affected-row count returned by ExecuteNonQuery is ignored. Success
                        ' is signalled only by the absence of an exception.
                        sqlCommand.ExecuteNonQuery()

                    End Using

                    ' Close returns the connection to the pool. If an exception skips this line,
                    ' the enclosing End Using still disposes the connection.
                    SqlConnection.Close()

                End Using

            Catch ex As Threading.ThreadAbortException
                ' A thread abort is reported to the trace and rethrown with Throw, which keeps the
                ' original exception and stack trace. Wrapping it would not help anyway, because
                ' the runtime raises ThreadAbortException again at the end of the Catch block.
                objPerfTiming.Exception(ex)
                Throw
            Catch ex As Exception
                ' This Catch must stay after the ThreadAbortException one. Every exception derives
                ' from Exception, and the first matching Catch wins. The original is kept as
                ' InnerException, and its message is appended so logs show the cause without
                ' unwrapping.
                objPerfTiming.Exception(ex)
                Throw New ApplicationException("clsDbPosKit.Insert: Error inserting record to table ""PosKit"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Insert Row Procedure
    ''' </summary>
    Friend Shared Sub InsertManualKeys( _
        ByVal drRow As clsDrPosKit)

        ' This is the row-based variant on a private connection. Every value is read from drRow by
        ' its column-name constant and handed to SqlClient exactly as the row's indexer returns
        ' it. Connection handling, timeout and error wrapping match the argument-based Insert.
        Using objPerfTiming As New TraceObject

            Try

                Const strSqlProc As String = _
                    "INSERT INTO [PosKit] ([PosKitID], [ProductCode], [PosKitDescription], " & _
                        "[PosKitAltDescription], [PosKitStartDate], [PosKitEndDate], " & _
                        "[PosKitDateDependent], [PosKitCost], [PosKitAllowInterchange], [PosKitIsActive], " & _
                        "[PosKitCreated], [PosKitModified], [PosKitForeColor], [PosKitBackColor], " & _
                        "[PosKitSortOrder]) " & _
                  "VALUES (@PosKitID, @ProductCode, @PosKitDescription, @PosKitAltDescription, " & _
                        "@PosKitStartDate, @PosKitEndDate, @PosKitDateDependent, @PosKitCost, " & _
                        "@PosKitAllowInterchange, @PosKitIsActive, @PosKitCreated, @PosKitModified, " & _
                        "@PosKitForeColor, @PosKitBackColor, @PosKitSortOrder)"

                ' As in Insert, the connection is local to this call and is released at End Using
                ' even when the insert throws.
                Using SqlConnection As New SqlConnection(g_strConnectionString)
                    SqlConnection.Open()

                    Using sqlCommand As New SqlCommand(strSqlProc, SqlConnection)

                        ' The timeout is the same as in every other method, so a row insert and an
                        ' argument insert get the same time on a slow server.
                        sqlCommand.CommandTimeout = 60

                        With sqlCommand.Parameters

                            ' No Nothing-to-DBNull mapping is done here, unlike Insert. A column
                            ' that should be NULL must already reach this point as DBNull.Value
                            ' through drRow's indexer. A column name missing from the row makes
                            ' the indexer fail before any SQL runs.
                            .Add("@PosKitID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePosKitID)
                            .Add("@ProductCode", SqlDbType.VarChar).Value = drRow(FieldNameProductCode)
                            .Add("@PosKitDescription", SqlDbType.NVarChar).Value = drRow(FieldNamePosKitDescription)
                            .Add("@PosKitAltDescription", SqlDbType.NVarChar).Value = drRow(FieldNamePosKitAltDescription)
                            .Add("@PosKitStartDate", SqlDbType.DateTime).Value = drRow(FieldNamePosKitStartDate)
                            .Add("@PosKitEndDate", SqlDbType.DateTime).Value = drRow(FieldNamePosKitEndDate)
                            .Add("@PosKitDateDependent", SqlDbType.Bit).Value = drRow(FieldNamePosKitDateDependent)
                            .Add("@PosKitCost", SqlDbType.Decimal).Value = drRow(FieldNamePosKitCost)
                            .Add("@PosKitAllowInterchange", SqlDbType.Bit).Value = drRow(FieldNamePosKitAllowInterchange)
                            .Add("@PosKitIsActive", SqlDbType.Bit).Value = drRow(FieldNamePosKitIsActive)
                            .Add("@PosKitCreated", SqlDbType.DateTime).Value = drRow(FieldNamePosKitCreated)
                            .Add("@PosKitModified", SqlDbType.DateTime).Value = drRow(FieldNamePosKitModified)
                            .Add("@PosKitForeColor", SqlDbType.Char).Value = drRow(FieldNamePosKitForeColor)
                            .Add("@PosKitBackColor", SqlDbType.Char).Value = drRow(FieldNamePosKitBackColor)
                            .Add("@PosKitSortOrder", SqlDbType.Int).Value = drRow(FieldNamePosKitSortOrder)
                        End With

                        ' One row per call, so inserting many rows this way opens and closes one
                        ' pooled connection per row.
                        sqlCommand.ExecuteNonQuery()

                    End Using

                    ' The explicit Close runs only on success; End Using covers the failure path.
                    SqlConnection.Close()

                End Using

            Catch ex As Threading.ThreadAbortException
                ' As in Insert, the abort is logged and rethrown untouched.
                objPerfTiming.Exception(ex)
                Throw
            Catch ex As Exception
                ' Any other failure, including a type mismatch between a row value and its
                ' declared SqlDbType, is wrapped with the original exception kept as
                ' InnerException.
                objPerfTiming.Exception(ex)
                Throw New ApplicationException("clsDbPosKit.Insert: Error inserting record to table ""PosKit"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

#End Region

#Region " Overloaded Methods "

    ''' <summary>
    ''' Insert Procedure
    ''' </summary>
    Friend Overloads Shared Sub Insert( _
        ByVal scConnection As SqlConnection, _
        ByVal guidPosKitID As Guid, _
        ByVal strProductCode As String, _
        ByVal strPosKitDescription As String, _
        ByVal strPosKitAltDescription As String, _
        ByVal dtPosKitStartDate As Nullable(Of DateTime), _
        ByVal dtPosKitEndDate As Nullable(Of DateTime), _
        ByVal blnPosKitDateDependent As Boolean, _
        ByVal decPosKitCost As Decimal, _
        ByVal blnPosKitAllowInterchange As Boolean, _
        ByVal blnPosKitIsActive As Boolean, _
        ByVal dtPosKitCreated As DateTime, _
        ByVal dtPosKitModified As DateTime, _
        ByVal strPosKitForeColor As String, _
        ByVal strPosKitBackColor As String, _
        ByVal intPosKitSortOrder As Nullable(Of Integer) _
        )

        ' The connection is owned by the caller. It must already be open, because this method
        ' neither opens nor closes it. It stays usable for further commands after this method
        ' returns or throws.
        Using objPerfTiming As New TraceObject

            Try

                Const strSqlProc As String = _
                    "INSERT INTO [PosKit] ([PosKitID], [ProductCode], [PosKitDescription], " & _
                        "[PosKitAltDescription], [PosKitStartDate], [PosKitEndDate], " & _
                        "[PosKitDateDependent], [PosKitCost], [PosKitAllowInterchange], [PosKitIsActive], " & _
                        "[PosKitCreated], [PosKitModified], [PosKitForeColor], [PosKitBackColor], " & _
                        "[PosKitSortOrder]) " & _
                  "VALUES (@PosKitID, @ProductCode, @PosKitDescription, @PosKitAltDescription, " & _
                        "@PosKitStartDate, @PosKitEndDate, @PosKitDateDependent, @PosKitCost, " & _
                        "@PosKitAllowInterchange, @PosKitIsActive, @PosKitCreated, @PosKitModified, " & _
                        "@PosKitForeColor, @PosKitBackColor, @PosKitSortOrder)"


                ' Without a transaction argument the command runs in autocommit mode. If the
                ' caller has begun a SqlTransaction on scConnection, SqlClient refuses to run a
                ' command that does not carry that transaction, so use the transaction overload in
                ' that case.
                Using sqlCommand As New SqlCommand(strSqlProc, scConnection)

                    sqlCommand.CommandTimeout = 60

                    With sqlCommand.Parameters

                        ' The values are bound with the same null rules as the private-connection
                        ' Insert. Nothing strings and empty Nullables become DBNull, and Booleans,
                        ' cost and the two timestamps are always sent as given.
                        .Add("@PosKitID", SqlDbType.UniqueIdentifier).Value = guidPosKitID
                        If strProductCode Is Nothing Then
                            .Add("@ProductCode", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            .Add("@ProductCode", SqlDbType.VarChar).Value = strProductCode
                        End If
                        .Add("@PosKitDescription", SqlDbType.NVarChar).Value = strPosKitDescription
                        .Add("@PosKitAltDescription", SqlDbType.NVarChar).Value = strPosKitAltDescription
                        ' The same Nullable date handling applies: an empty start or end date
                        ' becomes NULL, and a set one is sent as its DateTime.
                        If Not dtPosKitStartDate.HasValue Then
                            .Add("@PosKitStartDate", SqlDbType.DateTime).Value = DBNull.Value
                        Else
                            .Add("@PosKitStartDate", SqlDbType.DateTime).Value = dtPosKitStartDate
                        End If
                        If Not dtPosKitEndDate.HasValue Then
                            .Add("@PosKitEndDate", SqlDbType.DateTime).Value = DBNull.Value
                        Else
                            .Add("@PosKitEndDate", SqlDbType.DateTime).Value = dtPosKitEndDate
                        End If
                        .Add("@PosKitDateDependent", SqlDbType.Bit).Value = blnPosKitDateDependent
                        .Add("@PosKitCost", SqlDbType.Decimal).Value = decPosKitCost
                        .Add("@PosKitAllowInterchange", SqlDbType.Bit).Value = blnPosKitAllowInterchange
                        .Add("@PosKitIsActive", SqlDbType.Bit).Value = blnPosKitIsActive
                        .Add("@PosKitCreated", SqlDbType.DateTime).Value = dtPosKitCreated
                        .Add("@PosKitModified", SqlDbType.DateTime).Value = dtPosKitModified
                        ' The two colors and ProductCode are the string columns that get the
                        ' DBNull mapping.
                        If strPosKitForeColor Is Nothing Then
                            .Add("@PosKitForeColor", SqlDbType.Char).Value = DBNull.Value
                        Else
                            .Add("@PosKitForeColor", SqlDbType.Char).Value = strPosKitForeColor
                        End If
                        If strPosKitBackColor Is Nothing Then
                            .Add("@PosKitBackColor", SqlDbType.Char).Value = DBNull.Value
                        Else
                            .Add("@PosKitBackColor", SqlDbType.Char).Value = strPosKitBackColor
                        End If
                        ' The same optional SortOrder handling applies: Nothing writes NULL.
                        If Not intPosKitSortOrder.HasValue Then
                            .Add("@PosKitSortOrder", SqlDbType.Int).Value = DBNull.Value
                        Else
                            .Add("@PosKitSortOrder", SqlDbType.Int).Value = intPosKitSortOrder
                        End If
                    End With

                    ' Only the command is disposed after this; the connection is left open for the
                    ' caller.
                    sqlCommand.ExecuteNonQuery()

                End Using

            Catch ex As Threading.ThreadAbortException
                ' The trace sees the abort before it propagates unchanged.
                objPerfTiming.Exception(ex)
                Throw
            Catch ex As Exception
                ' The wrapped exception leaves scConnection open and in the caller's hands, so the
                ' caller decides whether to retry or close it.
                objPerfTiming.Exception(ex)
                Throw New ApplicationException("clsDbPosKit.Insert: Error inserting record to table ""PosKit"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Insert Row Procedure
    ''' </summary>
    Friend Shared Sub InsertManualKeys( _
        ByVal scConnection As SqlConnection, _
        ByVal drRow As clsDrPosKit)

        ' This is the row-based insert on a caller-owned, already open connection. Values are read
        ' from drRow by the column-name constants and passed through without null mapping. The
        ' connection is neither opened nor closed here.
        Using objPerfTiming As New TraceObject

            Try

                Const strSqlProc As String = _
                    "INSERT INTO [PosKit] ([PosKitID], [ProductCode], [PosKitDescription], " & _
                        "[PosKitAltDescription], [PosKitStartDate], [PosKitEndDate], " & _
                        "[PosKitDateDependent], [PosKitCost], [PosKitAllowInterchange], [PosKitIsActive], " & _
                        "[PosKitCreated], [PosKitModified], [PosKitForeColor], [PosKitBackColor], " & _
                        "[PosKitSortOrder]) " & _
                  "VALUES (@PosKitID, @ProductCode, @PosKitDescription, @PosKitAltDescription, " & _
                        "@PosKitStartDate, @PosKitEndDate, @PosKitDateDependent, @PosKitCost, " & _
                        "@PosKitAllowInterchange, @PosKitIsActive, @PosKitCreated, @PosKitModified, " & _
                        "@PosKitForeColor, @PosKitBackColor, @PosKitSortOrder)"


                ' Like the other connection overload, this runs outside any transaction. It cannot
                ' be used while scConnection has an open local transaction.
                Using sqlCommand As New SqlCommand(strSqlProc, scConnection)

                    sqlCommand.CommandTimeout = 60

                    With sqlCommand.Parameters

                        ' Each row value goes to its parameter as returned, so nulls must already
                        ' be DBNull.Value in the row.
                        .Add("@PosKitID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePosKitID)
                        .Add("@ProductCode", SqlDbType.VarChar).Value = drRow(FieldNameProductCode)
                        .Add("@PosKitDescription", SqlDbType.NVarChar).Value = drRow(FieldNamePosKitDescription)
                        .Add("@PosKitAltDescription", SqlDbType.NVarChar).Value = drRow(FieldNamePosKitAltDescription)
                        .Add("@PosKitStartDate", SqlDbType.DateTime).Value = drRow(FieldNamePosKitStartDate)
                        .Add("@PosKitEndDate", SqlDbType.DateTime).Value = drRow(FieldNamePosKitEndDate)
                        .Add("@PosKitDateDependent", SqlDbType.Bit).Value = drRow(FieldNamePosKitDateDependent)
                        .Add("@PosKitCost", SqlDbType.Decimal).Value = drRow(FieldNamePosKitCost)
                        .Add("@PosKitAllowInterchange", SqlDbType.Bit).Value = drRow(FieldNamePosKitAllowInterchange)
                        .Add("@PosKitIsActive", SqlDbType.Bit).Value = drRow(FieldNamePosKitIsActive)
                        .Add("@PosKitCreated", SqlDbType.DateTime).Value = drRow(FieldNamePosKitCreated)
                        .Add("@PosKitModified", SqlDbType.DateTime).Value = drRow(FieldNamePosKitModified)
                        .Add("@PosKitForeColor", SqlDbType.Char).Value = drRow(FieldNamePosKitForeColor)
                        .Add("@PosKitBackColor", SqlDbType.Char).Value = drRow(FieldNamePosKitBackColor)
                        .Add("@PosKitSortOrder", SqlDbType.Int).Value = drRow(FieldNamePosKitSortOrder)
                    End With

                    ' As elsewhere, the affected-row count is discarded.
                    sqlCommand.ExecuteNonQuery()

                End Using

            Catch ex As Threading.ThreadAbortException
                ' The thread abort is logged and rethrown without wrapping.
                objPerfTiming.Exception(ex)
                Throw
            Catch ex As Exception
                ' Other failures are wrapped; the caller's connection is left as it was.
                objPerfTiming.Exception(ex)
                Throw New ApplicationException("clsDbPosKit.Insert: Error inserting record to table ""PosKit"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Insert Procedure
    ''' </summary>
    Friend Overloads Shared Sub Insert( _
        ByVal scConnection As SqlConnection, _
        ByVal stTransaction As SqlTransaction, _
        ByVal guidPosKitID As Guid, _
        ByVal strProductCode As String, _
        ByVal strPosKitDescription As String, _
        ByVal strPosKitAltDescription As String, _
        ByVal dtPosKitStartDate As Nullable(Of DateTime), _
        ByVal dtPosKitEndDate As Nullable(Of DateTime), _
        ByVal blnPosKitDateDependent As Boolean, _
        ByVal decPosKitCost As Decimal, _
        ByVal blnPosKitAllowInterchange As Boolean, _
        ByVal blnPosKitIsActive As Boolean, _
        ByVal dtPosKitCreated As DateTime, _
        ByVal dtPosKitModified As DateTime, _
        ByVal strPosKitForeColor As String, _
        ByVal strPosKitBackColor As String, _
        ByVal intPosKitSortOrder As Nullable(Of Integer) _
        )

        ' Joins stTransaction, which must have been begun on scConnection. The insert becomes
        ' permanent only when the caller commits, and it is undone if the caller rolls back. Null
        ' handling and parameters match the other argument-based overloads.
        Using objPerfTiming As New TraceObject

            Try

                Const strSqlProc As String = _
                    "INSERT INTO [PosKit] ([PosKitID], [ProductCode], [PosKitDescription], " & _
                        "[PosKitAltDescription], [PosKitStartDate], [PosKitEndDate], " & _
                        "[PosKitDateDependent], [PosKitCost], [PosKitAllowInterchange], [PosKitIsActive], " & _
                        "[PosKitCreated], [PosKitModified], [PosKitForeColor], [PosKitBackColor], " & _
                        "[PosKitSortOrder]) " & _
                  "VALUES (@PosKitID, @ProductCode, @PosKitDescription, @PosKitAltDescription, " & _
                        "@PosKitStartDate, @PosKitEndDate, @PosKitDateDependent, @PosKitCost, " & _
                        "@PosKitAllowInterchange, @PosKitIsActive, @PosKitCreated, @PosKitModified, " & _
                        "@PosKitForeColor, @PosKitBackColor, @PosKitSortOrder)"


                ' Passing the transaction to the constructor enlists the command in it. A
                ' transaction from a different connection makes execution throw, and the general
                ' Catch wraps that error.
                Using sqlCommand As New SqlCommand(strSqlProc, scConnection, stTransaction)

                    sqlCommand.CommandTimeout = 60

                    With sqlCommand.Parameters

                        ' The key is again supplied by the caller. Inside one transaction, a
                        ' duplicate key still fails at this statement, not at commit.
                        .Add("@PosKitID", SqlDbType.UniqueIdentifier).Value = guidPosKitID
                        If strProductCode Is Nothing Then
                            .Add("@ProductCode", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            .Add("@ProductCode", SqlDbType.VarChar).Value = strProductCode
                        End If
                        .Add("@PosKitDescription", SqlDbType.NVarChar).Value = strPosKitDescription
                        .Add("@PosKitAltDescription", SqlDbType.NVarChar).Value = strPosKitAltDescription
                        ' An empty start or end date is written as NULL inside the transaction,
                        ' just as in the other overloads.
                        If Not dtPosKitStartDate.HasValue Then
                            .Add("@PosKitStartDate", SqlDbType.DateTime).Value = DBNull.Value
                        Else
                            .Add("@PosKitStartDate", SqlDbType.DateTime).Value = dtPosKitStartDate
                        End If
                        If Not dtPosKitEndDate.HasValue Then
                            .Add("@PosKitEndDate", SqlDbType.DateTime).Value = DBNull.Value
                        Else
                            .Add("@PosKitEndDate", SqlDbType.DateTime).Value = dtPosKitEndDate
                        End If
                        .Add("@PosKitDateDependent", SqlDbType.Bit).Value = blnPosKitDateDependent
                        .Add("@PosKitCost", SqlDbType.Decimal).Value = decPosKitCost
                        .Add("@PosKitAllowInterchange", SqlDbType.Bit).Value = blnPosKitAllowInterchange
                        .Add("@PosKitIsActive", SqlDbType.Bit).Value = blnPosKitIsActive
                        .Add("@PosKitCreated", SqlDbType.DateTime).Value = dtPosKitCreated
                        .Add("@PosKitModified", SqlDbType.DateTime).Value = dtPosKitModified
                        If strPosKitForeColor Is Nothing Then
                            .Add("@PosKitForeColor", SqlDbType.Char).Value = DBNull.Value
                        Else
                            .Add("@PosKitForeColor", SqlDbType.Char).Value = strPosKitForeColor
                        End If
                        If strPosKitBackColor Is Nothing Then
                            .Add("@PosKitBackColor", SqlDbType.Char).Value = DBNull.Value
                        Else
                            .Add("@PosKitBackColor", SqlDbType.Char).Value = strPosKitBackColor
                        End If
                        ' SortOrder follows the same rule: Nothing becomes NULL, and a value such
                        ' as 5 is sent as Int 5.
                        If Not intPosKitSortOrder.HasValue Then
                            .Add("@PosKitSortOrder", SqlDbType.Int).Value = DBNull.Value
                        Else
                            .Add("@PosKitSortOrder", SqlDbType.Int).Value = intPosKitSortOrder
                        End If
                    End With

                    ' A failed insert is wrapped and rethrown, and the transaction is left open.
                    ' Rolling it back or committing the remaining work is the caller's job.
                    sqlCommand.ExecuteNonQuery()

                End Using

            Catch ex As Threading.ThreadAbortException
                ' The thread abort is logged and rethrown; the transaction's fate stays with the
                ' caller.
                objPerfTiming.Exception(ex)
                Throw
            Catch ex As Exception
                ' The ApplicationException keeps the SqlException as InnerException, so the caller
                ' can still read server error numbers before deciding to roll back.
                objPerfTiming.Exception(ex)
                Throw New ApplicationException("clsDbPosKit.Insert: Error inserting record to table ""PosKit"": " & ex.Message, ex)
            End Try

        End Using

    End Sub


#End Region

End Class
