' Builds SQL Server parameters and in-memory filters for the TRANSACTION table, loads the oldest
' unsold stock row for a product, and defines the typed DataTable those rows live in. The Param
' and LikeParam functions each return a ready SqlParameter whose name starts with '@'.
' LookupDataTableFromTable relies on that prefix: it strips the '@' from each parameter to get a
' column name and turns the value into a DataTable filter expression instead of sending it to the
' server. GetStockTransaction queries the database directly and returns its first row typed as
' clsDrTRANSACTION. clsDtTRANSACTION is the typed table that both the in-memory filter and the
' database query fill.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbTRANSACTION

#Region " Custom Filter "

    ''' <summary>
    ''' Filters rows already held in dtTable without a database round trip. Each parameter becomes
    ''' one "column = value" clause, and all clauses are joined with AND, so every condition must
    ''' hold for a row to be copied. The parameter list the Param helpers build for a SQL query can
    ''' be reused here unchanged. Matching rows are copied into a new table, so the caller can
    ''' change the result without touching dtTable.
    ''' </summary>
    Friend Shared Function LookupDataTableFromTable(ByVal dtTable As clsDbTRANSACTION.clsDtTRANSACTION, ByVal ParamArray aspParams() As SqlParameter) As clsDtTRANSACTION

        Using pctTrace As New modPerformance.TraceObject
            ' Holds one filter clause per parameter, in the order the parameters were passed.
            Dim strFilterParts As New List(Of String)
            Dim aspParam As SqlParameter
            Dim ardr_selected As clsDbTRANSACTION.clsDrTRANSACTION()
            Dim dr_selected As clsDbTRANSACTION.clsDrTRANSACTION
            Dim tbl_data As clsDbTRANSACTION.clsDtTRANSACTION

            ' Any failure except a thread abort is wrapped in an ApplicationException that names
            ' this method and the table, with the original exception kept as the inner exception.
            Try
                ' Create the filtered table
                tbl_data = New clsDbTRANSACTION.clsDtTRANSACTION

                ' loop all parameters that were passed in and create a query string
                For Each aspParam In aspParams
                    ' Checked first because the column name is taken as everything after the first
                    ' character. A parameter named "fldGradeCode" would otherwise become the
                    ' column "ldGradeCode".
                    If aspParam.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)

                    ' The order of these checks sets how a value is written. A String is always
                    ' quoted, even if it looks like a number, so "42" becomes fldProductCode =
                    ' '42'. Single quotes inside strings are doubled, so O'Neil becomes 'O''Neil'.
                    ' Booleans are written as True or False. Dates use the invariant round-trip
                    ' pattern between # signs. Other numbers use invariant formatting, so a
                    ' decimal 1.5 stays "1.5" under any culture.
                    If TypeOf aspParam.Value Is String Then
                        ' Value is a string, enclose in quotes
                        strFilterParts.Add(aspParam.ParameterName.Substring(1) & " = '" & CType(aspParam.Value, String).Replace("'", "''") & "'")

                    ElseIf TypeOf aspParam.Value Is Boolean Then
                        ' Value is bool not need to enclose in quotes
                        strFilterParts.Add(aspParam.ParameterName.Substring(1) & " = " & CBool(aspParam.Value))

                    ElseIf TypeOf aspParam.Value Is DateTime Then
                        ' Value is date, format to datetime and enclose in pounds
                        strFilterParts.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.DateTimeFormat, aspParam.ParameterName.Substring(1) & " = #{0:yyyy-MM-dd'T'HH:mm:ss.fffffff}#", aspParam.Value))

                    ElseIf IsNumeric(aspParam.Value) = True Then
                        ' Is numeric
                        strFilterParts.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.NumberFormat, aspParam.ParameterName.Substring(1) & " = {0}", aspParam.Value))

                    ElseIf TypeOf aspParam.Value Is Guid Then
                        ' A Guid is written as its standard string form in quotes. Values that
                        ' match none of the branches, including DBNull from the nullable Param
                        ' helpers, reach the Else branch and throw.
                        strFilterParts.Add(aspParam.ParameterName.Substring(1) & " = '" & CType(aspParam.Value, Guid).ToString & "'")

                    Else
                        ' Not sure what type to use here, just blow up
                        Throw New ApplicationException("Cannot select by data type '" & aspParam.Value.GetType.ToString & "' on field [" & aspParam.ParameterName.Substring(1) & "]")

                    End If
                Next

                ' Query the data
                ardr_selected = CType(dtTable.Select(String.Join(" AND ", strFilterParts.ToArray)), clsDbTRANSACTION.clsDrTRANSACTION())

                ' If rows are found then load them into the filtered datatable
                If ardr_selected Is Nothing = False Then
                    ' DataTable.Select with no parameters gets an empty filter, which returns
                    ' every row. Select gives an empty array, not Nothing, when no row matches, so
                    ' the result table is then simply empty.
                    For Each dr_selected In ardr_selected
                        ' ImportRow copies the row's values and its RowState into tbl_data, so
                        ' added or modified rows keep that state in the copy.
                        tbl_data.ImportRow(dr_selected)
                    Next
                End If

            Catch ex As Threading.ThreadAbortException
                ' Is thrown by redirect pages so don't catch it
                Throw

            Catch ex As Exception
                ' The exception goes to the trace object before it is wrapped, so the original
                ' error is recorded even if a caller later handles the wrapper.
                pctTrace.Exception(ex)
                ' The inner exception is kept, so the original stack trace is still available to
                ' callers.
                Throw New ApplicationException("clsDbTRANSACTION.LookupDataTableFromTable: Error filtering data in table ""TRANSACTION"": " & ex.Message, ex)

            End Try

            ' Only reached when no exception was thrown, so a partly filled table is never
            ' returned.
            Return tbl_data
        End Using

    End Function

#End Region

#Region " Parameters "

    ''' <summary>
    ''' Each Param function pairs a column's '@'-prefixed name with a fixed SqlDbType. Setting the
    ''' type explicitly means ADO.NET does not have to infer it from the value. These names are also
    ''' what LookupDataTableFromTable turns into column names.
    ''' </summary>
    Friend Shared Function ParamfldTransactionID(ByVal lngfldTransactionID As Int64) As SqlParameter
        Return New SqlParameter With {.ParameterName = "@fldTransactionID", .SqlDbType = SqlDbType.BigInt, .Value = lngfldTransactionID}
    End Function

    ''' <summary>
    ''' A Nothing argument is assigned to Value as is, not converted to DBNull. Callers that need an
    ''' explicit SQL NULL for this column cannot get one from this function.
    ''' </summary>
    Friend Shared Function ParamfldProductCode(ByVal strfldProductCode As String) As SqlParameter
        Return New SqlParameter With {.ParameterName = "@fldProductCode", .SqlDbType = SqlDbType.VarChar, .Value = strfldProductCode}
    End Function

    ''' <summary>
    ''' Builds a contains-match value for a LIKE comparison. The text is wrapped in % and any % in
    ''' it is escaped as [%] so it matches a literal percent sign. For example, "10%" becomes
    ''' "%10[%]%". Used with LookupDataTableFromTable, the wrapped text is compared with = like any
    ''' other string.
    ''' </summary>
    Friend Shared Function LikeParamfldProductCode(ByVal strfldProductCode As String) As SqlParameter
        Return New SqlParameter With {.ParameterName = "@fldProductCode", .SqlDbType = SqlDbType.VarChar, .Value = "%" & strfldProductCode.Replace("%", "[%]") & "%"}
    End Function

    Friend Shared Function ParamfldGradeCode(ByVal strfldGradeCode As String) As SqlParameter
        Return New SqlParameter With {.ParameterName = "@fldGradeCode", .SqlDbType = SqlDbType.VarChar, .Value = strfldGradeCode}
    End Function

    Friend Shared Function LikeParamfldGradeCode(ByVal strfldGradeCode As String) As SqlParameter
        Return New SqlParameter With {.ParameterName = "@fldGradeCode", .SqlDbType = SqlDbType.VarChar, .Value = "%" & strfldGradeCode.Replace("%", "[%]") & "%"}
    End Function

    ''' <summary>
    ''' Bit parameters take a plain Boolean. DataTable filters write the same value as True or
    ''' False.
    ''' </summary>
    Friend Shared Function ParamfldTransactionFresh(ByVal blnfldTransactionFresh As Boolean) As SqlParameter
        Return New SqlParameter With {.ParameterName = "@fldTransactionFresh", .SqlDbType = SqlDbType.Bit, .Value = blnfldTransactionFresh}
    End Function

    Friend Shared Function ParamfldPackageCode(ByVal strfldPackageCode As String) As SqlParameter
        Return New SqlParameter With {.ParameterName = "@fldPackageCode", .SqlDbType = SqlDbType.VarChar, .Value = strfldPackageCode}
    End Function

    Friend Shared Function LikeParamfldPackageCode(ByVal strfldPackageCode As String) As SqlParameter
        Return New SqlParameter With {.ParameterName = "@fldPackageCode", .SqlDbType = SqlDbType.VarChar, .Value = "%" & strfldPackageCode.Replace("%", "[%]") & "%"}
    End Function

    ''' <summary>
    ''' SqlDbType.DateTime is narrower than .NET Date: SQL Server's datetime starts at 1753 and
    ''' rounds to about 3 ms. Date.MinValue and similar values fail when the command runs.
    ''' </summary>
    Friend Shared Function ParamfldTransactionDateTime(ByVal dtfldTransactionDateTime As Date) As SqlParameter
        Return New SqlParameter With {.ParameterName = "@fldTransactionDateTime", .SqlDbType = SqlDbType.DateTime, .Value = dtfldTransactionDateTime}
    End Function

    Friend Shared Function ParamfldTransactionExpiryOffset(ByVal intfldTransactionExpiryOffset As Int32) As SqlParameter
        Return New SqlParameter With {.ParameterName = "@fldTransactionExpiryOffset", .SqlDbType = SqlDbType.Int, .Value = intfldTransactionExpiryOffset}
    End Function

    Friend Shared Function ParamfldTransactionExpiryDate(ByVal dtfldTransactionExpiryDate As Date) As SqlParameter
        Return New SqlParameter With {.ParameterName = "@fldTransactionExpiryDate", .SqlDbType = SqlDbType.DateTime, .Value = dtfldTransactionExpiryDate}
    End Function

    ''' <summary>
    ''' Nullable columns use this longer form. When there is no value, Value is set to DBNull.Value,
    ''' which ADO.NET sends as SQL NULL. Leaving Value as Nothing would count as no value being
    ''' supplied for the parameter.
    ''' </summary>
    Friend Shared Function ParamfldTransactionPieces(ByVal intfldTransactionPieces As System.Nullable(Of Int32)) As SqlParameter
        Dim param_ret As New SqlParameter

        param_ret.ParameterName = "@fldTransactionPieces"

        param_ret.SqlDbType = SqlDbType.Int

        ' HasValue is False only for an empty Nullable. Zero is a real value and is sent as 0, not
        ' NULL.
        If intfldTransactionPieces.HasValue = False Then
            param_ret.Value = DBNull.Value
        Else
            param_ret.Value = intfldTransactionPieces
        End If

        Return param_ret
    End Function

    ''' <summary>
    ''' Weights are sent as SQL money, which keeps four decimal places, so a Decimal with more
    ''' digits is rounded by the server.
    ''' </summary>
    Friend Shared Function ParamfldTransactionNetWeight(ByVal decfldTransactionNetWeight As Decimal) As SqlParameter
        Return New SqlParameter With {.ParameterName = "@fldTransactionNetWeight", .SqlDbType = SqlDbType.Money, .Value = decfldTransactionNetWeight}
    End Function

    Friend Shared Function ParamfldTransactionExport(ByVal blnfldTransactionExport As Boolean) As SqlParameter
        Return New SqlParameter With {.ParameterName = "@fldTransactionExport", .SqlDbType = SqlDbType.Bit, .Value = blnfldTransactionExport}
    End Function

    ''' <summary>
    ''' Uses SmallInt, so values must fit in Int16, which the parameter type already enforces.
    ''' </summary>
    Friend Shared Function ParamfldOperatorCode(ByVal shtfldOperatorCode As Int16) As SqlParameter
        Return New SqlParameter With {.ParameterName = "@fldOperatorCode", .SqlDbType = SqlDbType.SmallInt, .Value = shtfldOperatorCode}
    End Function

    Friend Shared Function ParamfldTransactionCarton(ByVal blnfldTransactionCarton As Boolean) As SqlParameter
        Return New SqlParameter With {.ParameterName = "@fldTransactionCarton", .SqlDbType = SqlDbType.Bit, .Value = blnfldTransactionCarton}
    End Function

    ''' <summary>
    ''' Works the same way as the pieces parameter. An EAN that is not set goes to the database as
    ''' NULL.
    ''' </summary>
    Friend Shared Function ParamfldProductEAN(ByVal lngfldProductEAN As System.Nullable(Of Int64)) As SqlParameter
        Dim param_ret As New SqlParameter

        param_ret.ParameterName = "@fldProductEAN"

        param_ret.SqlDbType = SqlDbType.BigInt

        If lngfldProductEAN.HasValue = False Then
            param_ret.Value = DBNull.Value
        Else
            param_ret.Value = lngfldProductEAN
        End If

        Return param_ret
    End Function

    Friend Shared Function ParamfldTransactionStateID(ByVal lngfldTransactionStateID As System.Nullable(Of Int64)) As SqlParameter
        Dim param_ret As New SqlParameter

        param_ret.ParameterName = "@fldTransactionStateID"

        param_ret.SqlDbType = SqlDbType.BigInt

        If lngfldTransactionStateID.HasValue = False Then
            param_ret.Value = DBNull.Value
        Else
            param_ret.Value = lngfldTransactionStateID
        End If

        Return param_ret
    End Function

    ''' <summary>
    ''' For a nullable bit, an empty Nullable gives NULL, as distinct from False.
    ''' GetStockTransaction treats NULL and 0 alike as unsold.
    ''' </summary>
    Friend Shared Function ParamfldTransactionSold(ByVal blnfldTransactionSold As System.Nullable(Of Boolean)) As SqlParameter
        Dim param_ret As New SqlParameter

        param_ret.ParameterName = "@fldTransactionSold"

        param_ret.SqlDbType = SqlDbType.Bit

        If blnfldTransactionSold.HasValue = False Then
            param_ret.Value = DBNull.Value
        Else
            param_ret.Value = blnfldTransactionSold
        End If

        Return param_ret
    End Function

    ''' <summary>
    ''' For strings, only Nothing becomes NULL. An empty string is sent as an empty string, so the
    ''' two stay distinct in the column.
    ''' </summary>
    Friend Shared Function ParamfldTransactionPC(ByVal strfldTransactionPC As String) As SqlParameter
        Dim param_ret As New SqlParameter

        param_ret.ParameterName = "@fldTransactionPC"

        param_ret.SqlDbType = SqlDbType.VarChar

        If strfldTransactionPC Is Nothing Then
            param_ret.Value = DBNull.Value
        Else
            param_ret.Value = strfldTransactionPC
        End If

        Return param_ret
    End Function

    ''' <summary>
    ''' Unlike ParamfldTransactionPC, this calls Replace on the argument, so it needs a non-Nothing
    ''' string.
    ''' </summary>
    Friend Shared Function LikeParamfldTransactionPC(ByVal strfldTransactionPC As String) As SqlParameter
        Return New SqlParameter With {.ParameterName = "@fldTransactionPC", .SqlDbType = SqlDbType.VarChar, .Value = "%" & strfldTransactionPC.Replace("%", "[%]") & "%"}
    End Function

    Friend Shared Function ParamfldBatchID(ByVal lngfldBatchID As System.Nullable(Of Int64)) As SqlParameter
        Dim param_ret As New SqlParameter

        param_ret.ParameterName = "@fldBatchID"

        param_ret.SqlDbType = SqlDbType.BigInt

        If lngfldBatchID.HasValue = False Then
            param_ret.Value = DBNull.Value
        Else
            param_ret.Value = lngfldBatchID
        End If

        Return param_ret
    End Function

    ''' <summary>
    ''' The column name is spelled fldTrasnactionMark here, and it must match the database column
    ''' and the typed table exactly.
    ''' </summary>
    Friend Shared Function ParamfldTrasnactionMark(ByVal blnfldTrasnactionMark As System.Nullable(Of Boolean)) As SqlParameter
        Dim param_ret As New SqlParameter

        param_ret.ParameterName = "@fldTrasnactionMark"

        param_ret.SqlDbType = SqlDbType.Bit

        If blnfldTrasnactionMark.HasValue = False Then
            param_ret.Value = DBNull.Value
        Else
            param_ret.Value = blnfldTrasnactionMark
        End If

        Return param_ret
    End Function

    ''' <summary>
    ''' Follows the same Nothing-to-NULL rule as the other string parameters, for the
    ''' fldTrasnactionNote column.
    ''' </summary>
    Friend Shared Function ParamfldTrasnactionNote(ByVal strfldTrasnactionNote As String) As SqlParameter
        Dim param_ret As New SqlParameter

        param_ret.ParameterName = "@fldTrasnactionNote"

        param_ret.SqlDbType = SqlDbType.VarChar

        If strfldTrasnactionNote Is Nothing Then
            param_ret.Value = DBNull.Value
        Else
            param_ret.Value = strfldTrasnactionNote
        End If

        Return param_ret
    End Function

    Friend Shared Function LikeParamfldTrasnactionNote(ByVal strfldTrasnactionNote As String) As SqlParameter
        Return New SqlParameter With {.ParameterName = "@fldTrasnactionNote", .SqlDbType = SqlDbType.VarChar, .Value = "%" & strfldTrasnactionNote.Replace("%", "[%]") & "%"}
    End Function

    Friend Shared Function ParamfldTransactionSupplier(ByVal strfldTransactionSupplier As String) As SqlParameter
        Dim param_ret As New SqlParameter

        param_ret.ParameterName = "@fldTransactionSupplier"

        param_ret.SqlDbType = SqlDbType.VarChar

        If strfldTransactionSupplier Is Nothing Then
            param_ret.Value = DBNull.Value
        Else
            param_ret.Value = strfldTransactionSupplier
        End If

        Return param_ret
    End Function

    Friend Shared Function LikeParamfldTransactionSupplier(ByVal strfldTransactionSupplier As String) As SqlParameter
        Return New SqlParameter With {.ParameterName = "@fldTransactionSupplier", .SqlDbType = SqlDbType.VarChar, .Value = "%" & strfldTransactionSupplier.Replace("%", "[%]") & "%"}
    End Function

    ''' <summary>
    ''' Tare weight uses money like net weight, but it is nullable, so a missing tare is stored as
    ''' NULL, not zero.
    ''' </summary>
    Friend Shared Function ParamfldTransactionTareWeight(ByVal decfldTransactionTareWeight As System.Nullable(Of Decimal)) As SqlParameter
        Dim param_ret As New SqlParameter

        param_ret.ParameterName = "@fldTransactionTareWeight"

        param_ret.SqlDbType = SqlDbType.Money

        If decfldTransactionTareWeight.HasValue = False Then
            param_ret.Value = DBNull.Value
        Else
            param_ret.Value = decfldTransactionTareWeight
        End If

        Return param_ret
    End Function

    Friend Shared Function ParamfldTransactionPrice(ByVal decfldTransactionPrice As System.Nullable(Of Decimal)) As SqlParameter
        Dim param_ret As New SqlParameter

        param_ret.ParameterName = "@fldTransactionPrice"

        param_ret.SqlDbType = SqlDbType.Money

        If decfldTransactionPrice.HasValue = False Then
            param_ret.Value = DBNull.Value
        Else
            param_ret.Value = decfldTransactionPrice
        End If

        Return param_ret
    End Function

    Friend Shared Function ParamfldTransactionCustomer(ByVal strfldTransactionCustomer As String) As SqlParameter
        Dim param_ret As New SqlParameter

        param_ret.ParameterName = "@fldTransactionCustomer"

        param_ret.SqlDbType = SqlDbType.VarChar

        If strfldTransactionCustomer Is Nothing Then
            param_ret.Value = DBNull.Value
        Else
            param_ret.Value = strfldTransactionCustomer
        End If

        Return param_ret
    End Function

    Friend Shared Function LikeParamfldTransactionCustomer(ByVal strfldTransactionCustomer As String) As SqlParameter
        Return New SqlParameter With {.ParameterName = "@fldTransactionCustomer", .SqlDbType = SqlDbType.VarChar, .Value = "%" & strfldTransactionCustomer.Replace("%", "[%]") & "%"}
    End Function

    ''' <summary>
    ''' This is one of the two columns sent as NVarChar rather than VarChar, so Unicode text is not
    ''' converted to the server code page.
    ''' </summary>
    Friend Shared Function ParamfldExternalSerial(ByVal strfldExternalSerial As String) As SqlParameter
        Dim param_ret As New SqlParameter

        param_ret.ParameterName = "@fldExternalSerial"

        param_ret.SqlDbType = SqlDbType.NVarChar

        If strfldExternalSerial Is Nothing Then
            param_ret.Value = DBNull.Value
        Else
            param_ret.Value = strfldExternalSerial
        End If

        Return param_ret
    End Function

    ''' <summary>
    ''' Same escaping as the other LikeParam functions, with the type kept as NVarChar to match the
    ''' column.
    ''' </summary>
    Friend Shared Function LikeParamfldExternalSerial(ByVal strfldExternalSerial As String) As SqlParameter
        Return New SqlParameter With {.ParameterName = "@fldExternalSerial", .SqlDbType = SqlDbType.NVarChar, .Value = "%" & strfldExternalSerial.Replace("%", "[%]") & "%"}
    End Function

