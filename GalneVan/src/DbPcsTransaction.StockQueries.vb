Option Strict On
Option Explicit On
Imports System.Data.SqlClient
Imports System.Threading.Tasks

Partial Public Class DbPcsTransaction
    Implements System.ComponentModel.INotifyPropertyChanged

#Region "Generated Properties"

'Table Info
'Table: [Transaction]
'Column: [fldTransactionID] (int)
'Column: [fldProductCode] (varchar)
'Column: [fldGradeCode] (varchar)
'Column: [fldTransactionFresh] (bit)
'Column: [fldPackageCode] (varchar)
'Column: [fldTransactionDateTime] (datetime)
'Column: [fldTransactionExpiryOffset] (int)
'Column: [fldTransactionExpiryDate] (datetime)
'Column: [fldTransactionPieces] (int)
'Column: [fldTransactionNetWeight] (decimal)
'Column: [fldTransactionExport] (bit)
'Column: [fldOperatorCode] (varchar)
'Column: [fldTransactionCarton] (varchar)
'Column: [fldProductEAN] (varchar)
'Column: [fldTransactionStateID] (int)
'Column: [fldTransactionSold] (bit)
'Column: [fldTransactionPC] (int)
'Column: [fldBatchID] (int)
'Column: [fldTrasnactionMark] (varchar)
'Column: [fldTrasnactionNote] (varchar)
'Column: [fldTransactionSupplier] (varchar)
'Column: [fldTransactionTareWeight] (decimal)
'Column: [fldTransactionCustomer] (varchar)
'Column: [fldTransactionPrice] (decimal)
'Column: [fldExternalSerial] (varchar)
'Column: [fldIsProcessed] (bit)
'Column: [fldTransactionActualWeight] (decimal)
'Column: [fldTransactionSubOp] (varchar)
'Column: [NonTraceableNote] (nvarchar)
'Column: [StockQty] (int)
'Column: [StockConsumed] (int)
'Column: [fldTransactionOrderID] (bigint)
'Column: [fldKillNumber] (varchar)
'Column: [fldTemperature] (varchar)
'Column: [ProcessorID] (int)
'Column: [ExternalBatchId] (bigint)
'Column: [TransactionRowVersion] (timestamp)

#End Region

#Region "Generated Constructors"
#End Region

