' Inserts one row into the SQL Server [Transaction] table, in three variants. InsertAutoKeys and
' InsertManualKeys read every column from a clsDrTransaction row and open their own connection
' from g_strConnectionString. InsertAutoKeys lets the database generate fldTransactionID and
' writes it back into the row. InsertManualKeys writes the row's own fldTransactionID under
' IDENTITY_INSERT and reads nothing back. Insert takes each column as a separate argument, runs on
' a connection the caller has already opened, turns Nothing into NULL for the optional columns,
' and returns the generated ID. All three bind the same 26 data columns with the same SqlDbType
' each and use a 60-second timeout; each logs a failure through TraceObject and rethrows it,
' wrapping everything except thread aborts in ApplicationException.
Imports System.Data.SqlClient
Imports System.Net.Mail
Imports System.Transactions
Imports System.Windows.Forms.DataVisualization.Charting
Imports Valtatia.Logging

#If Not POS = 1 Then
Imports Valtatia.DatabaseUpgrade
Imports ModernApplicationFramework
Imports Valtatia.EntityApi
Imports System.Data
Imports Microsoft.VisualBasic.FileIO
Imports System.ServiceModel
Imports System.ServiceModel.Channels
Imports Valtatia.DataConversionService
Imports Valtatia.PosSync
Imports System.Threading
Imports Valtatia.EberApi
Imports Valtatia.LoyaltyAppApi
Imports Valtatia.ExLabel.SDK

#End If

Partial Public NotInheritable Class clsDbTransaction
#If False Then ' these constants stand in clsDbTransaction.vb
    Public Const FieldNamefldTransactionID As String = "fldTransactionID"
    Public Const FieldNamefldProductCode As String = "fldProductCode"
    Public Const FieldNamefldGradeCode As String = "fldGradeCode"
    Public Const FieldNamefldTransactionFresh As String = "fldTransactionFresh"
    Public Const FieldNamefldPackageCode As String = "fldPackageCode"
    Public Const FieldNamefldTransactionDateTime As String = "fldTransactionDateTime"
    Public Const FieldNamefldTransactionExpiryOffset As String = "fldTransactionExpiryOffset"
    Public Const FieldNamefldTransactionExpiryDate As String = "fldTransactionExpiryDate"
    Public Const FieldNamefldTransactionPieces As String = "fldTransactionPieces"
    Public Const FieldNamefldTransactionNetWeight As String = "fldTransactionNetWeight"
    Public Const FieldNamefldTransactionExport As String = "fldTransactionExport"
    Public Const FieldNamefldOperatorCode As String = "fldOperatorCode"
    Public Const FieldNamefldTransactionCarton As String = "fldTransactionCarton"
    Public Const FieldNamefldProductEAN As String = "fldProductEAN"
    Public Const FieldNamefldTransactionStateID As String = "fldTransactionStateID"
    Public Const FieldNamefldTransactionSold As String = "fldTransactionSold"
    Public Const FieldNamefldTransactionPC As String = "fldTransactionPC"
    Public Const FieldNamefldBatchID As String = "fldBatchID"
    Public Const FieldNamefldTrasnactionMark As String = "fldTrasnactionMark"
    Public Const FieldNamefldTrasnactionNote As String = "fldTrasnactionNote"
    Public Const FieldNamefldTransactionSupplier As String = "fldTransactionSupplier"
    Public Const FieldNamefldTransactionPrice As String = "fldTransactionPrice"
    Public Const FieldNamefldTransactionCustomer As String = "fldTransactionCustomer"
    Public Const FieldNamefldTransactionTareWeight As String = "fldTransactionTareWeight"
    Public Const FieldNamefldExternalSerial As String = "fldExternalSerial"
    Public Const FieldNamefldIsProcessed As String = "fldIsProcessed"
    Public Const FieldNamefldTransactionActualWeight As String = "fldTransactionActualWeight"
