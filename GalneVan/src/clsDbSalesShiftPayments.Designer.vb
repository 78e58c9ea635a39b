Option Strict Off
Option Explicit On

Partial Public NotInheritable Class clsDbSalesShiftPayments

#Region "static stuff"

#Region "Table functions"

#Region "LookupDataRowFromTable"
    ''' <summary>
    ''' Lookup single record using ADO.NET 1.1 DataTable.Select method. Returns the first matching record.
    ''' </summary>
    Friend Shared Function LookupDataRowFromTable(ByVal dtTable As clsDtSalesShiftPayments, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDrSalesShiftPayments
        Using objTrace As New modPerformance.TraceObject
            Dim astrParts As New System.Collections.Generic.List(Of String)
            Try
                For Each spParam As System.Data.SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

                    If TypeOf spParam.Value Is String Then
                        astrParts.Add(spParam.ParameterName.Substring(1) & " = '" & CStr(spParam.Value).Replace("'", "''") & "'")
                    ElseIf TypeOf spParam.Value Is Boolean Then
                        astrParts.Add(spParam.ParameterName.Substring(1) & " = " & CStr(CBool(spParam.Value)))
                    ElseIf TypeOf spParam.Value Is Date Then
                        astrParts.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.DateTimeFormat, spParam.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", spParam.Value))
                    ElseIf IsNumeric(spParam.Value) Then
                        astrParts.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.NumberFormat, spParam.ParameterName.Substring(1) & " = {0}", spParam.Value))
                    ElseIf TypeOf spParam.Value Is System.Guid Then
                        astrParts.Add(spParam.ParameterName.Substring(1) & " = '" & spParam.Value.ToString & "'")
                    Else
                        Throw New System.ApplicationException("Cannot select by data type '" & spParam.Value.GetType.ToString & "' on field [" & spParam.ParameterName.Substring(1) & "]")
                    End If
                Next

                Dim adrResults() As clsDrSalesShiftPayments = dtTable.Select(String.Join(" AND ", astrParts.ToArray))
                If adrResults Is Nothing OrElse adrResults.Length = 0 Then Return Nothing
                Return adrResults(0)
            Catch ex As System.Threading.ThreadAbortException
                Throw
            Catch ex As System.Exception
                objTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbSalesShiftPayments.LookupDataRowFromTable: Error filtering data in table ""SalesShiftPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Function
#End Region

#Region "LookupDataTableFromTable"
    ''' <summary>
    ''' Lookup set of records using ADO.NET 1.1 DataTable.Select method.
    ''' </summary>
    Friend Shared Function LookupDataTableFromTable(ByVal dtTable As clsDtSalesShiftPayments, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtSalesShiftPayments
        Using objTrace As New modPerformance.TraceObject
            Dim astrParts As New System.Collections.Generic.List(Of String)
            Dim dtResults As clsDtSalesShiftPayments
            Try
                dtResults = New clsDtSalesShiftPayments

                For Each spParam As System.Data.SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

                    If TypeOf spParam.Value Is String Then
                        astrParts.Add(spParam.ParameterName.Substring(1) & " = '" & CStr(spParam.Value).Replace("'", "''") & "'")
                    ElseIf TypeOf spParam.Value Is Boolean Then
                        astrParts.Add(spParam.ParameterName.Substring(1) & " = " & CStr(CBool(spParam.Value)))
                    ElseIf TypeOf spParam.Value Is Date Then
                        astrParts.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.DateTimeFormat, spParam.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", spParam.Value))
                    ElseIf IsNumeric(spParam.Value) Then
                        astrParts.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.NumberFormat, spParam.ParameterName.Substring(1) & " = {0}", spParam.Value))
                    ElseIf TypeOf spParam.Value Is System.Guid Then
                        astrParts.Add(spParam.ParameterName.Substring(1) & " = '" & spParam.Value.ToString & "'")
                    Else
                        Throw New System.ApplicationException("Cannot select by data type '" & spParam.Value.GetType.ToString & "' on field [" & spParam.ParameterName.Substring(1) & "]")
                    End If
                Next


                Dim adrResults() As clsDrSalesShiftPayments = dtTable.Select(String.Join(" AND ", astrParts.ToArray))
                If Not adrResults Is Nothing Then
                    For Each drTemp As clsDrSalesShiftPayments In adrResults
                        dtResults.ImportRow(drTemp)
                    Next
                End If
            Catch ex As System.Threading.ThreadAbortException
                Throw
            Catch ex As System.Exception
                objTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbSalesShiftPayments.LookupDataTableFromTable: Error filtering data in table ""SalesShiftPayments"": " & ex.Message, ex)
            End Try

            Return dtResults
        End Using
    End Function
#End Region

#End Region