#Region "Generated Functions"

    ''' <summary>
    ''' Returns the oldest unsold item of the product at the pallet location that is not held in a
    ''' carton, ordered by transaction date and time.
    ''' </summary>
    Public Shared Function GetOldestUnsoldTransactionInLocationNotInCarton(
        ByVal strProductCode As System.String,
        ByVal lngPalletLocationID As System.Int64,
        ByVal scConnection As SqlClient.SqlConnection,
        Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing
    ) As DbPcsTransaction
        ' Only the product code and location travel as parameters; the rest is fixed SQL text
        ' joined with vbNewLine. The INNER JOIN to TransactionAdditional means a transaction
        ' without an additional row, and so without a pallet location, is never returned.
        ' ISNULL(fldTransactionSold, 0) = 0 treats a NULL sold flag the same as 0, so both count
        ' as unsold.
        Dim strSQL As String

        ' The LEFT JOIN keeps transactions that have no CartonDetails row. The WHERE then accepts
        ' a row in two cases: no detail row matched, so CartonDetailsID is NULL, or a detail row
        ' exists but its CartonID is NULL. An item whose detail row has CartonID 17 is excluded,
        ' while an item with no detail row, or with a detail row whose CartonID is NULL, can be
        ' returned.
        strSQL =
            "SELECT TOP 1 " & String.Join(", ", GetSelectFieldList("t")) & vbNewLine &
            "FROM [Transaction] t" & vbNewLine &
            "INNER JOIN [TransactionAdditional] ta ON ta.[fldTransactionID] = t.[fldTransactionID]" & vbNewLine &
            "LEFT JOIN [CartonDetails] cd ON cd.[PaketID] = t.[fldTransactionID]" & vbNewLine &
            "WHERE t.[fldProductCode] = @fldProductCode" & vbNewLine &
            "AND ta.[fldPalletLocationID] = @fldPalletLocationID" & vbNewLine &
            "AND ISNULL(t.[fldTransactionSold], 0) = 0" & vbNewLine &
            "AND (cd.[CartonDetailsID] IS NULL OR cd.[CartonID] IS NULL)" & vbNewLine &
            "ORDER BY t.[fldTransactionDateTime] ASC"

        Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
            ' strProductCode must not be Nothing here; unlike FindTransactions, there is no DBNull
            ' mapping, so the parameter would not be sent.
            scCommand.Parameters.Add("@fldProductCode", SqlDbType.VarChar).Value = strProductCode
            ' The location is bound as BigInt to match the Int64 argument and
            ' ta.fldPalletLocationID is compared against that value.
            scCommand.Parameters.Add("@fldPalletLocationID", SqlDbType.BigInt).Value = lngPalletLocationID

            ' The Return sits inside Using, so the command is disposed only after LoadFromCommand
            ' has produced its result. TOP 1 means at most one row can reach it.
            Return LoadFromCommand(scCommand)
        End Using
    End Function

    ''' <summary>
    ''' Returns the oldest unsold item of the product at the pallet location that has a
    ''' CartonDetails row.
    ''' </summary>
    Public Shared Function GetOldestUnsoldTransactionInLocationIsPacket(
        ByVal strProductCode As System.String,
        ByVal lngPalletLocationID As System.Int64,
        ByVal scConnection As SqlClient.SqlConnection,
        Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing
    ) As DbPcsTransaction
        Dim strSQL As String

        ' The INNER JOIN requires at least one CartonDetails row whose PaketID equals the
        ' transaction ID. CartonID is not tested here, so an item whose detail row has a NULL
        ' CartonID qualifies both here and in GetOldestUnsoldTransactionInLocationNotInCarton. A
        ' transaction with several detail rows is repeated by the join, but TOP 1 returns only one
        ' of them.
        strSQL =
            "SELECT TOP 1 " & String.Join(", ", GetSelectFieldList("t")) & vbNewLine &
            "FROM [Transaction] t" & vbNewLine &
            "INNER JOIN [TransactionAdditional] ta ON ta.[fldTransactionID] = t.[fldTransactionID]" & vbNewLine &
            "INNER JOIN [CartonDetails] cd ON cd.[PaketID] = t.[fldTransactionID]" & vbNewLine &
            "WHERE t.[fldProductCode] = @fldProductCode" & vbNewLine &
            "AND ta.[fldPalletLocationID] = @fldPalletLocationID" & vbNewLine &
            "AND ISNULL(t.[fldTransactionSold], 0) = 0" & vbNewLine &
            "ORDER BY t.[fldTransactionDateTime] ASC"

        Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
            scCommand.Parameters.Add("@fldProductCode", SqlDbType.VarChar).Value = strProductCode
            scCommand.Parameters.Add("@fldPalletLocationID", SqlDbType.BigInt).Value = lngPalletLocationID

            Return LoadFromCommand(scCommand)
        End Using
    End Function

    ''' <summary>
    ''' Returns the oldest unsold item of the product at the pallet location, whether or not it is
    ''' in a carton or on a pallet.
    ''' </summary>
    Public Shared Function GetOldestUnsoldTransactionInLocation(
        ByVal strProductCode As System.String,
        ByVal lngPalletLocationID As System.Int64,
        ByVal scConnection As SqlClient.SqlConnection,
        Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing
    ) As DbPcsTransaction
        Dim strSQL As String

        ' With no CartonDetails join, the candidates are every unsold row of the product at the
        ' location. That set is the union of the two carton-specific variants above, so when their
        ' date times differ, this returns the earlier of their two results.
        strSQL =
            "SELECT TOP 1 " & String.Join(", ", GetSelectFieldList("t")) & vbNewLine &
            "FROM [Transaction] t" & vbNewLine &
            "INNER JOIN [TransactionAdditional] ta ON ta.[fldTransactionID] = t.[fldTransactionID]" & vbNewLine &
            "WHERE t.[fldProductCode] = @fldProductCode" & vbNewLine &
            "AND ta.[fldPalletLocationID] = @fldPalletLocationID" & vbNewLine &
            "AND ISNULL(t.[fldTransactionSold], 0) = 0" & vbNewLine &
            "ORDER BY t.[fldTransactionDateTime] ASC"

        Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
            scCommand.Parameters.Add("@fldProductCode", SqlDbType.VarChar).Value = strProductCode
            scCommand.Parameters.Add("@fldPalletLocationID", SqlDbType.BigInt).Value = lngPalletLocationID

            Return LoadFromCommand(scCommand)
        End Using
    End Function

    ''' <summary>
    ''' Unlike the location-based lookups, this one filters only by product, unsold state and
    ''' weight, so it can return a row from any location. The condition fldTransactionNetWeight
    ''' &gt;= 0.001 excludes rows with zero, negative or NULL net weight; for example, a row
    ''' weighing 0.0005 is skipped.
    ''' </summary>
    Public Shared Function GetStockTransaction(
        ByVal strProductCode As String,
        ByVal scConnection As SqlConnection,
        Optional ByVal stTransaction As SqlTransaction = Nothing
    ) As DbPcsTransaction

        ' The where fragments, the product code parameter from CreateParam and the single sort
        ' fragment are passed to CreateSelect as three arrays. The column names are unqualified
        ' because no alias appears in them. Sorting by fldTransactionDateTime ASC puts the
        ' earliest qualifying row first.
        Using scCommand = CreateSelect(New String() {
                "[fldTransactionNetWeight] >= 0.001",
                "[fldProductCode] = @fldProductCode",
                "ISNULL([fldTransactionSold], 0) = 0"
            }, New SqlParameter() {
                CreateParam("@fldProductCode", SqlDbType.VarChar, strProductCode)
            }, New String() {
                "[fldTransactionDateTime] ASC"
            }, scConnection, stTransaction)

            Return LoadFromCommand(scCommand)
        End Using
    End Function

    ''' <summary>
    ''' Returns up to intLimit unsold items of the product at the location, oldest first by date and
    ''' time.
    ''' </summary>
    Public Shared Function GetUnsoldByLocationIDProductCode(
        ByVal lngLocationID As System.Int64,
        ByVal strProductCode As System.String,
        ByVal intLimit As Integer,
        ByVal scConnection As SqlClient.SqlConnection,
        Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing
    ) As List(Of DbPcsTransaction)
        Dim strSQL As String

        ' The row limit is written into the SQL text rather than sent as a parameter, so intLimit
        ' 5 produces "SELECT TOP (5) ". A limit of 0 yields no rows, and SQL Server rejects a
        ' negative TOP value. Each escaped field is prefixed with "t." because ta also has a
        ' fldTransactionID column. Filtering on ta.fldPalletLocationID in the WHERE drops rows
        ' that have no TransactionAdditional row, even though the join is a LEFT JOIN.
        strSQL =
            "SELECT TOP (" & intLimit & ") " & String.Join(", ", EscapedSelectFields.Select(Function(f) "t." & f)) & vbNewLine &
            "FROM [Transaction] t" & vbNewLine &
            "LEFT JOIN [TransactionAdditional] ta ON ta.[fldTransactionID] = t.[fldTransactionID]" & vbNewLine &
            "WHERE ta.[fldPalletLocationID] = @fldPalletLocationID" & vbNewLine &
            "AND t.[fldProductCode] = @fldProductCode" & vbNewLine &
            "AND ISNULL(t.[fldTransactionSold], 0) = 0" & vbNewLine &
            "ORDER BY t.[fldTransactionDateTime] ASC"

        Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
            ' The parameter is named after the pallet-location column it is compared with,
            ' although the argument here is called lngLocationID.
            scCommand.Parameters.Add("@fldPalletLocationID", SqlDbType.BigInt).Value = lngLocationID
            scCommand.Parameters.Add("@fldProductCode", SqlDbType.VarChar).Value = strProductCode

            Return LoadFromCommandList(scCommand)
        End Using
    End Function

    ''' <summary>
    ''' Returns the oldest unsold item at the location whose net weight equals decNetWeight exactly.
    ''' </summary>
    Public Shared Function GetUnsoldByLocationIDProductCodeNetWeight(
        ByVal lngLocationID As System.Int64,
        ByVal strProductCode As System.String,
        ByVal decNetWeight As Decimal,
        ByVal scConnection As SqlClient.SqlConnection,
        Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing
    ) As DbPcsTransaction
        Dim strSQL As String

        ' Net weight is compared with =, so only an exact decimal match counts. Asking for 1.250
        ' finds a stored 1.25, because SQL decimal equality ignores trailing zeros, but it does
        ' not find 1.249. When several items share that weight, TOP (1) takes the one with the
        ' earliest date time. The WHERE on ta again removes rows that lack TransactionAdditional.
        strSQL =
            "SELECT TOP (1) " & String.Join(", ", EscapedSelectFields.Select(Function(f) "t." & f)) & vbNewLine &
            "FROM [Transaction] t" & vbNewLine &
            "LEFT JOIN [TransactionAdditional] ta ON ta.[fldTransactionID] = t.[fldTransactionID]" & vbNewLine &
            "WHERE ta.[fldPalletLocationID] = @fldPalletLocationID" & vbNewLine &
            "AND t.[fldProductCode] = @fldProductCode" & vbNewLine &
            "AND t.[fldTransactionNetWeight] = @fldTransactionNetWeight" & vbNewLine &
            "AND ISNULL(t.[fldTransactionSold], 0) = 0" & vbNewLine &
            "ORDER BY t.[fldTransactionDateTime] ASC"

        Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
            scCommand.Parameters.Add("@fldPalletLocationID", SqlDbType.BigInt).Value = lngLocationID
            scCommand.Parameters.Add("@fldProductCode", SqlDbType.VarChar).Value = strProductCode
            ' No precision or scale is set on the Decimal parameter, so SqlClient infers both from
            ' the value of decNetWeight.
            scCommand.Parameters.Add("@fldTransactionNetWeight", SqlDbType.Decimal).Value = decNetWeight

            Return LoadFromCommand(scCommand)
        End Using
    End Function

    ''' <summary>
    ''' Returns up to intProductQty unsold items at the location that are not on a pallet.
    ''' </summary>
    Public Shared Function GetOldestTransactions(
        ByVal strProductCode As String,
        ByVal lngPalletLocationID As Long,
        ByVal intProductQty As Integer,
        ByVal scConnection As SqlClient.SqlConnection,
        Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing
    ) As List(Of DbPcsTransaction)
        Dim strSQL As String

        ' "Oldest" here means lowest fldTransactionID, not earliest date time. The LEFT JOIN to
        ' PalletDetails, combined with pd.fldPalletID IS NULL, keeps items that have no
        ' PalletDetails row and also items whose PalletDetails row has a NULL pallet ID.
        ' intProductQty goes into TOP as text, so 3 gives "SELECT TOP (3) t.". Joining with ", t."
        ' after a leading "t." builds the same alias-prefixed list as the Select-based form above.
        strSQL =
            "SELECT TOP (" & intProductQty & ") t." & String.Join(", t.", EscapedSelectFields) & vbNewLine &
            "FROM [Transaction] t" & vbNewLine &
            "INNER JOIN [TransactionAdditional] ta ON ta.[fldTransactionID] = t.[fldTransactionID]" & vbNewLine &
            "LEFT JOIN [PalletDetails] pd ON pd.[fldTransactionID] = t.[fldTransactionID]" & vbNewLine &
            "WHERE ta.[fldPalletLocationID] = @fldPalletLocationID" & vbNewLine &
            "AND t.[fldProductCode] = @fldProductCode" & vbNewLine &
            "AND ISNULL(t.[fldTransactionSold], 0) = 0" & vbNewLine &
            "AND pd.[fldPalletID] IS NULL" & vbNewLine &
            "ORDER BY t.[fldTransactionID] ASC"

        Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
            ' Only the location and product code are bound here; the quantity is already part of
            ' the SQL text.
            scCommand.Parameters.Add("@fldPalletLocationID", SqlDbType.BigInt).Value = lngPalletLocationID
            scCommand.Parameters.Add("@fldProductCode", SqlDbType.VarChar).Value = strProductCode

            Return LoadFromCommandList(scCommand)
        End Using
    End Function

    '2015.07.31 Based on StockQty to itentify list of new serials even after change of product weight1
    '2015.11.11
    Public Shared Function GetOldestSerials(
        ByVal strProductCode As String,
        ByVal lngPalletLocationID As Long,
        ByVal intProductQty As Integer,
        ByVal scConnection As SqlClient.SqlConnection,
        Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing
    ) As List(Of DbPcsTransaction)
        Dim strSQL As String

        ' The extra filter is on StockQty: only rows where it is NULL or 0 are selected, so an
        ' unsold row with StockQty 2 is left out. There is no pallet or carton join, and ordering
        ' is again by ascending fldTransactionID, so the lowest IDs fill the TOP limit first.
        strSQL =
            "SELECT TOP (" & intProductQty & ") t." & String.Join(", t.", EscapedSelectFields) & vbNewLine &
            "FROM [Transaction] t" & vbNewLine &
            "INNER JOIN [TransactionAdditional] ta ON ta.[fldTransactionID] = t.[fldTransactionID]" & vbNewLine &
            "WHERE ta.[fldPalletLocationID] = @fldPalletLocationID" & vbNewLine &
            "AND t.[fldProductCode] = @fldProductCode" & vbNewLine &
            "AND ISNULL(t.[fldTransactionSold], 0) = 0" & vbNewLine &
            "AND ISNULL(t.[StockQty], 0) = 0" & vbNewLine &
            "ORDER BY t.[fldTransactionID] ASC"

        Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
            scCommand.Parameters.Add("@fldPalletLocationID", SqlDbType.BigInt).Value = lngPalletLocationID
            scCommand.Parameters.Add("@fldProductCode", SqlDbType.VarChar).Value = strProductCode

            Return LoadFromCommandList(scCommand)
        End Using
    End Function

    'Replaces the Sp_get_current_stock and based on the StockQty for stock control purposes
    Public Shared Function GetCurrentStock(
        ByVal strProductCode As String,
        ByVal lngPalletLocationID As Long,
        ByVal scConnection As SqlConnection,
        Optional ByVal stTransaction As SqlTransaction = Nothing
    ) As Integer
        Dim intStock As Integer
        Dim strSQL As String

        ' Each unsold row adds its StockQty and falls back to fldTransactionPieces only when
        ' StockQty is NULL. For example, three rows with StockQty 3; StockQty NULL and 5 pieces;
        ' and StockQty 0 and 4 pieces sum to 3 + 5 + 0 = 8, because a StockQty of 0 does not fall
        ' back to pieces. A row where both are NULL adds nothing, since SUM skips NULLs.
        strSQL =
            "SELECT SUM(ISNULL(t.[StockQty], t.[fldTransactionPieces]))" & vbNewLine &
            "FROM [Transaction] t" & vbNewLine &
            "INNER JOIN [TransactionAdditional] ta ON t.[fldTransactionID] = ta.[fldTransactionID]" & vbNewLine &
            "WHERE t.[fldProductCode] = @ProductCode" & vbNewLine &
            "AND ISNULL(t.[fldTransactionSold], 0) = 0" & vbNewLine &
            "AND ta.[fldPalletLocationID] = @PalletLocationID"

        Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
            ' These parameter names differ from the @fld... names used by the other queries. They
            ' must match the text in strSQL exactly, or the command fails for an undeclared
            ' variable.
            scCommand.Parameters.Add("@ProductCode", SqlDbType.VarChar).Value = strProductCode
            scCommand.Parameters.Add("@PalletLocationID", SqlDbType.BigInt).Value = lngPalletLocationID

            ' An aggregate without GROUP BY produces one row, so Read normally succeeds and the
            ' total is taken from column 0.
            Using drReader As SqlDataReader = scCommand.ExecuteReader()
                Try
                    If drReader.Read Then
                        ' SUM over no matching rows yields NULL, which is returned as 0; with no
                        ' row read, intStock keeps its default of 0.
                        intStock = CInt(If(drReader.IsDBNull(0), 0, drReader(0)))
                    End If
                Finally
                    ' Close runs in Finally, so the reader is closed even if the conversion
                    ' throws, before the Using blocks dispose the reader and the command.
                    drReader.Close()
                End Try
            End Using
        End Using

        ' The result is the unit count for one product at one location, not a row count.
        Return intStock
    End Function

    ''' <summary>
    ''' Searches by full barcode, by transaction ID, or by exact or partial external serial. Any
    ''' argument may be Nothing, which disables the branches that use it.
    ''' </summary>
    Public Shared Function FindTransactions(
        ByVal strProductCode As String,
        ByVal lngSerialNo As System.Nullable(Of Long),
        ByVal strExternalSerialNo As String,
        ByVal strFullBarcode As String,
        ByVal scConnection As SqlClient.SqlConnection,
        Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing
    ) As List(Of DbPcsTransaction)
        ' The WHERE combines four independent OR branches. The first compares the full barcode
        ' with fldExternalSerial and ignores the product code. The other three need the product
        ' code plus either the transaction ID, an exact external serial, or an external serial
        ' that contains the search text.
        Dim strSQL As String

        ' Given only the product code and strExternalSerialNo "123", a row of that product with
        ' serial "123" or "A1234" matches, through the exact branch or the CHARINDEX branch.
        ' CHARINDEX with a start of 0 searches from the first character. There is no TOP, so every
        ' match is returned, sorted by date time.
        strSQL =
            "SELECT t." & String.Join(", t.", EscapedSelectFields) & vbNewLine &
            "FROM [Transaction] t" & vbNewLine &
            "INNER JOIN [TransactionAdditional] ta ON ta.[fldTransactionID] = t.[fldTransactionID]" & vbNewLine &
            "WHERE (t.[fldExternalSerial] = @FullBarcode)" & vbNewLine &
            "OR (t.[fldProductCode] = @ProductCode AND t.[fldTransactionID] = @SerialNo)" & vbNewLine &
            "OR (t.[fldProductCode] = @ProductCode AND t.[fldExternalSerial] = @ExternalSerialNo)" & vbNewLine &
            "OR (t.[fldProductCode] = @ProductCode AND CHARINDEX(@ExternalSerialNo, t.[fldExternalSerial], 0) > 0)" & vbNewLine &
            "ORDER BY t.[fldTransactionDateTime] ASC"

        Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
            ' Nothing is mapped to DBNull because SqlClient does not send a parameter whose Value
            ' is Nothing, and the command then fails for a missing parameter.
            scCommand.Parameters.Add("@ProductCode", SqlDbType.VarChar).Value = If(strProductCode Is Nothing, DBNull.Value, DirectCast(strProductCode, Object))
            ' The full barcode is bound on its own, so a barcode match is found regardless of the
            ' product code passed in.
            scCommand.Parameters.Add("@FullBarcode", SqlDbType.VarChar).Value = If(strFullBarcode Is Nothing, DBNull.Value, DirectCast(strFullBarcode, Object))
            ' DirectCast of the Nullable(Of Long) to Object boxes the underlying Long when a value
            ' is present, so the BigInt parameter receives a plain Long.
            scCommand.Parameters.Add("@SerialNo", SqlDbType.BigInt).Value = If(lngSerialNo Is Nothing, DBNull.Value, DirectCast(lngSerialNo, Object))
            scCommand.Parameters.Add("@ExternalSerialNo", SqlDbType.VarChar).Value = If(strExternalSerialNo Is Nothing, DBNull.Value, DirectCast(strExternalSerialNo, Object))

            ' If all four arguments are Nothing, no branch can be true and the query matches no
            ' rows.
            Return LoadFromCommandList(scCommand)
        End Using
    End Function

    ''' <summary>
    ''' Holds each column's position in a reader so rows can be read by ordinal.
    ''' </summary>
    Public NotInheritable Class Ordinals
        ''' <summary>
        ''' A field holding -1 marks a column absent from the reader. Passing -1 to a reader's Get
        ''' or IsDBNull methods throws, so a -1 ordinal must not be used to read a value.
        ''' </summary>
        Public FieldfldTransactionID As System.Int32
        Public FieldfldProductCode As System.Int32
        Public FieldfldGradeCode As System.Int32
        Public FieldfldTransactionFresh As System.Int32
        Public FieldfldPackageCode As System.Int32
        Public FieldfldTransactionDateTime As System.Int32
        Public FieldfldTransactionExpiryOffset As System.Int32
        Public FieldfldTransactionExpiryDate As System.Int32
        Public FieldfldTransactionPieces As System.Int32
        Public FieldfldTransactionNetWeight As System.Int32
        Public FieldfldTransactionExport As System.Int32
        Public FieldfldOperatorCode As System.Int32
        Public FieldfldTransactionCarton As System.Int32
        Public FieldfldProductEAN As System.Int32
        Public FieldfldTransactionStateID As System.Int32
        Public FieldfldTransactionSold As System.Int32
        Public FieldfldTransactionPC As System.Int32
        Public FieldfldBatchID As System.Int32
        Public FieldfldTrasnactionMark As System.Int32
        Public FieldfldTrasnactionNote As System.Int32
        Public FieldfldTransactionSupplier As System.Int32
        Public FieldfldTransactionTareWeight As System.Int32
        Public FieldfldTransactionCustomer As System.Int32
        Public FieldfldTransactionPrice As System.Int32
        Public FieldfldExternalSerial As System.Int32
        Public FieldfldIsProcessed As System.Int32
        Public FieldfldTransactionActualWeight As System.Int32
        Public FieldfldTransactionSubOp As System.Int32
        Public FieldNonTraceableNote As System.Int32
        Public FieldStockQty As System.Int32
        Public FieldStockConsumed As System.Int32
        Public FieldfldTransactionOrderID As System.Int32
        Public FieldfldKillNumber As System.Int32
        Public FieldfldTemperature As System.Int32
        Public FieldProcessorID As System.Int32
        Public FieldExternalBatchId As System.Int32
        Public FieldTransactionRowVersion As System.Int32

        ''' <summary>
        ''' Only FieldCount and GetName are used, so the reader is not advanced. One instance built
        ''' from a reader's schema can serve every row of that reader.
        ''' </summary>
        Public Sub New(ByVal drReader As SqlClient.SqlDataReader, Optional ByVal strFieldPrefix As String = Nothing)
            Dim lstFieldNames As New List(Of String)
            ' A reader with FieldCount 0 leaves the list empty, and then every ordinal below
            ' becomes -1.
            For ord As Integer = 0 To drReader.FieldCount - 1
                ' Names are stored in lower case, so lookups compare against lower-case text.
                lstFieldNames.Add(drReader.GetName(ord).ToLower)
            Next
            ' Each field gets -1 when IndexOf finds no matching name. A Nothing prefix is treated
            ' as no prefix.
            FieldfldTransactionID = lstFieldNames.IndexOf((If(strFieldPrefix, String.Empty) & "fldTransactionID").ToLower)
            ' Lowering both sides makes the match case-insensitive. With strFieldPrefix "t_", this
            ' lookup searches for "t_fldproductcode", so a column named T_FldProductCode matches
            ' while a plain fldProductCode column does not. If two columns share a name, IndexOf
            ' returns the position of the first.
            FieldfldProductCode = lstFieldNames.IndexOf((If(strFieldPrefix, String.Empty) & "fldProductCode").ToLower)
            FieldfldGradeCode = lstFieldNames.IndexOf((If(strFieldPrefix, String.Empty) & "fldGradeCode").ToLower)
            FieldfldTransactionFresh = lstFieldNames.IndexOf((If(strFieldPrefix, String.Empty) & "fldTransactionFresh").ToLower)
            FieldfldPackageCode = lstFieldNames.IndexOf((If(strFieldPrefix, String.Empty) & "fldPackageCode").ToLower)
            FieldfldTransactionDateTime = lstFieldNames.IndexOf((If(strFieldPrefix, String.Empty) & "fldTransactionDateTime").ToLower)
            FieldfldTransactionExpiryOffset = lstFieldNames.IndexOf((If(strFieldPrefix, String.Empty) & "fldTransactionExpiryOffset").ToLower)
            FieldfldTransactionExpiryDate = lstFieldNames.IndexOf((If(strFieldPrefix, String.Empty) & "fldTransactionExpiryDate").ToLower)
            FieldfldTransactionPieces = lstFieldNames.IndexOf((If(strFieldPrefix, String.Empty) & "fldTransactionPieces").ToLower)
            FieldfldTransactionNetWeight = lstFieldNames.IndexOf((If(strFieldPrefix, String.Empty) & "fldTransactionNetWeight").ToLower)
            FieldfldTransactionExport = lstFieldNames.IndexOf((If(strFieldPrefix, String.Empty) & "fldTransactionExport").ToLower)
            FieldfldOperatorCode = lstFieldNames.IndexOf((If(strFieldPrefix, String.Empty) & "fldOperatorCode").ToLower)
            FieldfldTransactionCarton = lstFieldNames.IndexOf((If(strFieldPrefix, String.Empty) & "fldTransactionCarton").ToLower)
            FieldfldProductEAN = lstFieldNames.IndexOf((If(strFieldPrefix, String.Empty) & "fldProductEAN").ToLower)
            FieldfldTransactionStateID = lstFieldNames.IndexOf((If(strFieldPrefix, String.Empty) & "fldTransactionStateID").ToLower)
            FieldfldTransactionSold = lstFieldNames.IndexOf((If(strFieldPrefix, String.Empty) & "fldTransactionSold").ToLower)
            FieldfldTransactionPC = lstFieldNames.IndexOf((If(strFieldPrefix, String.Empty) & "fldTransactionPC").ToLower)
            FieldfldBatchID = lstFieldNames.IndexOf((If(strFieldPrefix, String.Empty) & "fldBatchID").ToLower)
            FieldfldTrasnactionMark = lstFieldNames.IndexOf((If(strFieldPrefix, String.Empty) & "fldTrasnactionMark").ToLower)
            FieldfldTrasnactionNote = lstFieldNames.IndexOf((If(strFieldPrefix, String.Empty) & "fldTrasnactionNote").ToLower)
            FieldfldTransactionSupplier = lstFieldNames.IndexOf((If(strFieldPrefix, String.Empty) & "fldTransactionSupplier").ToLower)
            FieldfldTransactionTareWeight = lstFieldNames.IndexOf((If(strFieldPrefix, String.Empty) & "fldTransactionTareWeight").ToLower)
            FieldfldTransactionCustomer = lstFieldNames.IndexOf((If(strFieldPrefix, String.Empty) & "fldTransactionCustomer").ToLower)
            FieldfldTransactionPrice = lstFieldNames.IndexOf((If(strFieldPrefix, String.Empty) & "fldTransactionPrice").ToLower)
            FieldfldExternalSerial = lstFieldNames.IndexOf((If(strFieldPrefix, String.Empty) & "fldExternalSerial").ToLower)
            FieldfldIsProcessed = lstFieldNames.IndexOf((If(strFieldPrefix, String.Empty) & "fldIsProcessed").ToLower)
            FieldfldTransactionActualWeight = lstFieldNames.IndexOf((If(strFieldPrefix, String.Empty) & "fldTransactionActualWeight").ToLower)
            FieldfldTransactionSubOp = lstFieldNames.IndexOf((If(strFieldPrefix, String.Empty) & "fldTransactionSubOp").ToLower)
            FieldNonTraceableNote = lstFieldNames.IndexOf((If(strFieldPrefix, String.Empty) & "NonTraceableNote").ToLower)
            FieldStockQty = lstFieldNames.IndexOf((If(strFieldPrefix, String.Empty) & "StockQty").ToLower)
            FieldStockConsumed = lstFieldNames.IndexOf((If(strFieldPrefix, String.Empty) & "StockConsumed").ToLower)
            FieldfldTransactionOrderID = lstFieldNames.IndexOf((If(strFieldPrefix, String.Empty) & "fldTransactionOrderID").ToLower)
            FieldfldKillNumber = lstFieldNames.IndexOf((If(strFieldPrefix, String.Empty) & "fldKillNumber").ToLower)
            FieldfldTemperature = lstFieldNames.IndexOf((If(strFieldPrefix, String.Empty) & "fldTemperature").ToLower)
            FieldProcessorID = lstFieldNames.IndexOf((If(strFieldPrefix, String.Empty) & "ProcessorID").ToLower)
            FieldExternalBatchId = lstFieldNames.IndexOf((If(strFieldPrefix, String.Empty) & "ExternalBatchId").ToLower)
            FieldTransactionRowVersion = lstFieldNames.IndexOf((If(strFieldPrefix, String.Empty) & "TransactionRowVersion").ToLower)
        End Sub
    End Class

    ''' <summary>
    ''' Counts rows affected by a save. Total is the sum of the other three; for example, 2
    ''' inserted, 3 updated and 1 deleted give a Total of 6. The default value leaves every count at
    ''' 0.
    ''' </summary>
    Public Structure Changes
        ''' <summary>
        ''' Total is set only by the constructor, so assigning Inserted, Updated or Deleted directly
        ''' afterwards leaves Total unchanged.
        ''' </summary>
        Public Total As Integer
        Public Inserted As Integer
        Public Updated As Integer
        Public Deleted As Integer
        Public Sub New(ByVal intInserted As Integer, ByVal intUpdated As Integer, ByVal intDeleted As Integer)
            Total = intInserted + intUpdated + intDeleted
            Inserted = intInserted
            Updated = intUpdated
            Deleted = intDeleted
        End Sub
    End Structure

    ''' <summary>
    ''' Returns the row count from the scalar result of the command built by CreateCount.
    ''' </summary>
    Public Shared Async Function GetCountAsync(
        ByVal scConnection As SqlClient.SqlConnection,
        Optional stTransaction As SqlTransaction = Nothing
    ) As Task(Of Integer)
        Dim intResult As Integer
        ' Nothing is passed for both the where clauses and the parameters, so no filter is
        ' supplied from here. Awaiting inside Using keeps the command undisposed until the scalar
        ' has been read.
        Using scCommand As SqlClient.SqlCommand = CreateCount(astrWhere:=Nothing, aspParams:=Nothing, scConnection:=scConnection, stTransaction:=stTransaction)
            Dim objResult As Object = Await LoadFromScalarAsync(scCommand)
            ' CInt unboxes the scalar. A Nothing result converts to 0, while a DBNull result
            ' raises InvalidCastException.
            intResult = CInt(objResult)
        End Using

        Return intResult
    End Function

    ''' <summary>
    ''' Loads every row that the default select returns.
    ''' </summary>
    Public Shared Async Function LoadAllAsync(
        ByVal scConnection As SqlClient.SqlConnection,
        Optional stTransaction As SqlTransaction = Nothing
    ) As Task(Of List(Of DbPcsTransaction))
        ' Nothing is passed for the where, parameter and sort arrays, so no condition or order is
        ' supplied from here, and every returned row is held in one list. Return Await inside
        ' Using keeps the command alive until the list has finished loading.
        Using scCommand As SqlClient.SqlCommand = CreateSelect(astrWhere:=Nothing, aspParams:=Nothing, astrSort:=Nothing, scConnection:=scConnection, stTransaction:=stTransaction)
            Return Await LoadFromCommandListAsync(scCommand)
        End Using
    End Function

#End Region

End Class