#End If

    ''' <summary>
    ''' Writes drRow as a new row and lets the database generate fldTransactionID, then copies that
    ''' value into drRow's fldTransactionID item so the in-memory row matches the stored one. Any
    ''' value drRow already holds for fldTransactionID is ignored, because that column is left out
    ''' of the INSERT column list. The method opens and closes its own connection, so it does not
    ''' run on any connection the caller holds.
    ''' </summary>
    Friend Shared Sub InsertAutoKeys(ByVal drRow As clsDrTransaction)
        ' The TraceObject is disposed when control leaves this block, whether the insert succeeded
        ' or one of the catch blocks rethrew.
        Using trace As TraceObject = New TraceObject()
            Try
                ' The column list and the VALUES list match by position: the nth column receives
                ' the nth parameter. Adding or moving a column therefore means editing both lists
                ' at the same place and adding a matching Parameters.Add call below. The same
                ' lists are repeated in InsertManualKeys and Insert, and all three must stay
                ' aligned.
                Dim strSQL As String = _
                    "INSERT INTO [Transaction] " & _
                    "([fldProductCode], " & _
                    "[fldGradeCode], " & _
                    "[fldTransactionFresh], " & _
                    "[fldPackageCode], " & _
                    "[fldTransactionDateTime], " & _
                    "[fldTransactionExpiryOffset], " & _
                    "[fldTransactionExpiryDate], " & _
                    "[fldTransactionPieces], " & _
                    "[fldTransactionNetWeight], " & _
                    "[fldTransactionExport], " & _
                    "[fldOperatorCode], " & _
                    "[fldTransactionCarton], " & _
                    "[fldProductEAN], " & _
                    "[fldTransactionStateID], " & _
                    "[fldTransactionSold], " & _
                    "[fldTransactionPC], " & _
                    "[fldBatchID], " & _
                    "[fldTrasnactionMark], " & _
                    "[fldTrasnactionNote], " & _
                    "[fldTransactionSupplier], " & _
                    "[fldTransactionPrice], " & _
                    "[fldTransactionCustomer], " & _
                    "[fldTransactionTareWeight], " & _
                    "[fldExternalSerial], " & _
                    "[fldIsProcessed], " & _
                    "[fldTransactionActualWeight]) " & _
                "VALUES " & _
                    "(@fldProductCode, " & _
                    "@fldGradeCode, " & _
                    "@fldTransactionFresh, " & _
                    "@fldPackageCode, " & _
                    "@fldTransactionDateTime, " & _
                    "@fldTransactionExpiryOffset, " & _
                    "@fldTransactionExpiryDate, " & _
                    "@fldTransactionPieces, " & _
                    "@fldTransactionNetWeight, " & _
                    "@fldTransactionExport, " & _
                    "@fldOperatorCode, " & _
                    "@fldTransactionCarton, " & _
                    "@fldProductEAN, " & _
                    "@fldTransactionStateID, " & _
                    "@fldTransactionSold, " & _
                    "@fldTransactionPC, " & _
                    "@fldBatchID, " & _
                    "@fldTrasnactionMark, " & _
                    "@fldTrasnactionNote, " & _
                    "@fldTransactionSupplier, " & _
                    "@fldTransactionPrice, " & _
                    "@fldTransactionCustomer, " & _
                    "@fldTransactionTareWeight, " & _
                    "@fldExternalSerial, " & _
                    "@fldIsProcessed, " & _
                    "@fldTransactionActualWeight)"

                ' The INSERT and the @@Identity query below share one session only because both
                ' run on this single connection inside the same Using block.
                Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    ' Each parameter takes drRow's value for the matching column as it stands,
                    ' with no Nothing check. A column the row holds as DBNull.Value is sent as SQL
                    ' NULL. A parameter whose Value is plain Nothing counts as unsupplied, and
                    ' SqlClient then rejects the command.
                    Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection)
                        ' CommandTimeout is in seconds, so 60 doubles SqlCommand's default of 30.
                        ' A statement that runs longer raises a SqlException, which the generic
                        ' catch wraps.
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.Add("@fldProductCode", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldProductCode)
                        scCommand.Parameters.Add("@fldGradeCode", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldGradeCode)
                        scCommand.Parameters.Add("@fldTransactionFresh", SqlDbType.Bit).Value = drRow.Item(FieldNamefldTransactionFresh)
                        scCommand.Parameters.Add("@fldPackageCode", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldPackageCode)
                        scCommand.Parameters.Add("@fldTransactionDateTime", SqlDbType.DateTime).Value = drRow.Item(FieldNamefldTransactionDateTime)
                        scCommand.Parameters.Add("@fldTransactionExpiryOffset", SqlDbType.Int).Value = drRow.Item(FieldNamefldTransactionExpiryOffset)
                        scCommand.Parameters.Add("@fldTransactionExpiryDate", SqlDbType.DateTime).Value = drRow.Item(FieldNamefldTransactionExpiryDate)
                        scCommand.Parameters.Add("@fldTransactionPieces", SqlDbType.Int).Value = drRow.Item(FieldNamefldTransactionPieces)
                        ' Net weight, price and tare weight are all bound as Money, which keeps
                        ' four decimal places. Actual weight is bound as Decimal, further down.
                        scCommand.Parameters.Add("@fldTransactionNetWeight", SqlDbType.Money).Value = drRow.Item(FieldNamefldTransactionNetWeight)
                        scCommand.Parameters.Add("@fldTransactionExport", SqlDbType.Bit).Value = drRow.Item(FieldNamefldTransactionExport)
                        ' SmallInt limits the operator code to -32768 through 32767. A row value
                        ' outside that range fails when the command executes, not when it is
                        ' assigned here.
                        scCommand.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = drRow.Item(FieldNamefldOperatorCode)
                        scCommand.Parameters.Add("@fldTransactionCarton", SqlDbType.Bit).Value = drRow.Item(FieldNamefldTransactionCarton)
                        ' The EAN is bound as a BigInt number rather than as text. A 13-digit code
                        ' such as 5012345678900 fits within BigInt's range.
                        scCommand.Parameters.Add("@fldProductEAN", SqlDbType.BigInt).Value = drRow.Item(FieldNamefldProductEAN)
                        scCommand.Parameters.Add("@fldTransactionStateID", SqlDbType.BigInt).Value = drRow.Item(FieldNamefldTransactionStateID)
                        scCommand.Parameters.Add("@fldTransactionSold", SqlDbType.Bit).Value = drRow.Item(FieldNamefldTransactionSold)
                        scCommand.Parameters.Add("@fldTransactionPC", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldTransactionPC)
                        scCommand.Parameters.Add("@fldBatchID", SqlDbType.BigInt).Value = drRow.Item(FieldNamefldBatchID)
                        scCommand.Parameters.Add("@fldTrasnactionMark", SqlDbType.Bit).Value = drRow.Item(FieldNamefldTrasnactionMark)
                        scCommand.Parameters.Add("@fldTrasnactionNote", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldTrasnactionNote)
                        scCommand.Parameters.Add("@fldTransactionSupplier", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldTransactionSupplier)
                        scCommand.Parameters.Add("@fldTransactionPrice", SqlDbType.Money).Value = drRow.Item(FieldNamefldTransactionPrice)
                        scCommand.Parameters.Add("@fldTransactionCustomer", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldTransactionCustomer)
                        scCommand.Parameters.Add("@fldTransactionTareWeight", SqlDbType.Money).Value = drRow.Item(FieldNamefldTransactionTareWeight)
                        ' fldExternalSerial is the only NVarChar binding, so it alone is sent as
                        ' Unicode text. The other string columns go out as VarChar.
                        scCommand.Parameters.Add("@fldExternalSerial", SqlDbType.NVarChar).Value = drRow.Item(FieldNamefldExternalSerial)
                        scCommand.Parameters.Add("@fldIsProcessed", SqlDbType.Bit).Value = drRow.Item(FieldNamefldIsProcessed)
                        ' No Precision or Scale is set on this Decimal parameter, so SqlClient
                        ' derives them from the value being sent.
                        scCommand.Parameters.Add("@fldTransactionActualWeight", SqlDbType.Decimal).Value = drRow.Item(FieldNamefldTransactionActualWeight)
                        ' The affected-row count returned by ExecuteNonQuery is ignored.
                        ' Constraint, conversion and timeout errors surface as exceptions instead.
                        scCommand.ExecuteNonQuery()
                    End Using

                    ' @@Identity returns the last identity value created on this connection, in
                    ' any scope. That is why this query has to run on the same connection directly
                    ' after the INSERT, with no other statement in between.
                    Using scCommand As SqlCommand = New SqlCommand("SELECT @@Identity", scConnection)
                        scCommand.CommandTimeout = 60
                        ' ExecuteScalar returns @@Identity as an untyped object, and it is passed
                        ' to drRow.Item as is. For example, if the insert produced identity 1057,
                        ' the row's fldTransactionID afterwards holds 1057.
                        drRow.Item(FieldNamefldTransactionID) = scCommand.ExecuteScalar()
                    End Using

                    ' Disposing the connection at End Using closes it as well, so an exception
                    ' that skips this line still releases the connection.
                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                ' A thread abort is caught separately so that it is logged and then rethrown with
                ' a bare Throw. This keeps its original type and stack trace instead of wrapping
                ' it; the runtime re-raises it after the catch block in any case.
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                ' Every other failure is logged and replaced by an ApplicationException, including
                ' a SqlException from the insert or the identity query. The new exception's
                ' message names the method and the table, and its InnerException carries the
                ' original. A caller that wants the SqlException must therefore look at
                ' InnerException.
                Throw New ApplicationException("clsDbTransaction.InsertAutoKeys: Error inserting record to table ""Transaction"": " + ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Inserts the key the caller set in drRow. Nothing is read back and nothing here checks that
    ''' the key is unused. fldTransactionID is an identity column, so the batch turns IDENTITY_INSERT
    ''' on for the insert and off after it.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(ByVal drRow As clsDrTransaction)
        Using trace As TraceObject = New TraceObject()
            Try
                ' SET ON, the INSERT and SET OFF travel as one batch in one command, so
                ' IDENTITY_INSERT is switched on only for this session and only around this
                ' statement. SQL Server allows the setting on just one table per session at a
                ' time, and requires an explicit column list, as given here. If the inserted key
                ' is higher than the table's current identity value, SQL Server moves the identity
                ' forward to it. For example, inserting 5000 when the last generated value is 1057
                ' makes the next generated value 5001.
                Dim strSQL As String = _
                    "SET IDENTITY_INSERT [Transaction] ON; INSERT INTO [Transaction] " & _
                    "([fldTransactionID], " & _
                    "[fldProductCode], " & _
                    "[fldGradeCode], " & _
                    "[fldTransactionFresh], " & _
                    "[fldPackageCode], " & _
                    "[fldTransactionDateTime], " & _
                    "[fldTransactionExpiryOffset], " & _
                    "[fldTransactionExpiryDate], " & _
                    "[fldTransactionPieces], " & _
                    "[fldTransactionNetWeight], " & _
                    "[fldTransactionExport], " & _
                    "[fldOperatorCode], " & _
                    "[fldTransactionCarton], " & _
                    "[fldProductEAN], " & _
                    "[fldTransactionStateID], " & _
                    "[fldTransactionSold], " & _
                    "[fldTransactionPC], " & _
                    "[fldBatchID], " & _
                    "[fldTrasnactionMark], " & _
                    "[fldTrasnactionNote], " & _
                    "[fldTransactionSupplier], " & _
                    "[fldTransactionPrice], " & _
                    "[fldTransactionCustomer], " & _
                    "[fldTransactionTareWeight], " & _
                    "[fldExternalSerial], " & _
                    "[fldIsProcessed], " & _
                    "[fldTransactionActualWeight]) " & _
                "VALUES " & _
                    "(@fldTransactionID, " & _
                    "@fldProductCode, " & _
                    "@fldGradeCode, " & _
                    "@fldTransactionFresh, " & _
                    "@fldPackageCode, " & _
                    "@fldTransactionDateTime, " & _
                    "@fldTransactionExpiryOffset, " & _
                    "@fldTransactionExpiryDate, " & _
                    "@fldTransactionPieces, " & _
                    "@fldTransactionNetWeight, " & _
                    "@fldTransactionExport, " & _
                    "@fldOperatorCode, " & _
                    "@fldTransactionCarton, " & _
                    "@fldProductEAN, " & _
                    "@fldTransactionStateID, " & _
                    "@fldTransactionSold, " & _
                    "@fldTransactionPC, " & _
                    "@fldBatchID, " & _
                    "@fldTrasnactionMark, " & _
                    "@fldTrasnactionNote, " & _
                    "@fldTransactionSupplier, " & _
                    "@fldTransactionPrice, " & _
                    "@fldTransactionCustomer, " & _
                    "@fldTransactionTareWeight, " & _
                    "@fldExternalSerial, " & _
                    "@fldIsProcessed, " & _
                    "@fldTransactionActualWeight); SET IDENTITY_INSERT [Transaction] OFF"

                ' Like InsertAutoKeys, this opens its own connection. No identity is read back,
                ' because the caller chose fldTransactionID.
                Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        ' drRow must already hold the desired key. A value of 5000 inserts a row
                        ' with ID 5000. If the table enforces uniqueness on the column and 5000
                        ' already exists, the resulting SqlException is wrapped by the generic
                        ' catch.
                        scCommand.Parameters.Add("@fldTransactionID", SqlDbType.BigInt).Value = drRow.Item(FieldNamefldTransactionID)
                        ' The remaining 26 bindings repeat InsertAutoKeys one for one, in the same
                        ' order and with the same SqlDbType. A change to one column has to be made
                        ' in InsertAutoKeys, here and in Insert.
                        scCommand.Parameters.Add("@fldProductCode", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldProductCode)
                        scCommand.Parameters.Add("@fldGradeCode", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldGradeCode)
                        scCommand.Parameters.Add("@fldTransactionFresh", SqlDbType.Bit).Value = drRow.Item(FieldNamefldTransactionFresh)
                        scCommand.Parameters.Add("@fldPackageCode", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldPackageCode)
                        scCommand.Parameters.Add("@fldTransactionDateTime", SqlDbType.DateTime).Value = drRow.Item(FieldNamefldTransactionDateTime)
                        scCommand.Parameters.Add("@fldTransactionExpiryOffset", SqlDbType.Int).Value = drRow.Item(FieldNamefldTransactionExpiryOffset)
                        scCommand.Parameters.Add("@fldTransactionExpiryDate", SqlDbType.DateTime).Value = drRow.Item(FieldNamefldTransactionExpiryDate)
                        scCommand.Parameters.Add("@fldTransactionPieces", SqlDbType.Int).Value = drRow.Item(FieldNamefldTransactionPieces)
                        scCommand.Parameters.Add("@fldTransactionNetWeight", SqlDbType.Money).Value = drRow.Item(FieldNamefldTransactionNetWeight)
                        scCommand.Parameters.Add("@fldTransactionExport", SqlDbType.Bit).Value = drRow.Item(FieldNamefldTransactionExport)
                        scCommand.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = drRow.Item(FieldNamefldOperatorCode)
                        scCommand.Parameters.Add("@fldTransactionCarton", SqlDbType.Bit).Value = drRow.Item(FieldNamefldTransactionCarton)
                        scCommand.Parameters.Add("@fldProductEAN", SqlDbType.BigInt).Value = drRow.Item(FieldNamefldProductEAN)
                        scCommand.Parameters.Add("@fldTransactionStateID", SqlDbType.BigInt).Value = drRow.Item(FieldNamefldTransactionStateID)
                        scCommand.Parameters.Add("@fldTransactionSold", SqlDbType.Bit).Value = drRow.Item(FieldNamefldTransactionSold)
                        scCommand.Parameters.Add("@fldTransactionPC", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldTransactionPC)
                        scCommand.Parameters.Add("@fldBatchID", SqlDbType.BigInt).Value = drRow.Item(FieldNamefldBatchID)
                        scCommand.Parameters.Add("@fldTrasnactionMark", SqlDbType.Bit).Value = drRow.Item(FieldNamefldTrasnactionMark)
                        scCommand.Parameters.Add("@fldTrasnactionNote", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldTrasnactionNote)
                        scCommand.Parameters.Add("@fldTransactionSupplier", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldTransactionSupplier)
                        scCommand.Parameters.Add("@fldTransactionPrice", SqlDbType.Money).Value = drRow.Item(FieldNamefldTransactionPrice)
                        scCommand.Parameters.Add("@fldTransactionCustomer", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldTransactionCustomer)
                        scCommand.Parameters.Add("@fldTransactionTareWeight", SqlDbType.Money).Value = drRow.Item(FieldNamefldTransactionTareWeight)
                        scCommand.Parameters.Add("@fldExternalSerial", SqlDbType.NVarChar).Value = drRow.Item(FieldNamefldExternalSerial)
                        scCommand.Parameters.Add("@fldIsProcessed", SqlDbType.Bit).Value = drRow.Item(FieldNamefldIsProcessed)
                        scCommand.Parameters.Add("@fldTransactionActualWeight", SqlDbType.Decimal).Value = drRow.Item(FieldNamefldTransactionActualWeight)
                        scCommand.ExecuteNonQuery()
                    End Using

                    ' End Using would close the connection anyway; disposal also covers the path
                    ' where the command throws.
                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbTransaction.Insert: Error inserting record to table ""Transaction"": " + ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Inserts one row built from separate arguments and returns the generated fldTransactionID as
    ''' a Long. The connection must already be open. This function neither opens nor closes it and
    ''' disposes only its own commands, so the connection stays open afterwards, even after a
    ''' failure. Nullable arguments, and the string arguments that are checked below, are written as
    ''' NULL when they are Nothing. The leading plain-typed arguments are written exactly as given.
    ''' </summary>
    Friend Shared Function Insert(ByVal scConnection As SqlConnection, _
        ByVal strfldProductCode As String, _
        ByVal strfldGradeCode As String, _
        ByVal blnfldTransactionFresh As Boolean, _
        ByVal strfldPackageCode As String, _
        ByVal dtfldTransactionDateTime As Date, _
        ByVal intfldTransactionExpiryOffset As Integer, _
        ByVal dtfldTransactionExpiryDate As Date, _
        ByVal intfldTransactionPieces As Nullable(Of Integer), _
        ByVal decfldTransactionNetWeight As Decimal, _
        ByVal blnfldTransactionExport As Boolean, _
        ByVal shtfldOperatorCode As Short, _
        ByVal blnfldTransactionCarton As Boolean, _
        ByVal lngfldProductEAN As Nullable(Of Long), _
        ByVal lngfldTransactionStateID As Nullable(Of Long), _
        ByVal blnfldTransactionSold As Nullable(Of Boolean), _
        ByVal strfldTransactionPC As String, _
        ByVal lngfldBatchID As Nullable(Of Long), _
        ByVal blnfldTrasnactionMark As Nullable(Of Boolean), _
        ByVal strfldTrasnactionNote As String, _
        ByVal strfldTransactionSupplier As String, _
        ByVal decfldTransactionPrice As Nullable(Of Decimal), _
        ByVal strfldTransactionCustomer As String, _
        ByVal decfldTransactionTareWeight As Nullable(Of Decimal), _
        ByVal strfldExternalSerial As String, _
        ByVal blnfldIsProcessed As Nullable(Of Boolean), _
        ByVal decfldTransactionActualWeight As Nullable(Of Decimal)) As Long

        Using trace As TraceObject = New TraceObject()
            Try
                ' The column and value lists are identical to InsertAutoKeys. Keep all three
                ' copies aligned by position with the bindings below.
                Dim strSQL As String = _
                    "INSERT INTO [Transaction] " & _
                    "([fldProductCode], " & _
                    "[fldGradeCode], " & _
                    "[fldTransactionFresh], " & _
                    "[fldPackageCode], " & _
                    "[fldTransactionDateTime], " & _
                    "[fldTransactionExpiryOffset], " & _
                    "[fldTransactionExpiryDate], " & _
                    "[fldTransactionPieces], " & _
                    "[fldTransactionNetWeight], " & _
                    "[fldTransactionExport], " & _
                    "[fldOperatorCode], " & _
                    "[fldTransactionCarton], " & _
                    "[fldProductEAN], " & _
                    "[fldTransactionStateID], " & _
                    "[fldTransactionSold], " & _
                    "[fldTransactionPC], " & _
                    "[fldBatchID], " & _
                    "[fldTrasnactionMark], " & _
                    "[fldTrasnactionNote], " & _
                    "[fldTransactionSupplier], " & _
                    "[fldTransactionPrice], " & _
                    "[fldTransactionCustomer], " & _
                    "[fldTransactionTareWeight], " & _
                    "[fldExternalSerial], " & _
                    "[fldIsProcessed], " & _
                    "[fldTransactionActualWeight]) " & _
                "VALUES " & _
                    "(@fldProductCode, " & _
                    "@fldGradeCode, " & _
                    "@fldTransactionFresh, " & _
                    "@fldPackageCode, " & _
                    "@fldTransactionDateTime, " & _
                    "@fldTransactionExpiryOffset, " & _
                    "@fldTransactionExpiryDate, " & _
                    "@fldTransactionPieces, " & _
                    "@fldTransactionNetWeight, " & _
                    "@fldTransactionExport, " & _
                    "@fldOperatorCode, " & _
                    "@fldTransactionCarton, " & _
                    "@fldProductEAN, " & _
                    "@fldTransactionStateID, " & _
                    "@fldTransactionSold, " & _
                    "@fldTransactionPC, " & _
                    "@fldBatchID, " & _
                    "@fldTrasnactionMark, " & _
                    "@fldTrasnactionNote, " & _
                    "@fldTransactionSupplier, " & _
                    "@fldTransactionPrice, " & _
                    "@fldTransactionCustomer, " & _
                    "@fldTransactionTareWeight, " & _
                    "@fldExternalSerial, " & _
                    "@fldIsProcessed, " & _
                    "@fldTransactionActualWeight)"

                ' Assigned only after both the INSERT and the identity query succeed.
                Dim lngNewfldTransactionID As Long

                Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    ' Product, grade and package codes are bound without a Nothing check, unlike
                    ' the optional strings below. A Nothing here leaves the parameter unsupplied,
                    ' and SqlClient rejects the command.
                    scCommand.Parameters.Add("@fldProductCode", SqlDbType.VarChar).Value = strfldProductCode
                    scCommand.Parameters.Add("@fldGradeCode", SqlDbType.VarChar).Value = strfldGradeCode
                    scCommand.Parameters.Add("@fldTransactionFresh", SqlDbType.Bit).Value = blnfldTransactionFresh
                    scCommand.Parameters.Add("@fldPackageCode", SqlDbType.VarChar).Value = strfldPackageCode
                    ' SqlDbType.DateTime covers only years 1753 through 9999. An unset Date, which
                    ' is Date.MinValue in year 1, therefore fails when executed.
                    scCommand.Parameters.Add("@fldTransactionDateTime", SqlDbType.DateTime).Value = dtfldTransactionDateTime
                    ' The expiry offset and the expiry date are both written exactly as passed.
                    ' Nothing here derives one from the other or checks that they agree.
                    scCommand.Parameters.Add("@fldTransactionExpiryOffset", SqlDbType.Int).Value = intfldTransactionExpiryOffset
                    scCommand.Parameters.Add("@fldTransactionExpiryDate", SqlDbType.DateTime).Value = dtfldTransactionExpiryDate
                    ' For a Nullable, Is Nothing is True when HasValue is False. In that case
                    ' DBNull.Value is bound, because a Value of Nothing would count as unsupplied.
                    ' Passing 12 binds 12, and passing Nothing stores NULL.
                    If intfldTransactionPieces Is Nothing Then
                        scCommand.Parameters.Add("@fldTransactionPieces", SqlDbType.Int).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldTransactionPieces", SqlDbType.Int).Value = intfldTransactionPieces
                    End If
                    scCommand.Parameters.Add("@fldTransactionNetWeight", SqlDbType.Money).Value = decfldTransactionNetWeight
                    scCommand.Parameters.Add("@fldTransactionExport", SqlDbType.Bit).Value = blnfldTransactionExport
                    scCommand.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = shtfldOperatorCode
                    scCommand.Parameters.Add("@fldTransactionCarton", SqlDbType.Bit).Value = blnfldTransactionCarton
                    ' The same Nothing-to-NULL pattern applies. A lngfldProductEAN of
                    ' 5012345678900 is stored as that number, and Nothing stores NULL.
                    If lngfldProductEAN Is Nothing Then
                        scCommand.Parameters.Add("@fldProductEAN", SqlDbType.BigInt).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldProductEAN", SqlDbType.BigInt).Value = lngfldProductEAN
                    End If
                    If lngfldTransactionStateID Is Nothing Then
                        scCommand.Parameters.Add("@fldTransactionStateID", SqlDbType.BigInt).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldTransactionStateID", SqlDbType.BigInt).Value = lngfldTransactionStateID
                    End If
                    If blnfldTransactionSold Is Nothing Then
                        scCommand.Parameters.Add("@fldTransactionSold", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldTransactionSold", SqlDbType.Bit).Value = blnfldTransactionSold
                    End If
                    ' For strings, only Nothing becomes NULL. Any other string, including a
                    ' zero-length one, is stored as text.
                    If strfldTransactionPC Is Nothing Then
                        scCommand.Parameters.Add("@fldTransactionPC", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldTransactionPC", SqlDbType.VarChar).Value = strfldTransactionPC
                    End If
                    If lngfldBatchID Is Nothing Then
                        scCommand.Parameters.Add("@fldBatchID", SqlDbType.BigInt).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldBatchID", SqlDbType.BigInt).Value = lngfldBatchID
                    End If
                    If blnfldTrasnactionMark Is Nothing Then
                        scCommand.Parameters.Add("@fldTrasnactionMark", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldTrasnactionMark", SqlDbType.Bit).Value = blnfldTrasnactionMark
                    End If
                    If strfldTrasnactionNote Is Nothing Then
                        scCommand.Parameters.Add("@fldTrasnactionNote", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldTrasnactionNote", SqlDbType.VarChar).Value = strfldTrasnactionNote
                    End If
                    If strfldTransactionSupplier Is Nothing Then
                        scCommand.Parameters.Add("@fldTransactionSupplier", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldTransactionSupplier", SqlDbType.VarChar).Value = strfldTransactionSupplier
                    End If
                    ' A price of Nothing stores NULL. A value is bound as Money with four decimal
                    ' places, like net and tare weight.
                    If decfldTransactionPrice Is Nothing Then
                        scCommand.Parameters.Add("@fldTransactionPrice", SqlDbType.Money).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldTransactionPrice", SqlDbType.Money).Value = decfldTransactionPrice
                    End If
                    If strfldTransactionCustomer Is Nothing Then
                        scCommand.Parameters.Add("@fldTransactionCustomer", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldTransactionCustomer", SqlDbType.VarChar).Value = strfldTransactionCustomer
                    End If
                    If decfldTransactionTareWeight Is Nothing Then
                        scCommand.Parameters.Add("@fldTransactionTareWeight", SqlDbType.Money).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldTransactionTareWeight", SqlDbType.Money).Value = decfldTransactionTareWeight
                    End If
                    ' Of the optional strings, this is the only one sent as Unicode NVarChar.
                    If strfldExternalSerial Is Nothing Then
                        scCommand.Parameters.Add("@fldExternalSerial", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldExternalSerial", SqlDbType.NVarChar).Value = strfldExternalSerial
                    End If
                    If blnfldIsProcessed Is Nothing Then
                        scCommand.Parameters.Add("@fldIsProcessed", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldIsProcessed", SqlDbType.Bit).Value = blnfldIsProcessed
                    End If
                    ' When a value is present, SqlClient infers the Decimal precision and scale
                    ' from it, since none are set. For example, 12.345 is sent with scale 3.
                    If decfldTransactionActualWeight Is Nothing Then
                        scCommand.Parameters.Add("@fldTransactionActualWeight", SqlDbType.Decimal).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldTransactionActualWeight", SqlDbType.Decimal).Value = decfldTransactionActualWeight
                    End If
                    ' This runs on the caller's connection. Any error raised here skips the
                    ' identity query and reaches the generic catch.
                    scCommand.ExecuteNonQuery()
                End Using

                ' Reading @@Identity is tied to this connection. It gives the ID of the row just
                ' inserted only because this same session ran the INSERT immediately before.
                Using scIdentityCommand As SqlCommand = New SqlCommand("SELECT @@Identity", scConnection)
                    scIdentityCommand.CommandTimeout = 60
                    ' CLng converts the numeric result of ExecuteScalar to Long, so 1057 becomes
                    ' 1057L. If no identity was produced, the result is DBNull, CLng throws
                    ' InvalidCastException, and the generic catch wraps it.
                    lngNewfldTransactionID = CLng(scIdentityCommand.ExecuteScalar())
                End Using

                ' The function returns only after both commands succeed. On any failure it throws
                ' rather than returning a default of 0.
                Return lngNewfldTransactionID

            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                ' The connection belongs to the caller and is not closed here. After this
                ' exception the caller decides whether to keep using it or dispose it.
                Throw New ApplicationException("clsDbTransaction.Insert: Error inserting record to table ""Transaction"": " + ex.Message, ex)
            End Try
        End Using
    End Function

End Class
