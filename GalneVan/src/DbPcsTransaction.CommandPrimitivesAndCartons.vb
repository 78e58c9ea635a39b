' Builds the ADO.NET commands that read and write the [Transaction] table and turns reader rows
' into DbPcsTransaction objects through its reader constructor. Single-row work runs through the
' select, count, insert, update and delete factories, while bulk work runs through a MERGE or
' join-delete against a session temp table [#Source]. A caller has to create and fill [#Source] on
' the same connection before running the bulk commands, and remove it afterwards with
' DropSourceTempTable. The carton queries join [CartonDetails] to find cartons, their packets, or
' loose stock that belongs to no carton.
Imports System.ServiceModel
Imports Newtonsoft.Json
Imports Valtatia.Logging
Imports System.ComponentModel
Imports System.Data.OleDb
Imports System.Data.SqlClient

Partial Public Class DbPcsTransaction
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' CommandTimeout counts seconds, so 30 allows 30 seconds per command. The Get
    ''' methods below do not set it and use the SqlCommand default of 30 seconds.
    ''' </summary>
    Public Const SQLTIMEOUT As Integer = 30

#Region "SQL Helpers"
    ''' <summary>
    ''' Name of a source-only column in the bulk merge. The MERGE update branch rewrites a matched
    ''' row only when this column is 1, so rows with 0 or NULL are left as they are.
    ''' </summary>
    Protected Const BULK_MERGE_MODIFIED_FLAG_FIELD As String = "__MODIFIED__"

    ''' <summary>
    ''' [#Source] is a local temp table, seen only by the session that created it, so this must run
    ''' on the same connection as the bulk commands. DROP TABLE raises an error if the table is gone
    ''' or was never created.
    ''' </summary>
    Protected Shared Sub DropSourceTempTable(scConnection As SqlConnection, stTransaction As SqlTransaction)
        Dim strDeleteSql As String =
            "DROP TABLE [#Source]"
        Using scCommand As New SqlCommand(strDeleteSql, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            scCommand.ExecuteNonQuery()
        End Using
    End Sub
#Region "Type Factories"
    ''' <summary>
    ''' Gives the row layout for filling [#Source] before CreateBulkMerge. Column names must match
    ''' the s.[...] references in the MERGE text. TransactionRowVersion is left out because the
    ''' server produces it.
    ''' </summary>
    Protected Shared Function CreateBulkMergeTable() As DataTable
        Dim dtSource As New DataTable("Transaction")

        dtSource.Columns.Add("fldTransactionID", GetType(Long))
        dtSource.Columns.Add("fldProductCode", GetType(String))
        dtSource.Columns.Add("fldGradeCode", GetType(String))
        dtSource.Columns.Add("fldTransactionFresh", GetType(Boolean))
        dtSource.Columns.Add("fldPackageCode", GetType(String))
        dtSource.Columns.Add("fldTransactionDateTime", GetType(Date))
        dtSource.Columns.Add("fldTransactionExpiryOffset", GetType(Integer))
        dtSource.Columns.Add("fldTransactionExpiryDate", GetType(Date))
        dtSource.Columns.Add("fldTransactionPieces", GetType(Integer))
        dtSource.Columns.Add("fldTransactionNetWeight", GetType(Decimal))
        dtSource.Columns.Add("fldTransactionExport", GetType(Boolean))
        dtSource.Columns.Add("fldOperatorCode", GetType(Short))
        dtSource.Columns.Add("fldTransactionCarton", GetType(Boolean))
        dtSource.Columns.Add("fldProductEAN", GetType(Long))
        dtSource.Columns.Add("fldTransactionStateID", GetType(Long))
        dtSource.Columns.Add("fldTransactionSold", GetType(Boolean))
        dtSource.Columns.Add("fldTransactionPC", GetType(String))
        dtSource.Columns.Add("fldBatchID", GetType(Long))
        dtSource.Columns.Add("fldTrasnactionMark", GetType(Boolean))
        dtSource.Columns.Add("fldTrasnactionNote", GetType(String))
        dtSource.Columns.Add("fldTransactionSupplier", GetType(String))
        dtSource.Columns.Add("fldTransactionTareWeight", GetType(Decimal))
        dtSource.Columns.Add("fldTransactionCustomer", GetType(String))
        dtSource.Columns.Add("fldTransactionPrice", GetType(Decimal))
        dtSource.Columns.Add("fldExternalSerial", GetType(String))
        dtSource.Columns.Add("fldIsProcessed", GetType(Boolean))
        dtSource.Columns.Add("fldTransactionActualWeight", GetType(Decimal))
        dtSource.Columns.Add("fldTransactionSubOp", GetType(Boolean))
        dtSource.Columns.Add("NonTraceableNote", GetType(String))
        dtSource.Columns.Add("StockQty", GetType(Decimal))
        dtSource.Columns.Add("StockConsumed", GetType(Decimal))
        dtSource.Columns.Add("fldTransactionOrderID", GetType(Integer))
        dtSource.Columns.Add("fldKillNumber", GetType(Long))
        dtSource.Columns.Add("fldTemperature", GetType(Decimal))
        dtSource.Columns.Add("ProcessorID", GetType(Long))
        dtSource.Columns.Add("ExternalBatchId", GetType(String))
        ' Set this to True on each row that should be written back when the merge runs with the
        ' update branch on.
        dtSource.Columns.Add(BULK_MERGE_MODIFIED_FLAG_FIELD, GetType(Boolean))

        Return dtSource
    End Function
    ''' <summary>
    ''' One-column layout for [#Source] when CreateBulkDelete is used, because that command only
    ''' joins on fldTransactionID.
    ''' </summary>
    Protected Shared Function CreateBulkDeleteTable() As DataTable
        Dim dtSource As New DataTable("Transaction")

        dtSource.Columns.Add("fldTransactionID", GetType(Long))

        Return dtSource
    End Function
    ''' <summary>
    ''' ExecuteScalar returns the first column of the first row, Nothing when there are no rows, and
    ''' DBNull.Value when that cell is SQL NULL. Callers must handle all three cases.
    ''' </summary>
    Protected Shared Function LoadFromScalar(scCommand As SqlCommand) As Object
        Return scCommand.ExecuteScalar()
    End Function
    ''' <summary>
    ''' Returns Nothing when the query yields no rows. Any rows after the first are ignored, so
    ''' joins that repeat a row still give one object.
    ''' </summary>
    Protected Shared Function LoadFromCommand(scCommand As SqlCommand) As DbPcsTransaction
        Dim objEntity As DbPcsTransaction = Nothing

        Using drReader As SqlDataReader = scCommand.ExecuteReader()
            Try
                If drReader.Read Then
                    objEntity = New DbPcsTransaction(drReader)
                End If
            Finally
                drReader.Close()
            End Try
        End Using

        Return objEntity
    End Function
    ''' <summary>
    ''' Materialises every row in reader order. When nothing matches it returns an empty list, never
    ''' Nothing.
    ''' </summary>
    Protected Shared Function LoadFromCommandList(scCommand As SqlCommand) As List(Of DbPcsTransaction)
        Dim lstEntities As New List(Of DbPcsTransaction)

        Using drReader As SqlDataReader = scCommand.ExecuteReader()
            Try
                While drReader.Read
                    lstEntities.Add(New DbPcsTransaction(drReader))
                End While
            Finally
                drReader.Close()
            End Try
        End Using

        Return lstEntities
    End Function
#End Region
#Region "SQL Command Factories"
    ''' <summary>
    ''' Wraps name, type and value in one parameter. To send SQL NULL, pass DBNull.Value: in ADO.NET
    ''' a Nothing value is treated as not supplied.
    ''' </summary>
    Protected Shared Function CreateParam(strName As String, sdtType As SqlDbType, objValue As Object) As SqlParameter
        Return New SqlParameter(strName, sdtType) With {.Value = objValue}
    End Function
    ''' <summary>
    ''' Each WHERE fragment is pasted into the SQL as raw text, so any value inside it must go
    ''' through a named parameter in aspParams, never through string building.
    ''' </summary>
    Protected Shared Function CreateCount(astrWhere As String(), aspParams As SqlParameter(), scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Dim strSql As String
        strSql = "SELECT COUNT(*)" & vbNewLine &
                 "FROM [Transaction]"

        ' Each fragment is wrapped in parentheses and the fragments are joined with AND, so OR
        ' inside one fragment stays local. For example, {"fldBatchID = @b", "fldSold = 0 OR
        ' fldSold IS NULL"} becomes WHERE (fldBatchID = @b) AND (fldSold = 0 OR fldSold IS NULL).
        If (Not astrWhere Is Nothing) AndAlso (astrWhere.Length > 0) Then
            strSql &= vbNewLine &
                      "WHERE (" & String.Join(")" & vbNewLine & "AND (", astrWhere) & ")"
        End If

        Dim scResult As New SqlCommand(strSql, scConnection, stTransaction)

        scResult.CommandTimeout = SQLTIMEOUT

        ' A SqlParameter can belong to only one command's collection at a time, so the same
        ' instances cannot be passed to a second command while this one holds them.
        If (Not aspParams Is Nothing) AndAlso (aspParams.Length > 0) Then
            scResult.Parameters.AddRange(aspParams)
        End If

        Return scResult
    End Function
    Protected Shared Function CreateSelect(astrWhere As String(), aspParams As SqlParameter(), astrSort As String(), scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        ' Passes -1 so the SQL has no TOP clause and every matching row is returned.
        Return CreateSelect(astrWhere, aspParams, astrSort, -1, scConnection, stTransaction)
    End Function
    Protected Shared Function CreateSelect(astrWhere As String(), aspParams As SqlParameter(), astrSort As String(), intLimit As Integer, scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Dim strSql As String

        ' Any negative limit means no TOP. A limit of 0 gives TOP (0), which returns no rows at
        ' all. A limit of 5 gives SELECT TOP (5).
        If (intLimit < 0) Then
            strSql = "SELECT "
        Else
            strSql = "SELECT TOP (" & intLimit & ") "
        End If

        strSql &= "[fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionTareWeight], [fldTransactionCustomer], [fldTransactionPrice], [fldExternalSerial], [fldIsProcessed], [fldTransactionActualWeight], [fldTransactionSubOp], [NonTraceableNote], [StockQty], [StockConsumed], [fldTransactionOrderID], [fldKillNumber], [fldTemperature], [ProcessorID], [ExternalBatchId], [TransactionRowVersion]" & vbNewLine &
                  "FROM [Transaction]"

        If (Not astrWhere Is Nothing) AndAlso (astrWhere.Length > 0) Then
            strSql &= vbNewLine &
                      "WHERE (" & String.Join(")" & vbNewLine & "AND (", astrWhere) & ")"
        End If

        ' Sort entries are raw SQL joined by commas, for example {"[fldTransactionDateTime] DESC",
        ' "[fldTransactionID]"}. Without them the row order is whatever the server picks, which
        ' matters when a TOP limit is set.
        If (Not astrSort Is Nothing) AndAlso (astrSort.Length > 0) Then
            strSql &= vbNewLine &
                      "ORDER BY " & String.Join(", ", astrSort)
        End If

        Dim scResult As New SqlCommand(strSql, scConnection, stTransaction)

        scResult.CommandTimeout = SQLTIMEOUT

        If (Not aspParams Is Nothing) AndAlso (aspParams.Length > 0) Then
            scResult.Parameters.AddRange(aspParams)
        End If

        Return scResult
    End Function
    Protected Shared Function CreateInsert(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Dim strInsertSql As String =
            "DECLARE @Output TABLE([fldTransactionID] BIGINT, [TransactionRowVersion] VARBINARY(8));" & vbNewLine &
            "INSERT INTO [Transaction] ([fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionTareWeight], [fldTransactionCustomer], [fldTransactionPrice], [fldExternalSerial], [fldIsProcessed], [fldTransactionActualWeight], [fldTransactionSubOp], [NonTraceableNote], [StockQty], [StockConsumed], [fldTransactionOrderID], [fldKillNumber], [fldTemperature], [ProcessorID], [ExternalBatchId])" & vbNewLine &
            "OUTPUT INSERTED.[fldTransactionID], INSERTED.[TransactionRowVersion] INTO @Output" & vbNewLine &
            "VALUES (@fldProductCode, @fldGradeCode, @fldTransactionFresh, @fldPackageCode, @fldTransactionDateTime, @fldTransactionExpiryOffset, @fldTransactionExpiryDate, @fldTransactionPieces, @fldTransactionNetWeight, @fldTransactionExport, @fldOperatorCode, @fldTransactionCarton, @fldProductEAN, @fldTransactionStateID, @fldTransactionSold, @fldTransactionPC, @fldBatchID, @fldTrasnactionMark, @fldTrasnactionNote, @fldTransactionSupplier, @fldTransactionTareWeight, @fldTransactionCustomer, @fldTransactionPrice, @fldExternalSerial, @fldIsProcessed, @fldTransactionActualWeight, @fldTransactionSubOp, @NonTraceableNote, @StockQty, @StockConsumed, @fldTransactionOrderID, @fldKillNumber, @fldTemperature, @ProcessorID, @ExternalBatchId);" & vbNewLine &
            "SELECT * FROM @Output"

        Dim scResult As New SqlCommand(strInsertSql, scConnection, stTransaction) With {
            .CommandTimeout = SQLTIMEOUT
        }
        ' Parameters are declared with no values so one command can be reused per row. The caller
        ' sets every value before each run, and all of them must be set or the statement fails.
        scResult.Parameters.Add("@fldProductCode", SqlDbType.VarChar)
        scResult.Parameters.Add("@fldGradeCode", SqlDbType.VarChar)
        scResult.Parameters.Add("@fldTransactionFresh", SqlDbType.Bit)
        scResult.Parameters.Add("@fldPackageCode", SqlDbType.VarChar)
        scResult.Parameters.Add("@fldTransactionDateTime", SqlDbType.DateTime)
        scResult.Parameters.Add("@fldTransactionExpiryOffset", SqlDbType.Int)
        scResult.Parameters.Add("@fldTransactionExpiryDate", SqlDbType.DateTime)
        scResult.Parameters.Add("@fldTransactionPieces", SqlDbType.Int)
        scResult.Parameters.Add("@fldTransactionNetWeight", SqlDbType.Money)
        scResult.Parameters.Add("@fldTransactionExport", SqlDbType.Bit)
        scResult.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt)
        scResult.Parameters.Add("@fldTransactionCarton", SqlDbType.Bit)
        scResult.Parameters.Add("@fldProductEAN", SqlDbType.BigInt)
        scResult.Parameters.Add("@fldTransactionStateID", SqlDbType.BigInt)
        scResult.Parameters.Add("@fldTransactionSold", SqlDbType.Bit)
        scResult.Parameters.Add("@fldTransactionPC", SqlDbType.VarChar)
        scResult.Parameters.Add("@fldBatchID", SqlDbType.BigInt)
        scResult.Parameters.Add("@fldTrasnactionMark", SqlDbType.Bit)
        scResult.Parameters.Add("@fldTrasnactionNote", SqlDbType.VarChar)
        scResult.Parameters.Add("@fldTransactionSupplier", SqlDbType.VarChar)
        scResult.Parameters.Add("@fldTransactionTareWeight", SqlDbType.Money)
        scResult.Parameters.Add("@fldTransactionCustomer", SqlDbType.VarChar)
        scResult.Parameters.Add("@fldTransactionPrice", SqlDbType.SmallMoney)
        scResult.Parameters.Add("@fldExternalSerial", SqlDbType.NVarChar)
        scResult.Parameters.Add("@fldIsProcessed", SqlDbType.Bit)
        scResult.Parameters.Add("@fldTransactionActualWeight", SqlDbType.Decimal)
        scResult.Parameters.Add("@fldTransactionSubOp", SqlDbType.Bit)
        scResult.Parameters.Add("@NonTraceableNote", SqlDbType.VarChar)
        scResult.Parameters.Add("@StockQty", SqlDbType.Decimal)
        scResult.Parameters.Add("@StockConsumed", SqlDbType.Decimal)
        scResult.Parameters.Add("@fldTransactionOrderID", SqlDbType.Int)
        scResult.Parameters.Add("@fldKillNumber", SqlDbType.BigInt)
        scResult.Parameters.Add("@fldTemperature", SqlDbType.Decimal)
        scResult.Parameters.Add("@ProcessorID", SqlDbType.BigInt)
        scResult.Parameters.Add("@ExternalBatchId", SqlDbType.NVarChar)

        Return scResult
    End Function
    ''' <summary>
    ''' The WHERE clause filters only on fldTransactionID, so the stored row version is not
    ''' compared. The result set has one row with the new version, or no rows when the ID does not
    ''' exist, which is how a caller can tell the row was missing.
    ''' </summary>
    Protected Shared Function CreateUpdate(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Dim strUpdateSql As String =
            "DECLARE @Output TABLE([TransactionRowVersion] VARBINARY(8));" & vbNewLine &
            "UPDATE [Transaction]" & vbNewLine &
            "SET [fldProductCode] = @fldProductCode, [fldGradeCode] = @fldGradeCode, [fldTransactionFresh] = @fldTransactionFresh, [fldPackageCode] = @fldPackageCode, [fldTransactionDateTime] = @fldTransactionDateTime, [fldTransactionExpiryOffset] = @fldTransactionExpiryOffset, [fldTransactionExpiryDate] = @fldTransactionExpiryDate, [fldTransactionPieces] = @fldTransactionPieces, [fldTransactionNetWeight] = @fldTransactionNetWeight, [fldTransactionExport] = @fldTransactionExport, [fldOperatorCode] = @fldOperatorCode, [fldTransactionCarton] = @fldTransactionCarton, [fldProductEAN] = @fldProductEAN, [fldTransactionStateID] = @fldTransactionStateID, [fldTransactionSold] = @fldTransactionSold, [fldTransactionPC] = @fldTransactionPC, [fldBatchID] = @fldBatchID, [fldTrasnactionMark] = @fldTrasnactionMark, [fldTrasnactionNote] = @fldTrasnactionNote, [fldTransactionSupplier] = @fldTransactionSupplier, [fldTransactionTareWeight] = @fldTransactionTareWeight, [fldTransactionCustomer] = @fldTransactionCustomer, [fldTransactionPrice] = @fldTransactionPrice, [fldExternalSerial] = @fldExternalSerial, [fldIsProcessed] = @fldIsProcessed, [fldTransactionActualWeight] = @fldTransactionActualWeight, [fldTransactionSubOp] = @fldTransactionSubOp, [NonTraceableNote] = @NonTraceableNote, [StockQty] = @StockQty, [StockConsumed] = @StockConsumed, [fldTransactionOrderID] = @fldTransactionOrderID, [fldKillNumber] = @fldKillNumber, [fldTemperature] = @fldTemperature, [ProcessorID] = @ProcessorID, [ExternalBatchId] = @ExternalBatchId" & vbNewLine &
            "OUTPUT INSERTED.[TransactionRowVersion] INTO @Output" & vbNewLine &
            "WHERE [fldTransactionID] = @fldTransactionID;" & vbNewLine &
            "SELECT * FROM @Output"

        Dim scResult As New SqlCommand(strUpdateSql, scConnection, stTransaction) With {
            .CommandTimeout = SQLTIMEOUT
        }
        ' The key parameter is declared first, but SqlClient binds parameters by name, so their
        ' order in the collection does not affect the SQL.
        scResult.Parameters.Add("@fldTransactionID", SqlDbType.BigInt)
        scResult.Parameters.Add("@fldProductCode", SqlDbType.VarChar)
        scResult.Parameters.Add("@fldGradeCode", SqlDbType.VarChar)
        scResult.Parameters.Add("@fldTransactionFresh", SqlDbType.Bit)
        scResult.Parameters.Add("@fldPackageCode", SqlDbType.VarChar)
        scResult.Parameters.Add("@fldTransactionDateTime", SqlDbType.DateTime)
        scResult.Parameters.Add("@fldTransactionExpiryOffset", SqlDbType.Int)
        scResult.Parameters.Add("@fldTransactionExpiryDate", SqlDbType.DateTime)
        scResult.Parameters.Add("@fldTransactionPieces", SqlDbType.Int)
        scResult.Parameters.Add("@fldTransactionNetWeight", SqlDbType.Money)
        scResult.Parameters.Add("@fldTransactionExport", SqlDbType.Bit)
        scResult.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt)
        scResult.Parameters.Add("@fldTransactionCarton", SqlDbType.Bit)
        scResult.Parameters.Add("@fldProductEAN", SqlDbType.BigInt)
        scResult.Parameters.Add("@fldTransactionStateID", SqlDbType.BigInt)
        scResult.Parameters.Add("@fldTransactionSold", SqlDbType.Bit)
        scResult.Parameters.Add("@fldTransactionPC", SqlDbType.VarChar)
        scResult.Parameters.Add("@fldBatchID", SqlDbType.BigInt)
        scResult.Parameters.Add("@fldTrasnactionMark", SqlDbType.Bit)
        scResult.Parameters.Add("@fldTrasnactionNote", SqlDbType.VarChar)
        scResult.Parameters.Add("@fldTransactionSupplier", SqlDbType.VarChar)
        scResult.Parameters.Add("@fldTransactionTareWeight", SqlDbType.Money)
        scResult.Parameters.Add("@fldTransactionCustomer", SqlDbType.VarChar)
        scResult.Parameters.Add("@fldTransactionPrice", SqlDbType.SmallMoney)
        scResult.Parameters.Add("@fldExternalSerial", SqlDbType.NVarChar)
        scResult.Parameters.Add("@fldIsProcessed", SqlDbType.Bit)
        scResult.Parameters.Add("@fldTransactionActualWeight", SqlDbType.Decimal)
        scResult.Parameters.Add("@fldTransactionSubOp", SqlDbType.Bit)
        scResult.Parameters.Add("@NonTraceableNote", SqlDbType.VarChar)
        scResult.Parameters.Add("@StockQty", SqlDbType.Decimal)
        scResult.Parameters.Add("@StockConsumed", SqlDbType.Decimal)
        scResult.Parameters.Add("@fldTransactionOrderID", SqlDbType.Int)
        scResult.Parameters.Add("@fldKillNumber", SqlDbType.BigInt)
        scResult.Parameters.Add("@fldTemperature", SqlDbType.Decimal)
        scResult.Parameters.Add("@ProcessorID", SqlDbType.BigInt)
        scResult.Parameters.Add("@ExternalBatchId", SqlDbType.NVarChar)

        Return scResult
    End Function
    ''' <summary>
    ''' Returns no result set. ExecuteNonQuery reports the rows removed, which is 0 for an unknown
    ''' ID and at most 1 when the ID is unique.
    ''' </summary>
    Protected Shared Function CreateDelete(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Dim strDeleteSql As String =
            "DELETE FROM [Transaction]" & vbNewLine &
            "WHERE [fldTransactionID] = @fldTransactionID"

        Dim scResult As New SqlCommand(strDeleteSql, scConnection, stTransaction) With {
            .CommandTimeout = SQLTIMEOUT
        }
        scResult.Parameters.Add("@fldTransactionID", SqlDbType.BigInt)

        Return scResult
    End Function
#End Region
#Region "Bulk MERGE factory"
    ''' <summary>
    ''' Merges the rows in [#Source] into [Transaction]. Each flag turns one WHEN branch on. No
    ''' parameters are attached here, so partition values needed by the delete branch must be added
    ''' by the caller. The caller reads one result row per affected target row, giving ID, row
    ''' version, action and source index.
    ''' </summary>
    Protected Shared Function CreateBulkMerge(blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, astrPartitionFields As String(), scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Dim strMergeSql As String =
            "DECLARE @Output TABLE([fldTransactionID] BIGINT, [TransactionRowVersion] VARBINARY(8), [__Action__] NVARCHAR(10), [__RecordIndex__] BIGINT);" & vbNewLine &
            "MERGE INTO [Transaction] AS d" & vbNewLine &
            "USING [#Source] AS s" & vbNewLine &
            "ON (((d.[fldTransactionID] IS NOT NULL AND s.[fldTransactionID] IS NOT NULL AND d.[fldTransactionID] = s.[fldTransactionID]) OR (d.[fldTransactionID] IS NULL AND s.[fldTransactionID] IS NULL)))" & vbNewLine

        ' Partition fields add extra equality terms to ON. For example, {"fldBatchID"} appends AND
        ' (d.[fldBatchID] = s.[fldBatchID]), so a source row only matches a target row in the same
        ' batch.
        If (Not astrPartitionFields Is Nothing) AndAlso (astrPartitionFields.Length > 0) Then
            strMergeSql &= "AND (" & String.Join(") AND (", astrPartitionFields.Select(Function(strField) "d." & EscapeSqlName(strField) & " = s." & EscapeSqlName(strField)).ToArray) & ")" & vbNewLine
        End If

        ' Source rows with no match are inserted and get a server-generated ID. A source row with
        ' NULL fldTransactionID matches only target rows whose ID is also NULL, so when none exist
        ' it lands here.
        If blnInsert Then
            strMergeSql &= "WHEN NOT MATCHED BY TARGET" & vbNewLine
            strMergeSql &= "    THEN INSERT ([fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionTareWeight], [fldTransactionCustomer], [fldTransactionPrice], [fldExternalSerial], [fldIsProcessed], [fldTransactionActualWeight], [fldTransactionSubOp], [NonTraceableNote], [StockQty], [StockConsumed], [fldTransactionOrderID], [fldKillNumber], [fldTemperature], [ProcessorID], [ExternalBatchId])" & vbNewLine
            strMergeSql &= "    VALUES (s.[fldProductCode], s.[fldGradeCode], s.[fldTransactionFresh], s.[fldPackageCode], s.[fldTransactionDateTime], s.[fldTransactionExpiryOffset], s.[fldTransactionExpiryDate], s.[fldTransactionPieces], s.[fldTransactionNetWeight], s.[fldTransactionExport], s.[fldOperatorCode], s.[fldTransactionCarton], s.[fldProductEAN], s.[fldTransactionStateID], s.[fldTransactionSold], s.[fldTransactionPC], s.[fldBatchID], s.[fldTrasnactionMark], s.[fldTrasnactionNote], s.[fldTransactionSupplier], s.[fldTransactionTareWeight], s.[fldTransactionCustomer], s.[fldTransactionPrice], s.[fldExternalSerial], s.[fldIsProcessed], s.[fldTransactionActualWeight], s.[fldTransactionSubOp], s.[NonTraceableNote], s.[StockQty], s.[StockConsumed], s.[fldTransactionOrderID], s.[fldKillNumber], s.[fldTemperature], s.[ProcessorID], s.[ExternalBatchId])" & vbNewLine
        End If
        ' Partition fields matter most here. They decide which target rows that are absent from
        ' [#Source] may be deleted.
        If blnDelete Then
            If (Not astrPartitionFields Is Nothing) AndAlso (astrPartitionFields.Length > 0) Then
                ' Each partition field also needs a parameter named @ plus the raw field name, for
                ' example @fldBatchID, which limits deletion to target rows in that partition. The
                ' name is not escaped, so the field name must be a valid parameter name.
                strMergeSql &= "WHEN NOT MATCHED BY SOURCE AND (" & String.Join(") AND (", astrPartitionFields.Select(Function(strField) "d." & EscapeSqlName(strField) & " = @" & strField).ToArray) & ")" & vbNewLine
            Else
                ' With no partition fields, every row of [Transaction] that is absent from
                ' [#Source] is deleted. The source must then hold the full set of rows to keep.
                strMergeSql &= "WHEN NOT MATCHED BY SOURCE" & vbNewLine
            End If
            strMergeSql &= "    THEN DELETE" & vbNewLine
        End If
        If blnUpdate Then
            ' The flag name is unqualified and exists only in the source, so it resolves to
            ' s.[__MODIFIED__]. Matched rows without the flag set produce no output row.
            strMergeSql &= "WHEN MATCHED AND " & EscapeSqlName(BULK_MERGE_MODIFIED_FLAG_FIELD) & " = 1" & vbNewLine
            strMergeSql &= "    THEN UPDATE SET d.[fldProductCode] = s.[fldProductCode], d.[fldGradeCode] = s.[fldGradeCode], d.[fldTransactionFresh] = s.[fldTransactionFresh], d.[fldPackageCode] = s.[fldPackageCode], d.[fldTransactionDateTime] = s.[fldTransactionDateTime], d.[fldTransactionExpiryOffset] = s.[fldTransactionExpiryOffset], d.[fldTransactionExpiryDate] = s.[fldTransactionExpiryDate], d.[fldTransactionPieces] = s.[fldTransactionPieces], d.[fldTransactionNetWeight] = s.[fldTransactionNetWeight], d.[fldTransactionExport] = s.[fldTransactionExport], d.[fldOperatorCode] = s.[fldOperatorCode], d.[fldTransactionCarton] = s.[fldTransactionCarton], d.[fldProductEAN] = s.[fldProductEAN], d.[fldTransactionStateID] = s.[fldTransactionStateID], d.[fldTransactionSold] = s.[fldTransactionSold], d.[fldTransactionPC] = s.[fldTransactionPC], d.[fldBatchID] = s.[fldBatchID], d.[fldTrasnactionMark] = s.[fldTrasnactionMark], d.[fldTrasnactionNote] = s.[fldTrasnactionNote], d.[fldTransactionSupplier] = s.[fldTransactionSupplier], d.[fldTransactionTareWeight] = s.[fldTransactionTareWeight], d.[fldTransactionCustomer] = s.[fldTransactionCustomer], d.[fldTransactionPrice] = s.[fldTransactionPrice], d.[fldExternalSerial] = s.[fldExternalSerial], d.[fldIsProcessed] = s.[fldIsProcessed], d.[fldTransactionActualWeight] = s.[fldTransactionActualWeight], d.[fldTransactionSubOp] = s.[fldTransactionSubOp], d.[NonTraceableNote] = s.[NonTraceableNote], d.[StockQty] = s.[StockQty], d.[StockConsumed] = s.[StockConsumed], d.[fldTransactionOrderID] = s.[fldTransactionOrderID], d.[fldKillNumber] = s.[fldKillNumber], d.[fldTemperature] = s.[fldTemperature], d.[ProcessorID] = s.[ProcessorID], d.[ExternalBatchId] = s.[ExternalBatchId]" & vbNewLine
        End If
        ' For deleted rows the INSERTED values are NULL and so is s.[__RecordIndex__], because
        ' there is no source row. [#Source] must carry a __RecordIndex__ column, which
        ' CreateBulkMergeTable does not add, so that the caller can map inserts and updates back
        ' to its own rows. $action gives INSERT, UPDATE or DELETE.
        strMergeSql &= "OUTPUT INSERTED.[fldTransactionID], INSERTED.[TransactionRowVersion], $action, s.[__RecordIndex__] INTO @Output;" & vbNewLine
        strMergeSql &= "SELECT * FROM @Output"

        Dim scResult As New SqlCommand(strMergeSql, scConnection, stTransaction) With {
            .CommandTimeout = SQLTIMEOUT
        }

        Return scResult
    End Function
    ''' <summary>
    ''' Deletes every target row whose ID appears in [#Source], usually filled from
    ''' CreateBulkDeleteTable. Duplicate IDs in the source still delete the row only once, and there
    ''' is no output, so ExecuteNonQuery's count is the only feedback.
    ''' </summary>
    Protected Shared Function CreateBulkDelete(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Dim strDeleteSql As String =
            "DELETE d" & vbNewLine &
            "FROM [Transaction] d" & vbNewLine &
            "INNER JOIN [#Source] s ON (((d.[fldTransactionID] IS NOT NULL AND s.[fldTransactionID] IS NOT NULL AND d.[fldTransactionID] = s.[fldTransactionID]) OR (d.[fldTransactionID] IS NULL AND s.[fldTransactionID] IS NULL)))"

        Dim scResult As New SqlCommand(strDeleteSql, scConnection, stTransaction) With {
            .CommandTimeout = SQLTIMEOUT
        }

        Return scResult
    End Function
    ''' <summary>
    ''' Closing brackets are doubled so the name stays one identifier, for example a]b becomes
    ''' [a]]b]. A Nothing name throws here.
    ''' </summary>
    Protected Shared Function EscapeSqlName(strName As String) As String
        Return "[" & strName.Replace("]", "]]") & "]"
    End Function
#End Region
#End Region

    'CartonDetails by ID
    Public Shared Function GetCartonByID(
        ByVal lngCartonID As Long,
        ByVal scConnection As SqlConnection,
        Optional ByVal stTransaction As SqlTransaction = Nothing
        ) As DbPcsTransaction
        Dim drCarton As DbPcsTransaction
        ' Returns the transaction row only when it is registered as a carton in [CartonDetails]. A
        ' plain transaction with this ID gives Nothing. A carton with several detail rows repeats
        ' in the join, and LoadFromCommand keeps the first copy.
        Dim strSql As String =
            "SELECT " & String.Join(", ", GetSelectFieldList("t", Nothing)) & vbNewLine &
            "FROM [Transaction] t" & vbNewLine &
            "INNER JOIN [CartonDetails] cd ON cd.[CartonID] = t.[fldTransactionID]" & vbNewLine &
            "WHERE cd.[CartonID] = @CartonID"

        Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
            scCommand.Parameters.Add("@CartonID", SqlDbType.BigInt).Value = lngCartonID

            ' No CommandTimeout is set here, unlike the factory commands above.
            drCarton = DbPcsTransaction.LoadFromCommand(scCommand)
        End Using

        Return drCarton
    End Function
    Public Shared Function GetCartonFromPacketID(
        ByVal lngPacketID As Long,
        ByVal scConnection As SqlConnection,
        Optional ByVal stTransaction As SqlTransaction = Nothing
        ) As DbPcsTransaction
        Dim drCarton As DbPcsTransaction
        ' Finds the detail row or rows for the packet, then returns the carton transaction they
        ' point to. If the packet is listed under more than one carton, which carton comes back is
        ' not defined, because there is no ORDER BY.
        Dim strSql As String =
            "SELECT " & String.Join(", ", GetSelectFieldList("t", Nothing)) & vbNewLine &
            "FROM [Transaction] t" & vbNewLine &
            "INNER JOIN [CartonDetails] cd ON cd.[CartonID] = t.[fldTransactionID]" & vbNewLine &
            "WHERE cd.[PaketID] = @PacketID"

        Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
            scCommand.Parameters.Add("@PacketID", SqlDbType.BigInt).Value = lngPacketID

            drCarton = DbPcsTransaction.LoadFromCommand(scCommand)
        End Using

        Return drCarton
    End Function
    Public Shared Function GetPacketsFromCartonID(
        ByVal lngCartonID As Long,
        ByVal scConnection As SqlConnection,
        Optional ByVal stTransaction As SqlTransaction = Nothing
        ) As List(Of DbPcsTransaction)
        Dim lstPackets As List(Of DbPcsTransaction)
        ' Starts from [CartonDetails] and joins each PaketID to its transaction, giving one entry
        ' per detail row. A carton with no packets gives an empty list, and a packet listed twice
        ' appears twice.
        Dim strSql As String =
            "SELECT " & String.Join(", ", GetSelectFieldList("t", Nothing)) & vbNewLine &
            "FROM [CartonDetails] cd" & vbNewLine &
            "INNER JOIN [Transaction] t ON t.[fldTransactionID] = cd.[PaketID]" & vbNewLine &
            "WHERE cd.[CartonID] = @CartonID"

        Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
            scCommand.Parameters.Add("@CartonID", SqlDbType.BigInt).Value = lngCartonID

            lstPackets = DbPcsTransaction.LoadFromCommandList(scCommand)
        End Using

        Return lstPackets
    End Function

    Public Shared Function GetOldestUnsoldTransactionInLocationNotPacketNotInCarton(
        ByVal strProductCode As String,
        ByVal lngPalletLocationID As Long,
        ByVal scConnection As SqlConnection,
        Optional ByVal stTransaction As SqlTransaction = Nothing
        ) As DbPcsTransaction
        Dim drTransaction As DbPcsTransaction
        ' The two LEFT JOIN ... IS NULL pairs act as anti-joins. cd1 drops transactions that are
        ' packets in any carton, and cd2 drops transactions that are cartons themselves. ISNULL
        ' counts a NULL sold flag as unsold. The earliest fldTransactionDateTime wins, and ties
        ' pick an arbitrary row. If nothing qualifies, the result is Nothing.
        Dim strSql As String =
            "SELECT TOP 1 " & String.Join(", ", GetSelectFieldList("t", Nothing)) & vbNewLine &
            "FROM [Transaction] t" & vbNewLine &
            "INNER JOIN [TransactionAdditional] ta ON ta.[fldTransactionID] = t.[fldTransactionID]" & vbNewLine &
            "LEFT JOIN [CartonDetails] cd1 ON cd1.[PaketID] = t.[fldTransactionID]" & vbNewLine &
            "LEFT JOIN [CartonDetails] cd2 ON cd2.[CartonID] = t.[fldTransactionID]" & vbNewLine &
            "WHERE t.[fldProductCode] = @fldProductCode" & vbNewLine &
            "AND ta.[fldPalletLocationID] = @fldPalletLocationID" & vbNewLine &
            "AND ISNULL(t.[fldTransactionSold], 0) = 0" & vbNewLine &
            "AND cd1.[CartonDetailsID] IS NULL" & vbNewLine &
            "AND cd2.[CartonDetailsID] IS NULL" & vbNewLine &
            "ORDER BY t.[fldTransactionDateTime] ASC"

        ' The product code goes in as VarChar with no size set, so SqlClient infers the size from
        ' the value on each call.
        Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
            scCommand.Parameters.Add("@fldProductCode", SqlDbType.VarChar).Value = strProductCode
            scCommand.Parameters.Add("@fldPalletLocationID", SqlDbType.BigInt).Value = lngPalletLocationID

            drTransaction = DbPcsTransaction.LoadFromCommand(scCommand)
        End Using

        Return drTransaction
    End Function

End Class
