' Writes rows of the SQL Server table xDBSynch using parameterized INSERT and UPDATE statements
' keyed on the DBSynchID uniqueidentifier column. The insert routines come in three connection
' modes. One opens its own connection from g_strConnectionString, one uses a connection the caller
' has already opened, and one also enlists in the caller's transaction. Each mode takes either
' typed column arguments or a clsDrxDBSynch row read through the field-name constants. The update
' routines always open their own connection and either overwrite every column or set only the
' columns named by caller-supplied parameters. Every routine records failures on a TraceObject and
' rethrows them, wrapped in an ApplicationException, except thread aborts, which pass through
' unwrapped.
Option Explicit On
Option Strict On

Imports Valtatia.Logging
Imports GalneVan.modGlobals
Imports System.Data.SqlClient
Imports System.Collections.Generic
Imports System.Threading


Partial Public NotInheritable Class clsDbxDBSynch

#Region "Fields Constant"

    '   BEGIN CONSTANTS SUBROUTINES
    Public Const FieldNameDBSynchID As String = "DBSynchID"
    ''' <summary>
    ''' Each column has a name constant and a matching SqlDbType constant. The name constants index
    ''' clsDrxDBSynch rows in the row-based methods below. Prefixed with '@', they also form the
    ''' parameter names that the ParamArray Update turns into column names, so a misspelt name there
    ''' targets a nonexistent column.
    ''' </summary>
    Public Const FieldTypeDBSynchID As SqlDbType = SqlDbType.UniqueIdentifier
    Public Const FieldNameDBSynchSiteName As String = "DBSynchSiteName"
    Public Const FieldTypeDBSynchSiteName As SqlDbType = SqlDbType.NVarChar
    Public Const FieldNameDBSynchURL As String = "DBSynchURL"
    Public Const FieldTypeDBSynchURL As SqlDbType = SqlDbType.NVarChar
    Public Const FieldNameDBSynchIsClient As String = "DBSynchIsClient"
    Public Const FieldTypeDBSynchIsClient As SqlDbType = SqlDbType.Bit
    Public Const FieldNameDBSynchIsActive As String = "DBSynchIsActive"
    Public Const FieldTypeDBSynchIsActive As SqlDbType = SqlDbType.Bit
    Public Const FieldNameDBSynchPassword As String = "DBSynchPassword"
    Public Const FieldTypeDBSynchPassword As SqlDbType = SqlDbType.NVarChar
    '   END CONSTANTS SUBROUTINES

#End Region