#End Region

#Region " Foreign Keys from the TRANSACTION database table. "

    ''' <summary>
    ''' Returns the oldest unsold stock row with a net weight for the given product code
    ''' </summary>
    Public Shared Function GetStockTransaction(ByVal scConnection As SqlConnection, _
                          ByVal strProductCode As String) As clsDbTRANSACTION.clsDrTRANSACTION

        ' Stays Nothing when no row qualifies, and callers must check for Nothing before using the
        ' result.
        Dim rData As clsDbTRANSACTION.clsDrTRANSACTION = Nothing

        Try
            ' Stock means a row with a net weight of at least 0.001, so zero and negative weights
            ' are excluded. Its sold flag must also be NULL or 0. TOP 1 with ascending transaction
            ' time picks the oldest such row, so stock is taken first in, first out. The column
            ' list matches the typed table's columns, so Fill maps them by name.
            Dim strSQL As String = "SELECT TOP 1 [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], " _
                & "[fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], " _
                & "[fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], " _
                & "[fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionPrice], [fldTransactionCustomer], [fldTransactionTareWeight], [fldExternalSerial] " _
                & "FROM [Transaction] WHERE [fldTransactionNetWeight] >= 0.001 AND [fldProductCode] = @ProductCode " _
                & "AND ([fldTransactionSold] IS NULL OR [fldTransactionSold] = 0) " _
                & "ORDER BY [fldTransactionDateTime] ASC;"

            ' The connection is supplied by the caller and not disposed here. Only the command,
            ' adapter and table are scoped to this call.
            Using sqlCommand As New SqlCommand(strSQL, scConnection)

                ' Thirty seconds before the command times out, which surfaces as an exception
                ' wrapped below.
                sqlCommand.CommandTimeout = 30

                ' The product code is passed as a parameter rather than joined into the SQL text,
                ' so quotes in the code cannot change the query.
                sqlCommand.Parameters.Add("@ProductCode", SqlDbType.NVarChar).Value = strProductCode

                Using sqlAdapter As New SqlDataAdapter(sqlCommand)

                    Using dtData As New clsDbTRANSACTION.clsDtTRANSACTION

                        ' Fill opens the connection if it is closed and returns it to its previous
                        ' state afterwards, so either an open or a closed connection works.
                        sqlAdapter.Fill(dtData)

                        ' With TOP 1 the table holds zero or one row. Zero leaves rData as
                        ' Nothing.
                        If dtData.Rows.Count > 0 Then

                            ' The cast succeeds because the typed table creates clsDrTRANSACTION
                            ' rows during Fill.
                            rData = CType(dtData.Rows(0), clsDbTRANSACTION.clsDrTRANSACTION)

                        End If

                    End Using

                End Using

            End Using

        Catch ex As System.Threading.ThreadAbortException
            ' Is thrown by redirect pages so don't report it
            Throw

        Catch ex As Exception
            ' Matches LookupDataTableFromTable: errors are wrapped with the method name and the
            ' inner exception is kept. This method does not pass the error to a trace object.
            Throw New ApplicationException("clsDbTransaction.GetStockTransaction: Error retrieving data from table ""Transaction"": " & ex.Message, ex)

        End Try

        ' Returns either the single matching row or Nothing.
        Return rData

    End Function

#End Region

#Region " Typed DataTable Definition "
    Partial Public Class clsDtTRANSACTION
        Inherits System.Data.TypedTableBase(Of clsDbTRANSACTION.clsDrTRANSACTION)

        ''' <summary>
        ''' Gives the table the name "TRANSACTION". InitClass runs between BeginInit and EndInit, so
        ''' the table's setup is applied together once EndInit is called.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Me.TableName = "TRANSACTION"
            ' BeginInit and EndInit must stay paired around InitClass, or the table stays in its
            ' initializing state.
            Me.BeginInit()
            Me.InitClass()
            Me.EndInit()
        End Sub

        ''' <summary>
        ''' Copies settings from an existing table. The table must belong to a DataSet, because each
        ''' check reads table.DataSet.
        ''' </summary>
        Friend Sub New(ByVal table As DataTable)
            Me.TableName = table.TableName
            ' Case sensitivity, locale and namespace are copied only where the source table
            ' overrides its DataSet. Otherwise this table keeps inheriting them.
            If (table.CaseSensitive <> table.DataSet.CaseSensitive) Then
                Me.CaseSensitive = table.CaseSensitive
            End If
            If (table.Locale.ToString <> table.DataSet.Locale.ToString) Then
                Me.Locale = table.Locale
            End If
            If (table.Namespace <> table.DataSet.Namespace) Then
                Me.Namespace = table.Namespace
            End If
            ' Prefix and MinimumCapacity have no DataSet-level default, so they are always copied.
            Me.Prefix = table.Prefix
            Me.MinimumCapacity = table.MinimumCapacity
        End Sub

        ''' <summary>
        ''' Used when the table is deserialized. The base constructor restores the table from the
        ''' serialized data, then InitVars runs instead of InitClass.
        ''' </summary>
        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
            ' Called after MyBase.New, so it sees the restored table.
            Me.InitVars()
        End Sub

        ''' <summary>
        ''' Each Column property returns a stored DataColumn for its field. Code can then use the
        ''' column object directly in place of a name string that must be spelled correctly.
        ''' </summary>
        Public ReadOnly Property fldTransactionIDColumn() As DataColumn
            Get
                Return Me.m_dcfldTransactionID
            End Get
        End Property

        Public ReadOnly Property fldProductCodeColumn() As DataColumn
            Get
                Return Me.m_dcfldProductCode
            End Get
        End Property

        Public ReadOnly Property fldGradeCodeColumn() As DataColumn
            Get
                Return Me.m_dcfldGradeCode
            End Get
        End Property

        Public ReadOnly Property fldTransactionFreshColumn() As DataColumn
            Get
                Return Me.m_dcfldTransactionFresh
            End Get
        End Property

        Public ReadOnly Property fldPackageCodeColumn() As DataColumn
            Get
                Return Me.m_dcfldPackageCode
            End Get
        End Property

        Public ReadOnly Property fldTransactionDateTimeColumn() As DataColumn
            Get
                Return Me.m_dcfldTransactionDateTime
            End Get
        End Property

        Public ReadOnly Property fldTransactionExpiryOffsetColumn() As DataColumn
            Get
                Return Me.m_dcfldTransactionExpiryOffset
            End Get
        End Property

        Public ReadOnly Property fldTransactionExpiryDateColumn() As DataColumn
            Get
                Return Me.m_dcfldTransactionExpiryDate
            End Get
        End Property

        Public ReadOnly Property fldTransactionPiecesColumn() As DataColumn
            Get
                Return Me.m_dcfldTransactionPieces
            End Get
        End Property

        Public ReadOnly Property fldTransactionNetWeightColumn() As DataColumn
            Get
                Return Me.m_dcfldTransactionNetWeight
            End Get
        End Property

        Public ReadOnly Property fldTransactionExportColumn() As DataColumn
            Get
                Return Me.m_dcfldTransactionExport
            End Get
        End Property

        Public ReadOnly Property fldOperatorCodeColumn() As DataColumn
            Get
                Return Me.m_dcfldOperatorCode
            End Get
        End Property

        Public ReadOnly Property fldTransactionCartonColumn() As DataColumn
            Get
                Return Me.m_dcfldTransactionCarton
            End Get
        End Property

        Public ReadOnly Property fldProductEANColumn() As DataColumn
            Get
                Return Me.m_dcfldProductEAN
            End Get
        End Property

        Public ReadOnly Property fldTransactionStateIDColumn() As DataColumn
            Get
                Return Me.m_dcfldTransactionStateID
            End Get
        End Property

        Public ReadOnly Property fldTransactionSoldColumn() As DataColumn
            Get
                Return Me.m_dcfldTransactionSold
            End Get
        End Property

        Public ReadOnly Property fldTransactionPCColumn() As DataColumn
            Get
                Return Me.m_dcfldTransactionPC
            End Get
        End Property

        Public ReadOnly Property fldBatchIDColumn() As DataColumn
            Get
                Return Me.m_dcfldBatchID
            End Get
        End Property

        Public ReadOnly Property fldTrasnactionMarkColumn() As DataColumn
            Get
                Return Me.m_dcfldTrasnactionMark
            End Get
        End Property

        Public ReadOnly Property fldTrasnactionNoteColumn() As DataColumn
            Get
                Return Me.m_dcfldTrasnactionNote
            End Get
        End Property

        Public ReadOnly Property fldTransactionSupplierColumn() As DataColumn
            Get
                Return Me.m_dcfldTransactionSupplier
            End Get
        End Property

        Public ReadOnly Property fldTransactionTareWeightColumn() As DataColumn
            Get
                Return Me.m_dcfldTransactionTareWeight
            End Get
        End Property

        Public ReadOnly Property fldTransactionPriceColumn() As DataColumn
            Get
                Return Me.m_dcfldTransactionPrice
            End Get
        End Property

        Public ReadOnly Property fldTransactionCustomerColumn() As DataColumn
            Get
                Return Me.m_dcfldTransactionCustomer
            End Get
        End Property

        Public ReadOnly Property fldExternalSerialColumn() As DataColumn
            Get
                Return Me.m_dcfldExternalSerial
            End Get
        End Property

        ''' <summary>
        ''' Shortcut for Rows.Count, so callers can size loops over the typed Item indexer.
        ''' </summary>
        Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property

        ''' <summary>
        ''' Returns the row at a zero-based index, already cast to clsDrTRANSACTION. An index
        ''' outside 0 to Count - 1 throws from the Rows collection.
        ''' </summary>
        Public Default ReadOnly Property Item(ByVal index As Integer) As clsDbTRANSACTION.clsDrTRANSACTION
            Get
                Return CType(Me.Rows(index), clsDbTRANSACTION.clsDrTRANSACTION)
            End Get
        End Property

    End Class
#End Region

End Class