#Region "Parameter functions"

    Friend Shared Function ParamfldSalesShiftID(ByVal lngfldSalesShiftID As Long) As System.Data.SqlClient.SqlParameter
        Return New System.Data.SqlClient.SqlParameter With {.ParameterName = "@fldSalesShiftID", .SqlDbType = System.Data.SqlDbType.BigInt, .Value = lngfldSalesShiftID}
    End Function

    Friend Shared Function ParamfldPaymentID(ByVal lngfldPaymentID As Long) As System.Data.SqlClient.SqlParameter
        Return New System.Data.SqlClient.SqlParameter With {.ParameterName = "@fldPaymentID", .SqlDbType = System.Data.SqlDbType.BigInt, .Value = lngfldPaymentID}
    End Function

    Friend Shared Function ParamfldSalesShiftPaymentAmount(ByVal decfldSalesShiftPaymentAmount As Decimal) As System.Data.SqlClient.SqlParameter
        Return New System.Data.SqlClient.SqlParameter With {.ParameterName = "@fldSalesShiftPaymentAmount", .SqlDbType = System.Data.SqlDbType.Money, .Value = decfldSalesShiftPaymentAmount}
    End Function

    Friend Shared Function ParamfldSalesShiftPaymentDiffrence(ByVal decfldSalesShiftPaymentDiffrence As Decimal) As System.Data.SqlClient.SqlParameter
        Return New System.Data.SqlClient.SqlParameter With {.ParameterName = "@fldSalesShiftPaymentDiffrence", .SqlDbType = System.Data.SqlDbType.Money, .Value = decfldSalesShiftPaymentDiffrence}
    End Function

    Friend Shared Function ParamfldSalesShiftCountedAmount(ByVal decfldSalesShiftCountedAmount As System.Nullable(Of Decimal)) As System.Data.SqlClient.SqlParameter
        Dim spParam As New System.Data.SqlClient.SqlParameter
        spParam.ParameterName = "@fldSalesShiftCountedAmount"
        spParam.SqlDbType = System.Data.SqlDbType.Money
        If Not decfldSalesShiftCountedAmount.HasValue Then
            spParam.Value = System.DBNull.Value
        Else
            spParam.Value = decfldSalesShiftCountedAmount
        End If
        Return spParam
    End Function

    Friend Shared Function ParamfldSalesShiftPaymentCollected(ByVal decfldSalesShiftPaymentCollected As System.Nullable(Of Decimal)) As System.Data.SqlClient.SqlParameter
        Dim spParam As New System.Data.SqlClient.SqlParameter
        spParam.ParameterName = "@fldSalesShiftPaymentCollected"
        spParam.SqlDbType = System.Data.SqlDbType.Money
        If Not decfldSalesShiftPaymentCollected.HasValue Then
            spParam.Value = System.DBNull.Value
        Else
            spParam.Value = decfldSalesShiftPaymentCollected
        End If
        Return spParam
    End Function

#End Region

#Region "Other functions"