#Region "Insert 1"

    ''' <summary>
    '''   Insert a record to table 'xDBSynch'
    ''' </summary>
    ''' <param name="guidDBSynchID">Required: FieldType (System.Data.SqlDbType.UniqueIdentifier).</param>
    ''' <param name="strDBSynchSiteName">Optional: FieldType (System.Data.SqlDbType.NVarChar).</param>
    ''' <param name="strDBSynchURL">Optional: FieldType (System.Data.SqlDbType.NVarChar).</param>
    ''' <param name="blnDBSynchIsClient">Optional: FieldType (System.Data.SqlDbType.Bit).</param>
    ''' <param name="blnDBSynchIsActive">Optional: FieldType (System.Data.SqlDbType.Bit).</param>
    ''' <param name="strDBSynchPassword">Optional: FieldType (System.Data.SqlDbType.NVarChar).</param>
    ''' <remarks></remarks>
    Friend Shared Sub Insert( _
        ByVal guidDBSynchID As System.Guid, _
        ByVal strDBSynchSiteName As String, _
        ByVal strDBSynchURL As String, _
        ByVal blnDBSynchIsClient As System.Nullable(Of Boolean), _
        ByVal blnDBSynchIsActive As System.Nullable(Of Boolean), _
        ByVal strDBSynchPassword As String _
    )

        ' The TraceObject spans the whole body, so it is still in scope when either Catch block
        ' records the exception, and it is disposed however the method exits.
        Using objTraceObject As New TraceObject
            Try
                ' The column list and the VALUES list are in the same order, and every @name here
                ' must match a parameter added below, or the server reports an undeclared or
                ' missing parameter.
                Dim strSqlText As String _
                    = "INSERT INTO [xDBSynch] ([DBSynchID], [DBSynchSiteName], [DBSynchURL], [DBSynchIsClient], [DBSynchIsActive], [DBSynchPassword]) VALUES (@DBSynchID, @DBSynchSiteName, @DBSynchURL, @DBSynchIsClient, @DBSynchIsActive, @DBSynchPassword)"
                ' A fresh connection is opened for each call, so this insert runs and commits on
                ' its own and cannot join a transaction the caller holds. Use the overload taking
                ' a transaction for that.
                Using SQLConn As New SqlConnection(g_strConnectionString)
                    SQLConn.Open()
                    Using SQLCmd As New SqlCommand(strSqlText, SQLConn)
                        ' Sixty seconds, double the SqlCommand default of thirty. A longer wait,
                        ' for example behind a lock, ends in a timeout SqlException that is
                        ' wrapped below.
                        SQLCmd.CommandTimeout = 60
                        ' Guid is a value type, so the key is always sent. Guid.Empty is not
                        ' treated specially and would be stored as an all-zero key.
                        SQLCmd.Parameters.Add("@DBSynchID", SqlDbType.UniqueIdentifier).Value = guidDBSynchID
                        ' ADO.NET treats a parameter whose Value is Nothing as not supplied rather
                        ' than as SQL NULL, so Nothing is mapped to DBNull.Value explicitly. An
                        ' empty string is not Nothing and is stored as an empty string.
                        If strDBSynchSiteName Is Nothing Then
                            SQLCmd.Parameters.Add("@DBSynchSiteName", SqlDbType.NVarChar).Value = DBNull.Value
                        Else
                            SQLCmd.Parameters.Add("@DBSynchSiteName", SqlDbType.NVarChar).Value = strDBSynchSiteName
                        End If
                        If strDBSynchURL Is Nothing Then
                            SQLCmd.Parameters.Add("@DBSynchURL", SqlDbType.NVarChar).Value = DBNull.Value
                        Else
                            SQLCmd.Parameters.Add("@DBSynchURL", SqlDbType.NVarChar).Value = strDBSynchURL
                        End If
                        ' A Nullable(Of Boolean) without a value becomes NULL. With a value, it is
                        ' boxed to its Boolean, so True is stored as bit 1 and False as bit 0.
                        If Not blnDBSynchIsClient.HasValue Then
                            SQLCmd.Parameters.Add("@DBSynchIsClient", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            SQLCmd.Parameters.Add("@DBSynchIsClient", SqlDbType.Bit).Value = blnDBSynchIsClient
                        End If
                        If Not blnDBSynchIsActive.HasValue Then
                            SQLCmd.Parameters.Add("@DBSynchIsActive", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            SQLCmd.Parameters.Add("@DBSynchIsActive", SqlDbType.Bit).Value = blnDBSynchIsActive
                        End If
                        If strDBSynchPassword Is Nothing Then
                            SQLCmd.Parameters.Add("@DBSynchPassword", SqlDbType.NVarChar).Value = DBNull.Value
                        Else
                            SQLCmd.Parameters.Add("@DBSynchPassword", SqlDbType.NVarChar).Value = strDBSynchPassword
                        End If
                        ' The affected-row count is ignored. A duplicate DBSynchID or another
                        ' constraint violation surfaces as a SqlException and is wrapped by the
                        ' general Catch.
                        SQLCmd.ExecuteNonQuery()
                    End Using
                    ' The End Using would close the connection anyway. This explicit Close runs
                    ' only on the success path, and a failed insert leaves the closing to the
                    ' Using block.
                    SQLConn.Close()
                End Using

            Catch ex As ThreadAbortException
                ' This Catch precedes the general one so that an abort is traced but rethrown as
                ' itself. Throw without an argument keeps the original exception and stack, so
                ' callers see the abort rather than an ApplicationException.
                objTraceObject.Exception(ex)
                '   Do not log error
                Throw
            Catch ex As Exception
                ' Every other exception, SqlException included, is recorded on the trace before
                ' being replaced by the wrapper below.
                objTraceObject.Exception(ex)

                ' The server's message is appended to a fixed prefix and the original is kept as
                ' InnerException. For example, a timeout reads "clsDbxDBSynch.Insert: Error
                ' inserting record to table "xDBSynch": " followed by the timeout text.
                Throw New ApplicationException("clsDbxDBSynch.Insert: Error inserting record to table ""xDBSynch"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

#End Region

#Region "Insert 2"

    ''' <summary>
    '''   Insert a record to table 'xDBSynch' with manual keys specified
    ''' </summary>
    ''' <param name="drRow"></param>
    ''' <remarks></remarks>
    Friend Shared Sub InsertManualKeys( _
        ByVal drRow As clsDrxDBSynch _
    )

        ' Same statement and error handling as the typed Insert, but the values come from a
        ' clsDrxDBSynch row instead of separate arguments.
        Using objTraceObject As New TraceObject
            Try
                ' Identical to the typed overload's statement, so both write the same six columns
                ' in the same order.
                Dim strSqlText As String _
                    = "INSERT INTO [xDBSynch] ([DBSynchID], [DBSynchSiteName], [DBSynchURL], [DBSynchIsClient], [DBSynchIsActive], [DBSynchPassword]) VALUES (@DBSynchID, @DBSynchSiteName, @DBSynchURL, @DBSynchIsClient, @DBSynchIsActive, @DBSynchPassword)"
                Using SQLConn As New SqlConnection(g_strConnectionString)
                    SQLConn.Open()
                    Using SQLCmd As New SqlCommand(strSqlText, SQLConn)
                        SQLCmd.CommandTimeout = 60
                        ' The key is taken from the row rather than produced here, and each value
                        ' is assigned exactly as the row's indexer returns it. There is no
                        ' Nothing-to-DBNull mapping, so an absent value must already be DBNull in
                        ' the row to be sent as NULL.
                        SQLCmd.Parameters.Add("@DBSynchID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNameDBSynchID)
                        SQLCmd.Parameters.Add("@DBSynchSiteName", SqlDbType.NVarChar).Value = drRow(FieldNameDBSynchSiteName)
                        SQLCmd.Parameters.Add("@DBSynchURL", SqlDbType.NVarChar).Value = drRow(FieldNameDBSynchURL)
                        SQLCmd.Parameters.Add("@DBSynchIsClient", SqlDbType.Bit).Value = drRow(FieldNameDBSynchIsClient)
                        SQLCmd.Parameters.Add("@DBSynchIsActive", SqlDbType.Bit).Value = drRow(FieldNameDBSynchIsActive)
                        SQLCmd.Parameters.Add("@DBSynchPassword", SqlDbType.NVarChar).Value = drRow(FieldNameDBSynchPassword)
                        SQLCmd.ExecuteNonQuery()
                    End Using
                    ' The connection here is private to this call, so closing it cannot affect any
                    ' other work the caller has open.
                    SQLConn.Close()
                End Using

            Catch ex As ThreadAbortException
                objTraceObject.Exception(ex)
                '   Do not log error
                Throw
            Catch ex As Exception
                objTraceObject.Exception(ex)

                ' The prefix says Insert even though this is InsertManualKeys, so log searches for
                ' this method must match on "clsDbxDBSynch.Insert".
                Throw New ApplicationException("clsDbxDBSynch.Insert: Error inserting record to table ""xDBSynch"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

#End Region

#Region "Insert 3"

    ''' <summary>
    '''   Insert a record to table 'xDBSynch'
    ''' </summary>
    ''' <param name="scConnection">An open SQL connection.</param>
    ''' <param name="guidDBSynchID">Required: FieldType (System.Data.SqlDbType.UniqueIdentifier).</param>
    ''' <param name="strDBSynchSiteName">Optional: FieldType (System.Data.SqlDbType.NVarChar).</param>
    ''' <param name="strDBSynchURL">Optional: FieldType (System.Data.SqlDbType.NVarChar).</param>
    ''' <param name="blnDBSynchIsClient">Optional: FieldType (System.Data.SqlDbType.Bit).</param>
    ''' <param name="blnDBSynchIsActive">Optional: FieldType (System.Data.SqlDbType.Bit).</param>
    ''' <param name="strDBSynchPassword">Optional: FieldType (System.Data.SqlDbType.NVarChar).</param>
    ''' <remarks></remarks>
    Friend Shared Sub Insert( _
        ByVal scConnection As SqlConnection, _
        ByVal guidDBSynchID As System.Guid, _
        ByVal strDBSynchSiteName As String, _
        ByVal strDBSynchURL As String, _
        ByVal blnDBSynchIsClient As System.Nullable(Of Boolean), _
        ByVal blnDBSynchIsActive As System.Nullable(Of Boolean), _
        ByVal strDBSynchPassword As String _
    )

        ' Variant of the typed Insert that borrows the caller's connection instead of creating
        ' one, so several writes can share one open connection.
        Using objTraceObject As New TraceObject
            Try
                Dim strSqlText As String
                strSqlText = "INSERT INTO [xDBSynch] ([DBSynchID], [DBSynchSiteName], [DBSynchURL], [DBSynchIsClient], [DBSynchIsActive], [DBSynchPassword]) VALUES (@DBSynchID, @DBSynchSiteName, @DBSynchURL, @DBSynchIsClient, @DBSynchIsActive, @DBSynchPassword)"
                ' scConnection must already be open. It is neither opened, closed nor disposed
                ' here, so the caller owns its lifetime. If the connection has an active local
                ' transaction, ADO.NET rejects a command without that transaction at execution
                ' time, and the transaction overload must be used instead.
                Using SQLCmd As New SqlCommand(strSqlText, scConnection)
                    SQLCmd.CommandTimeout = 60
                    ' The parameter building below is the same as in the self-connecting overload,
                    ' including the Nothing and empty-Nullable to DBNull mapping.
                    SQLCmd.Parameters.Add("@DBSynchID", SqlDbType.UniqueIdentifier).Value = guidDBSynchID
                    If strDBSynchSiteName Is Nothing Then
                        SQLCmd.Parameters.Add("@DBSynchSiteName", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        SQLCmd.Parameters.Add("@DBSynchSiteName", SqlDbType.NVarChar).Value = strDBSynchSiteName
                    End If
                    If strDBSynchURL Is Nothing Then
                        SQLCmd.Parameters.Add("@DBSynchURL", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        SQLCmd.Parameters.Add("@DBSynchURL", SqlDbType.NVarChar).Value = strDBSynchURL
                    End If
                    If Not blnDBSynchIsClient.HasValue Then
                        SQLCmd.Parameters.Add("@DBSynchIsClient", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        SQLCmd.Parameters.Add("@DBSynchIsClient", SqlDbType.Bit).Value = blnDBSynchIsClient
                    End If
                    If Not blnDBSynchIsActive.HasValue Then
                        SQLCmd.Parameters.Add("@DBSynchIsActive", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        SQLCmd.Parameters.Add("@DBSynchIsActive", SqlDbType.Bit).Value = blnDBSynchIsActive
                    End If
                    If strDBSynchPassword Is Nothing Then
                        SQLCmd.Parameters.Add("@DBSynchPassword", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        SQLCmd.Parameters.Add("@DBSynchPassword", SqlDbType.NVarChar).Value = strDBSynchPassword
                    End If
                    ' On success the caller's connection is left open. On failure it is also left
                    ' as it was, and the wrapped exception tells the caller to decide whether to
                    ' continue or discard it.
                    SQLCmd.ExecuteNonQuery()
                End Using

            Catch ex As ThreadAbortException
                objTraceObject.Exception(ex)
                '   Do not log error
                Throw
            Catch ex As Exception
                objTraceObject.Exception(ex)

                ' Unlike the self-connecting overload, nothing here is cleaned up beyond the
                ' command, so the caller's connection and any work on it survive this exception.
                Throw New ApplicationException("clsDbxDBSynch.Insert: Error inserting record to table ""xDBSynch"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

#End Region

#Region "Insert 4"

    ''' <summary>
    '''   Insert a record to table 'xDBSynch' with manual keys specified
    ''' </summary>
    ''' <param name="scConnection">An open SQL connection.</param>
    ''' <param name="drRow"></param>
    ''' <remarks></remarks>
    Friend Shared Sub InsertManualKeys( _
        ByVal scConnection As SqlConnection, _
        ByVal drRow As clsDrxDBSynch _
    )

        ' Row-based variant on the caller's open connection. It combines the passthrough of row
        ' values with caller-owned connection handling.
        Using objTraceObject As New TraceObject
            Try
                Dim strSqlText As String
                strSqlText = "INSERT INTO [xDBSynch] ([DBSynchID], [DBSynchSiteName], [DBSynchURL], [DBSynchIsClient], [DBSynchIsActive], [DBSynchPassword]) VALUES (@DBSynchID, @DBSynchSiteName, @DBSynchURL, @DBSynchIsClient, @DBSynchIsActive, @DBSynchPassword)"
                ' The same open-connection and no-transaction rule as the typed connection
                ' overload applies: scConnection is only borrowed.
                Using SQLCmd As New SqlCommand(strSqlText, scConnection)
                    SQLCmd.CommandTimeout = 60
                    ' Values are copied straight from the row's indexer by the field-name
                    ' constants, so NULL columns depend on the row holding DBNull.
                    SQLCmd.Parameters.Add("@DBSynchID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNameDBSynchID)
                    SQLCmd.Parameters.Add("@DBSynchSiteName", SqlDbType.NVarChar).Value = drRow(FieldNameDBSynchSiteName)
                    SQLCmd.Parameters.Add("@DBSynchURL", SqlDbType.NVarChar).Value = drRow(FieldNameDBSynchURL)
                    SQLCmd.Parameters.Add("@DBSynchIsClient", SqlDbType.Bit).Value = drRow(FieldNameDBSynchIsClient)
                    SQLCmd.Parameters.Add("@DBSynchIsActive", SqlDbType.Bit).Value = drRow(FieldNameDBSynchIsActive)
                    SQLCmd.Parameters.Add("@DBSynchPassword", SqlDbType.NVarChar).Value = drRow(FieldNameDBSynchPassword)
                    SQLCmd.ExecuteNonQuery()
                End Using

            Catch ex As ThreadAbortException
                objTraceObject.Exception(ex)
                '   Do not log error
                Throw
            Catch ex As Exception
                objTraceObject.Exception(ex)

                ' The message again names Insert, matching every other insert routine in this
                ' class.
                Throw New ApplicationException("clsDbxDBSynch.Insert: Error inserting record to table ""xDBSynch"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

#End Region

#Region "Insert 5"

    ''' <summary>
    '''   Insert a record to table 'xDBSynch'
    ''' </summary>
    ''' <param name="scConnection">An open SQL connection.</param>
    ''' <param name="stTransaction">An active SQL transaction.</param>
    ''' <param name="guidDBSynchID">Required: FieldType (System.Data.SqlDbType.UniqueIdentifier).</param>
    ''' <param name="strDBSynchSiteName">Optional: FieldType (System.Data.SqlDbType.NVarChar).</param>
    ''' <param name="strDBSynchURL">Optional: FieldType (System.Data.SqlDbType.NVarChar).</param>
    ''' <param name="blnDBSynchIsClient">Optional: FieldType (System.Data.SqlDbType.Bit).</param>
    ''' <param name="blnDBSynchIsActive">Optional: FieldType (System.Data.SqlDbType.Bit).</param>
    ''' <param name="strDBSynchPassword">Optional: FieldType (System.Data.SqlDbType.NVarChar).</param>
    ''' <remarks></remarks>
    Friend Shared Sub Insert( _
        ByVal scConnection As SqlConnection, _
        ByVal stTransaction As SqlTransaction, _
        ByVal guidDBSynchID As System.Guid, _
        ByVal strDBSynchSiteName As String, _
        ByVal strDBSynchURL As String, _
        ByVal blnDBSynchIsClient As System.Nullable(Of Boolean), _
        ByVal blnDBSynchIsActive As System.Nullable(Of Boolean), _
        ByVal strDBSynchPassword As String _
    )

        ' Transactional variant: the insert becomes part of stTransaction, so it is only kept if
        ' the caller later commits.
        Using objTraceObject As New TraceObject
            Try
                Dim strSqlText As String
                strSqlText = "INSERT INTO [xDBSynch] ([DBSynchID], [DBSynchSiteName], [DBSynchURL], [DBSynchIsClient], [DBSynchIsActive], [DBSynchPassword]) VALUES (@DBSynchID, @DBSynchSiteName, @DBSynchURL, @DBSynchIsClient, @DBSynchIsActive, @DBSynchPassword)"
                ' Passing stTransaction enlists the command. The transaction must belong to
                ' scConnection, or ADO.NET throws when the command executes. Nothing is committed
                ' or rolled back here.
                Using SQLCmd As New SqlCommand(strSqlText, scConnection, stTransaction)
                    SQLCmd.CommandTimeout = 60
                    ' Parameters are built exactly as in the other typed overloads, with Nothing
                    ' strings and empty Nullables sent as DBNull.
                    SQLCmd.Parameters.Add("@DBSynchID", SqlDbType.UniqueIdentifier).Value = guidDBSynchID
                    If strDBSynchSiteName Is Nothing Then
                        SQLCmd.Parameters.Add("@DBSynchSiteName", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        SQLCmd.Parameters.Add("@DBSynchSiteName", SqlDbType.NVarChar).Value = strDBSynchSiteName
                    End If
                    If strDBSynchURL Is Nothing Then
                        SQLCmd.Parameters.Add("@DBSynchURL", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        SQLCmd.Parameters.Add("@DBSynchURL", SqlDbType.NVarChar).Value = strDBSynchURL
                    End If
                    If Not blnDBSynchIsClient.HasValue Then
                        SQLCmd.Parameters.Add("@DBSynchIsClient", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        SQLCmd.Parameters.Add("@DBSynchIsClient", SqlDbType.Bit).Value = blnDBSynchIsClient
                    End If
                    If Not blnDBSynchIsActive.HasValue Then
                        SQLCmd.Parameters.Add("@DBSynchIsActive", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        SQLCmd.Parameters.Add("@DBSynchIsActive", SqlDbType.Bit).Value = blnDBSynchIsActive
                    End If
                    If strDBSynchPassword Is Nothing Then
                        SQLCmd.Parameters.Add("@DBSynchPassword", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        SQLCmd.Parameters.Add("@DBSynchPassword", SqlDbType.NVarChar).Value = strDBSynchPassword
                    End If
                    ' A failure inside the transaction is not rolled back here. The exception
                    ' propagates, and the caller must roll back, or the transaction stays open
                    ' with whatever earlier statements it holds.
                    SQLCmd.ExecuteNonQuery()
                End Using

            Catch ex As ThreadAbortException
                objTraceObject.Exception(ex)
                '   Do not log error
                Throw
            Catch ex As Exception
                objTraceObject.Exception(ex)

                ' Wrapping does not touch the transaction object, so the caller's Catch can still
                ' roll back stTransaction.
                Throw New ApplicationException("clsDbxDBSynch.Insert: Error inserting record to table ""xDBSynch"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

#End Region

#Region "Insert 6"

    ''' <summary>
    '''   Insert a record to table 'xDBSynch' with manual keys specified
    ''' </summary>
    ''' <param name="scConnection">An open SQL connection.</param>
    ''' <param name="stTransaction">An active SQL transaction.</param>
    ''' <param name="drRow"></param>
    ''' <remarks></remarks>
    Friend Shared Sub InsertManualKeys( _
        ByVal scConnection As SqlConnection, _
        ByVal stTransaction As SqlTransaction, _
        ByVal drRow As GalneVan.clsDbxDBSynch.clsDrxDBSynch _
    )

        ' Row-based transactional variant. The row parameter is qualified with the enclosing class
        ' name, which names the same nested row type the other row overloads use.
        Using objTraceObject As New TraceObject
            Try
                Dim strSqlText As String
                strSqlText = "INSERT INTO [xDBSynch] ([DBSynchID], [DBSynchSiteName], [DBSynchURL], [DBSynchIsClient], [DBSynchIsActive], [DBSynchPassword]) VALUES (@DBSynchID, @DBSynchSiteName, @DBSynchURL, @DBSynchIsClient, @DBSynchIsActive, @DBSynchPassword)"
                ' As in the typed transactional overload, the command joins stTransaction on
                ' scConnection and leaves commit or rollback to the caller.
                Using SQLCmd As New SqlCommand(strSqlText, scConnection, stTransaction)
                    SQLCmd.CommandTimeout = 60
                    ' Every column, key included, is read from the row through the field-name
                    ' constants and passed through without conversion.
                    SQLCmd.Parameters.Add("@DBSynchID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNameDBSynchID)
                    SQLCmd.Parameters.Add("@DBSynchSiteName", SqlDbType.NVarChar).Value = drRow(FieldNameDBSynchSiteName)
                    SQLCmd.Parameters.Add("@DBSynchURL", SqlDbType.NVarChar).Value = drRow(FieldNameDBSynchURL)
                    SQLCmd.Parameters.Add("@DBSynchIsClient", SqlDbType.Bit).Value = drRow(FieldNameDBSynchIsClient)
                    SQLCmd.Parameters.Add("@DBSynchIsActive", SqlDbType.Bit).Value = drRow(FieldNameDBSynchIsActive)
                    SQLCmd.Parameters.Add("@DBSynchPassword", SqlDbType.NVarChar).Value = drRow(FieldNameDBSynchPassword)
                    SQLCmd.ExecuteNonQuery()
                End Using

            Catch ex As ThreadAbortException
                objTraceObject.Exception(ex)
                '   Do not log error
                Throw
            Catch ex As Exception
                objTraceObject.Exception(ex)

                ' Callers running several inserts in one transaction get this wrapper from
                ' whichever insert fails, and the InnerException identifies the server error.
                Throw New ApplicationException("clsDbxDBSynch.Insert: Error inserting record to table ""xDBSynch"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

#End Region

#Region "Update 1"

    ''' <summary>
    '''   Update a record in table 'xDBSynch'
    ''' </summary>
    ''' <param name="guidDBSynchID">Required: FieldType (System.Data.SqlDbType.UniqueIdentifier).</param>
    ''' <param name="strDBSynchSiteName">Optional: FieldType (System.Data.SqlDbType.NVarChar).</param>
    ''' <param name="strDBSynchURL">Optional: FieldType (System.Data.SqlDbType.NVarChar).</param>
    ''' <param name="blnDBSynchIsClient">Optional: FieldType (System.Data.SqlDbType.Bit).</param>
    ''' <param name="blnDBSynchIsActive">Optional: FieldType (System.Data.SqlDbType.Bit).</param>
    ''' <param name="strDBSynchPassword">Optional: FieldType (System.Data.SqlDbType.NVarChar).</param>
    ''' <remarks></remarks>
    Friend Shared Sub Update( _
        ByVal guidDBSynchID As System.Guid, _
        ByVal strDBSynchSiteName As String, _
        ByVal strDBSynchURL As String, _
        ByVal blnDBSynchIsClient As System.Nullable(Of Boolean), _
        ByVal blnDBSynchIsActive As System.Nullable(Of Boolean), _
        ByVal strDBSynchPassword As String _
    )

        ' Full-row update that opens its own connection, so it commits independently of any caller
        ' transaction.
        Using objTraceObject As New TraceObject
            Try
                ' Every non-key column is overwritten. A Nothing argument sets that column to NULL
                ' rather than leaving it unchanged, so partial changes need the ParamArray
                ' overload.
                Dim strSqlText As String _
                    = "UPDATE [xDBSynch] SET [DBSynchSiteName] = @DBSynchSiteName, [DBSynchURL] = @DBSynchURL, [DBSynchIsClient] = @DBSynchIsClient, [DBSynchIsActive] = @DBSynchIsActive, [DBSynchPassword] = @DBSynchPassword WHERE [DBSynchID] = @DBSynchID"
                Using SQLConn As New SqlConnection(g_strConnectionString)
                    SQLConn.Open()
                    Using SQLCmd As New SqlCommand(strSqlText, SQLConn)
                        SQLCmd.CommandTimeout = 60
                        ' The key is used only in the WHERE clause, so this method cannot change a
                        ' record's DBSynchID.
                        SQLCmd.Parameters.Add("@DBSynchID", SqlDbType.UniqueIdentifier).Value = guidDBSynchID
                        ' The same Nothing to DBNull mapping as in the typed inserts applies,
                        ' which is what turns an omitted value into a NULL column.
                        If strDBSynchSiteName Is Nothing Then
                            SQLCmd.Parameters.Add("@DBSynchSiteName", SqlDbType.NVarChar).Value = DBNull.Value
                        Else
                            SQLCmd.Parameters.Add("@DBSynchSiteName", SqlDbType.NVarChar).Value = strDBSynchSiteName
                        End If
                        If strDBSynchURL Is Nothing Then
                            SQLCmd.Parameters.Add("@DBSynchURL", SqlDbType.NVarChar).Value = DBNull.Value
                        Else
                            SQLCmd.Parameters.Add("@DBSynchURL", SqlDbType.NVarChar).Value = strDBSynchURL
                        End If
                        If Not blnDBSynchIsClient.HasValue Then
                            SQLCmd.Parameters.Add("@DBSynchIsClient", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            SQLCmd.Parameters.Add("@DBSynchIsClient", SqlDbType.Bit).Value = blnDBSynchIsClient
                        End If
                        If Not blnDBSynchIsActive.HasValue Then
                            SQLCmd.Parameters.Add("@DBSynchIsActive", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            SQLCmd.Parameters.Add("@DBSynchIsActive", SqlDbType.Bit).Value = blnDBSynchIsActive
                        End If
                        If strDBSynchPassword Is Nothing Then
                            SQLCmd.Parameters.Add("@DBSynchPassword", SqlDbType.NVarChar).Value = DBNull.Value
                        Else
                            SQLCmd.Parameters.Add("@DBSynchPassword", SqlDbType.NVarChar).Value = strDBSynchPassword
                        End If
                        ' The affected-row count is discarded. An ID with no matching record
                        ' updates zero rows and raises no error, so callers cannot tell a missing
                        ' record from a successful update.
                        SQLCmd.ExecuteNonQuery()
                    End Using
                    SQLConn.Close()
                End Using

            Catch ex As ThreadAbortException
                objTraceObject.Exception(ex)
                '   Do not log error
                Throw
            Catch ex As Exception
                objTraceObject.Exception(ex)

                ' Update failures carry the Update prefix and the original exception as
                ' InnerException, the same pattern the inserts use.
                Throw New ApplicationException("clsDbxDBSynch.Update: Error updating record in table ""xDBSynch"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

#End Region

#Region "Update 2"

    ''' <summary>
    '''   Update a record in table 'xDBSynch'
    ''' </summary>
    ''' <param name="drRow"></param>
    ''' <remarks></remarks>
    Friend Shared Sub Update( _
        ByVal drRow As clsDrxDBSynch _
    )

        ' Row-based full update. It looks up the record by the row's DBSynchID and replaces all
        ' five other columns with the row's values.
        Using objTraceObject As New TraceObject
            Try
                ' Same statement as the typed full update, so the row must carry every column, not
                ' just the changed ones.
                Dim strSqlText As String _
                    = "UPDATE [xDBSynch] SET [DBSynchSiteName] = @DBSynchSiteName, [DBSynchURL] = @DBSynchURL, [DBSynchIsClient] = @DBSynchIsClient, [DBSynchIsActive] = @DBSynchIsActive, [DBSynchPassword] = @DBSynchPassword WHERE [DBSynchID] = @DBSynchID"
                Using SQLConn As New SqlConnection(g_strConnectionString)
                    SQLConn.Open()
                    Using SQLCmd As New SqlCommand(strSqlText, SQLConn)
                        SQLCmd.CommandTimeout = 60
                        ' The key comes from the row, so the row's DBSynchID decides which record
                        ' changes. The remaining values are passed through with no DBNull mapping.
                        SQLCmd.Parameters.Add("@DBSynchID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNameDBSynchID)
                        SQLCmd.Parameters.Add("@DBSynchSiteName", SqlDbType.NVarChar).Value = drRow(FieldNameDBSynchSiteName)
                        SQLCmd.Parameters.Add("@DBSynchURL", SqlDbType.NVarChar).Value = drRow(FieldNameDBSynchURL)
                        SQLCmd.Parameters.Add("@DBSynchIsClient", SqlDbType.Bit).Value = drRow(FieldNameDBSynchIsClient)
                        SQLCmd.Parameters.Add("@DBSynchIsActive", SqlDbType.Bit).Value = drRow(FieldNameDBSynchIsActive)
                        SQLCmd.Parameters.Add("@DBSynchPassword", SqlDbType.NVarChar).Value = drRow(FieldNameDBSynchPassword)
                        ' As with the typed update, a key that matches no record silently changes
                        ' nothing.
                        SQLCmd.ExecuteNonQuery()
                    End Using
                    SQLConn.Close()
                End Using

            Catch ex As ThreadAbortException
                objTraceObject.Exception(ex)
                '   Do not log error
                Throw
            Catch ex As Exception
                objTraceObject.Exception(ex)

                Throw New ApplicationException("clsDbxDBSynch.Update: Error updating record in table ""xDBSynch"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

#End Region

#Region "Update 3"

    ''' <summary>
    '''   Update a record in table 'xDBSynch' with specified SqlParameters.
    ''' </summary>
    ''' <param name="guidDBSynchID">Required: FieldType (System.Data.SqlDbType.UniqueIdentifier).</param>
    ''' <param name="aspParams">SqlParameters to update in table (In the form @FieldName).</param>
    ''' <remarks>Use constants for FieldNames to avoid spelling errors.</remarks>
    Friend Shared Sub Update( _
        ByVal guidDBSynchID As System.Guid, _
        ByVal ParamArray aspParams() As SqlParameter _
    )

        ' Partial update that builds its SET clause from the names of the parameters the caller
        ' passes.
        Using objTraceObject As New TraceObject

            Dim strSqlText As String
            ' Collects one "[Column] = @Column" fragment per caller parameter, in the order the
            ' parameters were given.
            Dim lstrSqlParamSetStrings As New List(Of String)

            Try
                '   Build list of field sets
                For Each spParam As SqlParameter In aspParams
                    ' This check sits inside the Try, so its ApplicationException is caught by the
                    ' general Catch and wrapped again. Passing "DBSynchURL" yields
                    ' "clsDbxDBSynch.Update: Error updating record in table "xDBSynch": Parameter
                    ' name missing leading '@'. Parameter: DBSynchURL", and no connection is
                    ' opened.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' The column name is the parameter name without its leading '@'. For example,
                    ' "@DBSynchURL" becomes "[DBSynchURL] = @DBSynchURL". TrimStart removes every
                    ' leading '@', so "@@X" maps to column [X] while still binding as "@@X".
                    lstrSqlParamSetStrings.Add("[" & spParam.ParameterName.TrimStart(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next

                ' With "@DBSynchURL" and "@DBSynchIsActive", the statement is "UPDATE [xDBSynch]
                ' SET [DBSynchURL] = @DBSynchURL, [DBSynchIsActive] = @DBSynchIsActive WHERE
                ' [DBSynchID] = @DBSynchID". With no parameters, the SET list is empty, the server
                ' rejects the statement, and the error arrives wrapped in ApplicationException.
                strSqlText = "UPDATE [xDBSynch] SET " & String.Join(", ", lstrSqlParamSetStrings.ToArray()) & " WHERE [DBSynchID] = @DBSynchID"

                Using SQLConn As New SqlConnection(g_strConnectionString)
                    SQLConn.Open()
                    Using SQLCmd As New SqlCommand(strSqlText, SQLConn)
                        SQLCmd.CommandTimeout = 60
                        ' The key parameter is added here by the method, so callers pass only the
                        ' columns to change. Its type and value do not depend on the caller's
                        ' parameters.
                        SQLCmd.Parameters.Add("@DBSynchID", SqlDbType.UniqueIdentifier).Value = guidDBSynchID
                        ' The caller's own SqlParameter objects are attached, with whatever types
                        ' and values they carry. ADO.NET allows a SqlParameter in only one
                        ' collection at a time, so an instance still attached to another command
                        ' fails here.
                        SQLCmd.Parameters.AddRange(aspParams)
                        ' Only the named columns change, and all others keep their stored values.
                        ' As with the other updates, zero matched rows is not reported.
                        SQLCmd.ExecuteNonQuery()
                    End Using
                    SQLConn.Close()
                End Using

            Catch ex As ThreadAbortException
                objTraceObject.Exception(ex)
                '   Do not log error
                Throw
            Catch ex As Exception
                objTraceObject.Exception(ex)

                ' Both the missing-'@' error and any server error end up behind this prefix, so
                ' the InnerException shows which one occurred.
                Throw New ApplicationException("clsDbxDBSynch.Update: Error updating record in table ""xDBSynch"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

#End Region

End Class