#Region "GetTableData functions"

    ''' <summary>
    ''' Return the payment amount recorded for a sales shift and payment type
    ''' </summary>
    Friend Shared Function GetShiftPaymentFloatOpen(ByVal lngShiftID As Long, lngPaymentID As Long, ByVal scConnection As SqlClient.SqlConnection, Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing) As Decimal
        Using objTrace As New modPerformance.TraceObject
            Dim sqlResult As Object

            Try
                Dim strSQLCommand As String = "SELECT [fldSalesShiftPaymentAmount] FROM [SalesShiftPayments] WHERE [fldSalesShiftID] = @ShiftID AND [fldPaymentID] = @PaymentID"
                Dim scCommand As New SqlClient.SqlCommand(strSQLCommand,
                                                          scConnection,
                                                          stTransaction)

                Using scCommand
                    scCommand.Parameters.AddWithValue("@ShiftID", lngShiftID)
                    scCommand.Parameters.AddWithValue("@PaymentID", lngPaymentID)

                    sqlResult = scCommand.ExecuteScalar()
                    If sqlResult IsNot Nothing AndAlso Not TypeOf sqlResult Is DBNull Then
                        Try
                            GetShiftPaymentFloatOpen = sqlResult
                        Catch
                        End Try
                    End If
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As System.Exception
                objTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbSalesShiftPayments.GetTableData: Error retrieving data from table ""SalesShiftPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Function

#End Region

#End Region

#End Region

    Partial Public Class clsDtSalesShiftPayments
        Inherits TypedTableBase(Of clsDrSalesShiftPayments)

#Region "Class vars"

        Private m_dcfldSalesShiftID As DataColumn
        Private m_dcfldPaymentID As DataColumn
        Private m_dcfldSalesShiftPaymentAmount As DataColumn
        Private m_dcfldSalesShiftPaymentDiffrence As DataColumn
        Private m_dcfldSalesShiftCountedAmount As DataColumn
        Private m_dcfldSalesShiftPaymentCollected As DataColumn
#End Region

#Region "Standard data routines (Elements)"

#Region "Constructors"

        Public Sub New()
            MyBase.New()
            Me.TableName = "SalesShiftPayments"
            Me.BeginInit()
            InitClass()
            Me.EndInit()
        End Sub

        Friend Sub New(ByVal table As DataTable)
            MyBase.New()
            Me.TableName = table.TableName
            If table.CaseSensitive <> table.DataSet.CaseSensitive Then Me.CaseSensitive = table.CaseSensitive
            If table.Locale.ToString <> table.DataSet.Locale.ToString Then Me.Locale = table.Locale
            If table.Namespace <> table.DataSet.Namespace Then Me.Namespace = table.Namespace
            Me.Prefix = table.Prefix
            Me.MinimumCapacity = table.MinimumCapacity
        End Sub

        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
            InitVars()
        End Sub
#End Region

#Region "fldSalesShiftID"

        Public ReadOnly Property fldSalesShiftIDColumn() As DataColumn
            Get
                Return m_dcfldSalesShiftID
            End Get
        End Property
#End Region

#Region "fldPaymentID"

        Public ReadOnly Property fldPaymentIDColumn() As DataColumn
            Get
                Return m_dcfldPaymentID
            End Get
        End Property
#End Region

#Region "fldSalesShiftPaymentAmount"

        Public ReadOnly Property fldSalesShiftPaymentAmountColumn() As DataColumn
            Get
                Return m_dcfldSalesShiftPaymentAmount
            End Get
        End Property
#End Region

#Region "fldSalesShiftPaymentDiffrence"

        Public ReadOnly Property fldSalesShiftPaymentDiffrenceColumn() As DataColumn
            Get
                Return m_dcfldSalesShiftPaymentDiffrence
            End Get
        End Property
#End Region

#Region "fldSalesShiftCountedAmount"

        Public ReadOnly Property fldSalesShiftCountedAmountColumn() As DataColumn
            Get
                Return m_dcfldSalesShiftCountedAmount
            End Get
        End Property
#End Region

#Region "fldSalesShiftPaymentCollected"

        Public ReadOnly Property fldSalesShiftPaymentCollectedColumn() As DataColumn
            Get
                Return m_dcfldSalesShiftPaymentCollected
            End Get
        End Property
#End Region

#Region "Standard table routines"

        Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property

        Public Default ReadOnly Property Item(ByVal index As Integer) As clsDrSalesShiftPayments
            Get
                Return CType(Me.Rows(index), clsDrSalesShiftPayments)
            End Get
        End Property

        Public Event SalesShiftPaymentsRowChanging As SalesShiftPaymentsRowChangeEventHandler

        Public Event SalesShiftPaymentsRowChanged As SalesShiftPaymentsRowChangeEventHandler

        Public Event SalesShiftPaymentsRowDeleted As SalesShiftPaymentsRowChangeEventHandler

        Public Overloads Sub AddSalesShiftPaymentsRow(ByVal row As clsDrSalesShiftPayments)
            Me.Rows.Add(row)
        End Sub

        Public Overloads Function AddSalesShiftPaymentsRow(ByVal fldSalesShiftID As Long, ByVal fldPaymentID As Long, ByVal fldSalesShiftPaymentAmount As Decimal, ByVal fldSalesShiftPaymentDiffrence As Decimal, ByVal fldSalesShiftCountedAmount As Decimal, ByVal fldSalesShiftPaymentCollected As Decimal) As clsDrSalesShiftPayments
            Dim rowSalesShiftPaymentsRow As clsDrSalesShiftPayments = CType(Me.NewRow, clsDrSalesShiftPayments)
            Dim columnValuesArray() As Object = New Object() {fldSalesShiftID, fldPaymentID, fldSalesShiftPaymentAmount, fldSalesShiftPaymentDiffrence, fldSalesShiftCountedAmount, fldSalesShiftPaymentCollected}
            rowSalesShiftPaymentsRow.ItemArray = columnValuesArray
            Me.Rows.Add(rowSalesShiftPaymentsRow)
            Return rowSalesShiftPaymentsRow
        End Function

        Public Overrides Function Clone() As DataTable
            Dim cln As clsDtSalesShiftPayments = CType(MyBase.Clone, clsDtSalesShiftPayments)
            cln.InitVars()
            Return cln
        End Function

        Protected Overrides Function CreateInstance() As DataTable
            Return New clsDtSalesShiftPayments()
        End Function

        Friend Sub InitVars()
            m_dcfldSalesShiftID = MyBase.Columns(clsDbSalesShiftPayments.FieldNamefldSalesShiftID)
            m_dcfldPaymentID = MyBase.Columns(clsDbSalesShiftPayments.FieldNamefldPaymentID)
            m_dcfldSalesShiftPaymentAmount = MyBase.Columns(clsDbSalesShiftPayments.FieldNamefldSalesShiftPaymentAmount)
            m_dcfldSalesShiftPaymentDiffrence = MyBase.Columns(clsDbSalesShiftPayments.FieldNamefldSalesShiftPaymentDiffrence)
            m_dcfldSalesShiftCountedAmount = MyBase.Columns(clsDbSalesShiftPayments.FieldNamefldSalesShiftCountedAmount)
            m_dcfldSalesShiftPaymentCollected = MyBase.Columns(clsDbSalesShiftPayments.FieldNamefldSalesShiftPaymentCollected)
        End Sub

        Private Sub InitClass()
            m_dcfldSalesShiftID = New DataColumn(clsDbSalesShiftPayments.FieldNamefldSalesShiftID, GetType(Long), Nothing, System.Data.MappingType.Element)
            m_dcfldSalesShiftID.AllowDBNull = False
            MyBase.Columns.Add(m_dcfldSalesShiftID)
            m_dcfldPaymentID = New DataColumn(clsDbSalesShiftPayments.FieldNamefldPaymentID, GetType(Long), Nothing, System.Data.MappingType.Element)
            m_dcfldPaymentID.AllowDBNull = False
            MyBase.Columns.Add(m_dcfldPaymentID)
            m_dcfldSalesShiftPaymentAmount = New DataColumn(clsDbSalesShiftPayments.FieldNamefldSalesShiftPaymentAmount, GetType(Decimal), Nothing, System.Data.MappingType.Element)
            m_dcfldSalesShiftPaymentAmount.AllowDBNull = False
            MyBase.Columns.Add(m_dcfldSalesShiftPaymentAmount)
            m_dcfldSalesShiftPaymentDiffrence = New DataColumn(clsDbSalesShiftPayments.FieldNamefldSalesShiftPaymentDiffrence, GetType(Decimal), Nothing, System.Data.MappingType.Element)
            m_dcfldSalesShiftPaymentDiffrence.AllowDBNull = False
            MyBase.Columns.Add(m_dcfldSalesShiftPaymentDiffrence)
            m_dcfldSalesShiftCountedAmount = New DataColumn(clsDbSalesShiftPayments.FieldNamefldSalesShiftCountedAmount, GetType(Decimal), Nothing, System.Data.MappingType.Element)
            m_dcfldSalesShiftCountedAmount.AllowDBNull = True
            MyBase.Columns.Add(m_dcfldSalesShiftCountedAmount)
            m_dcfldSalesShiftPaymentCollected = New DataColumn(clsDbSalesShiftPayments.FieldNamefldSalesShiftPaymentCollected, GetType(Decimal), Nothing, System.Data.MappingType.Element)
            m_dcfldSalesShiftPaymentCollected.AllowDBNull = True
            MyBase.Columns.Add(m_dcfldSalesShiftPaymentCollected)
        End Sub

        Public Function NewSalesShiftPaymentsRow() As clsDrSalesShiftPayments
            Return CType(Me.NewRow, clsDrSalesShiftPayments)
        End Function

        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            Return New clsDrSalesShiftPayments(builder)
        End Function

        Protected Overrides Function GetRowType() As System.Type
            Return GetType(clsDrSalesShiftPayments)
        End Function

        Protected Overrides Sub OnRowChanged(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            If (Not (Me.SalesShiftPaymentsRowChangedEvent) Is Nothing) Then
                RaiseEvent SalesShiftPaymentsRowChanged(Me, New clsDtSalesShiftPaymentsRowChangeEventArgs(CType(e.Row, clsDrSalesShiftPayments), e.Action))
            End If
        End Sub

        Protected Overrides Sub OnRowChanging(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            If (Not (Me.SalesShiftPaymentsRowChangingEvent) Is Nothing) Then
                RaiseEvent SalesShiftPaymentsRowChanging(Me, New clsDtSalesShiftPaymentsRowChangeEventArgs(CType(e.Row, clsDrSalesShiftPayments), e.Action))
            End If
        End Sub

        Protected Overrides Sub OnRowDeleted(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            If (Not (Me.SalesShiftPaymentsRowDeletedEvent) Is Nothing) Then
                RaiseEvent SalesShiftPaymentsRowDeleted(Me, New clsDtSalesShiftPaymentsRowChangeEventArgs(CType(e.Row, clsDrSalesShiftPayments), e.Action))
            End If
        End Sub

#End Region

#End Region

    End Class

End Class
