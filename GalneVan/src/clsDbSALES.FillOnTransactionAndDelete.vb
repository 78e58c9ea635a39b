Imports System.Data
Imports System.Data.SqlClient
Imports System.Threading
Imports System.Xml.XPath
Imports System.Xml.Serialization
Imports GalneVan.modGlobals

Partial Public NotInheritable Class clsDbSALES

#Region " Attributes "

#End Region ' Attributes


#Region " Enums "

#End Region ' Enums


#Region " Operations "

    ''' <summary>
    ''' 	Fills a DataSet with all records from the "SALES" table which match the given condition.
    ''' </summary>
    ''' <param name="strOrderBy">Optional SQL "ORDER BY" clause.</param>
    ''' <param name="aspParams">SQL Parameters to be used for the database read.</param>
    ''' <param name="dsDataSet"><see cref="DataSet"/> to be filled with data records.</param>
    ''' <param name="scConnection"><see cref="SqlConnection"/> to be used for the database read.</param>
    ''' <remarks>
    ''' 	The parameter names must be the same as the corresponding column names,
    ''' 	prefixed with an at sign ("@"). 
    ''' </remarks>
    ''' <example>
    '''   <code language="VB">
    '''     FillLikeSort(
    '''     dsDataSet, strOrderBy, scConnection, aspParams)
    '''   </code>
    ''' </example>
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)

        ' Each call runs inside its own TraceObject, so both failure paths can log through
        ' objTrace before the exception leaves the method.
        Using objTrace As New TraceObject

            Try

                Dim strSQL As String
                ' This column list sets the column order of the "SALES" DataTable the first time
                ' Fill creates it. Every SELECT in this class lists the same 19 columns, so tables
                ' filled by different overloads stay compatible.
                strSQL = "SELECT " & _
                  "[fldSaleID], " & _
                  "[fldSaleDateTime], " & _
                  "[fldOperatorCode], " & _
                  "[fldCustomerID], " & _
                  "[fldSaleMoneyReceived], " & _
                  "[fldDiscountResonID], " & _
                  "[fldDiscountTypeID], " & _
                  "[fldSaleDiscount], " & _
                  "[fldSaleInvoiceNumber], " & _
                  "[fldSaleMarkDown], " & _
                  "[fldSaleComputerName], " & _
                  "[fldSaledHold], " & _
                  "[fldSaleHoldComment], " & _
                  "[fldSalesShiftID], " & _
                  "[fldSaleGrandTotalEx], " & _
                  "[fldSalePostcode], " & _
                  "[fldSaleComplete], " & _
                  "[fldSaleInTender], " & _
                  "[fldSaleTaxTotal] " & _
                  "FROM [SALES]"

                Dim alWhere As New List(Of String)
                For Each sp As SqlParameter In aspParams
                    ' The column name comes from the parameter name: "@fldSaleID" filters
                    ' [fldSaleID]. Trim("@"c) strips '@' from both ends. The rest of the name goes
                    ' into the SQL text as written, inside brackets, so it must be a real SALES
                    ' column.
                    If Not sp.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If
                    If TypeOf sp.Value Is String Then
                        ' A String value turns the filter into LIKE, so % and _ inside the value
                        ' act as wildcards. Any non-String value, including DBNull or Nothing,
                        ' gets an exact =. For example, @fldSalePostcode = "AB%" plus
                        ' @fldSalesShiftID = 3 gives "WHERE [fldSalePostcode] LIKE
                        ' @fldSalePostcode AND [fldSalesShiftID] = @fldSalesShiftID".
                        alWhere.Add("[" & sp.ParameterName.Trim("@"c) & "] LIKE " & sp.ParameterName)
                    Else
                        alWhere.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
                    End If
                Next
                ' With no parameters the query has no WHERE and returns every row in SALES.
                If alWhere.Count > 0 Then
                    strSQL = strSQL & " WHERE " & Join(alWhere.ToArray, " AND ")
                End If

                ' strOrderBy is placed into the SQL text exactly as given after ORDER BY, on every
                ' call. It must be a non-empty, valid sort list such as "[fldSaleDateTime] DESC".
                strSQL = strSQL & " ORDER BY " & strOrderBy
                Using cmSELECT As New SqlCommand(strSQL, scConnection)
                    ' Five seconds. A slower query fails with a timeout SqlException, which the
                    ' handler below wraps.
                    cmSELECT.CommandTimeout = 5
                    ' The caller's parameter objects are attached to this command's collection. A
                    ' parameter still held by another command's collection makes AddRange throw.
                    cmSELECT.Parameters.AddRange(aspParams)

                    Using daSELECT As New SqlDataAdapter(cmSELECT)

                        ' If scConnection is closed, Fill opens it and closes it again afterwards;
                        ' an open connection is left open. Rows go into the table named "SALES",
                        ' which Fill creates if it is absent. Calling again on the same data set
                        ' adds the rows a second time unless that table has a primary key.
                        daSELECT.Fill(dsDataSet, "SALES")

                    End Using

                End Using

            Catch _ex As ThreadAbortException

                ' The abort is logged and rethrown unchanged with Throw, so the general handler
                ' below never wraps it in ApplicationException. The runtime would raise it again
                ' at the end of the Catch in any case.
                objTrace.Exception(_ex)
                Throw

            Catch ex As Exception

                objTrace.Exception(ex)
                ' Every other failure is logged and rethrown as ApplicationException with the
                ' original as InnerException. That includes timeouts, bad column names and the
                ' missing-'@' check above.
                Throw New ApplicationException("clsDbSALES.Fill: Error retrieving data from table ""SALES"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' 	Fills a DataSet with all records from the "SALES" table which match the primary key given.
    ''' </summary>
    ''' <param name="lngfldSaleID">Value for record selection.</param>
    ''' <param name="dsDataSet"><see cref="DataSet"/> to be filled with data records.</param>
    ''' <param name="scConnection"><see cref="SqlConnection"/> to be used for the database read.</param>
    ''' <remarks>
    ''' 	This method only returns a single record because the primary key is unique by definition.
    ''' </remarks>
    ''' <example>
    '''   <code language="VB">Fill(dsDataSet, strfldSaleID)</code>
    ''' </example>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal lngfldSaleID As Long)

        Using objTrace As New TraceObject

            Try

                Dim strSQL As String
                strSQL = "SELECT " & _
                  "[fldSaleID], " & _
                  "[fldSaleDateTime], " & _
                  "[fldOperatorCode], " & _
                  "[fldCustomerID], " & _
                  "[fldSaleMoneyReceived], " & _
                  "[fldDiscountResonID], " & _
                  "[fldDiscountTypeID], " & _
                  "[fldSaleDiscount], " & _
                  "[fldSaleInvoiceNumber], " & _
                  "[fldSaleMarkDown], " & _
                  "[fldSaleComputerName], " & _
                  "[fldSaledHold], " & _
                  "[fldSaleHoldComment], " & _
                  "[fldSalesShiftID], " & _
                  "[fldSaleGrandTotalEx], " & _
                  "[fldSalePostcode], " & _
                  "[fldSaleComplete], " & _
                  "[fldSaleInTender], " & _
                  "[fldSaleTaxTotal] " & _
                  "FROM [SALES] " & _
                  "WHERE [fldSaleID] = @fldSaleID"

                Using cmSELECT As New SqlCommand(strSQL, scConnection)
                    cmSELECT.CommandTimeout = 5
                    ' The Long is sent as a bigint parameter, so the key is never placed into the
                    ' SQL text.
                    cmSELECT.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)

                    Using daSELECT As New SqlDataAdapter(cmSELECT)

                        ' Fill adds at most one row for this ID. If no row matches, an empty
                        ' "SALES" table is still created when absent.
                        daSELECT.Fill(dsDataSet, "SALES")

                    End Using

                End Using

            Catch _ex As ThreadAbortException

                objTrace.Exception(_ex)
                Throw

            Catch ex As Exception

                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbSALES.Fill: Error retrieving data from table ""SALES"": " & ex.Message, ex)

            End Try

        End Using

    End Sub


    ''' <summary>
    ''' 	Fills a DataSet with all records from the "SALES" table which match the given condition.
    ''' </summary>
    ''' <param name="strOrderBy">Optional SQL "ORDER BY" clause.</param>
    ''' <param name="lngfldSaleID">Value for record selection.</param>
    ''' <param name="dsDataSet"><see cref="DataSet"/> to be filled with data records.</param>
    ''' <param name="scConnection"><see cref="SqlConnection"/> to be used for the database read.</param>
    ''' <example>
    '''   <code language="VB">FillSort(dsDataSet, strOrderBy, strfldSaleID)</code>
    ''' </example>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal lngfldSaleID As Long)

        Using objTrace As New TraceObject

            Try

                Dim strSQL As String
                strSQL = "SELECT " & _
                  "[fldSaleID], " & _
                  "[fldSaleDateTime], " & _
                  "[fldOperatorCode], " & _
                  "[fldCustomerID], " & _
                  "[fldSaleMoneyReceived], " & _
                  "[fldDiscountResonID], " & _
                  "[fldDiscountTypeID], " & _
                  "[fldSaleDiscount], " & _
                  "[fldSaleInvoiceNumber], " & _
                  "[fldSaleMarkDown], " & _
                  "[fldSaleComputerName], " & _
                  "[fldSaledHold], " & _
                  "[fldSaleHoldComment], " & _
                  "[fldSalesShiftID], " & _
                  "[fldSaleGrandTotalEx], " & _
                  "[fldSalePostcode], " & _
                  "[fldSaleComplete], " & _
                  "[fldSaleInTender], " & _
                  "[fldSaleTaxTotal] " & _
                  "FROM [SALES] " & _
                  "WHERE [fldSaleID] = @fldSaleID"

                ' strOrderBy is appended verbatim. Here the WHERE already fixes fldSaleID, so the
                ' sort only affects rows that share that ID.
                strSQL = strSQL & " ORDER BY " & strOrderBy
                Using cmSELECT As New SqlCommand(strSQL, scConnection)
                    cmSELECT.CommandTimeout = 5
                    cmSELECT.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)

                    Using daSELECT As New SqlDataAdapter(cmSELECT)

                        ' Fill adds at most one row for this ID. If no row matches, an empty
                        ' "SALES" table is still created when absent.
                        daSELECT.Fill(dsDataSet, "SALES")

                    End Using

                End Using

            Catch _ex As ThreadAbortException

                objTrace.Exception(_ex)
                Throw

            Catch ex As Exception

                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbSALES.Fill: Error retrieving data from table ""SALES"": " & ex.Message, ex)

            End Try

        End Using

    End Sub


    ''' <summary>
    ''' 	Fills a DataSet with all records from the "SALES" table.
    ''' </summary>
    ''' <param name="dsDataSet"><see cref="DataSet"/> to be filled with data records.</param>
    ''' <param name="scConnection"><see cref="SqlConnection"/> to be used for the database read.</param>
    ''' <param name="stTransaction"><see cref="SqlTransaction"/> to be used for the database read.</param>
    ''' <example>
    '''   <code language="VB">Fill(dsDataSet, stTransaction)</code>
    ''' </example>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)

        Using objTrace As New TraceObject

            Try

                Dim strSQL As String
                strSQL = "SELECT " & _
                  "[fldSaleID], " & _
                  "[fldSaleDateTime], " & _
                  "[fldOperatorCode], " & _
                  "[fldCustomerID], " & _
                  "[fldSaleMoneyReceived], " & _
                  "[fldDiscountResonID], " & _
                  "[fldDiscountTypeID], " & _
                  "[fldSaleDiscount], " & _
                  "[fldSaleInvoiceNumber], " & _
                  "[fldSaleMarkDown], " & _
                  "[fldSaleComputerName], " & _
                  "[fldSaledHold], " & _
                  "[fldSaleHoldComment], " & _
                  "[fldSalesShiftID], " & _
                  "[fldSaleGrandTotalEx], " & _
                  "[fldSalePostcode], " & _
                  "[fldSaleComplete], " & _
                  "[fldSaleInTender], " & _
               "[fldSaleTaxTotal] " & _
                  "FROM [SALES]"
                ' stTransaction must belong to scConnection. SqlClient refuses a command without
                ' the transaction on a connection that has one pending. Passing Nothing reads
                ' outside any transaction.
                Using cmSELECT As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmSELECT.CommandTimeout = 5

                    Using daSELECT As New SqlDataAdapter(cmSELECT)

                        ' Without a WHERE clause every row in SALES is read through stTransaction
                        ' and added to the "SALES" table.
                        daSELECT.Fill(dsDataSet, "SALES")

                    End Using

                End Using

            Catch _ex As ThreadAbortException

                objTrace.Exception(_ex)
                Throw

            Catch ex As Exception

                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbSALES.Fill: Error retrieving data from table ""SALES"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' 	Fills a DataSet with all records from the "SALES" table.
    ''' </summary>
    ''' <param name="dsDataSet"><see cref="DataSet"/> to be filled with data records.</param>
    ''' <param name="scConnection"><see cref="SqlConnection"/> to be used for the database read.</param>
    ''' <param name="stTransaction"><see cref="SqlTransaction"/> to be used for the database read.</param>
    ''' <param name="strOrderBy">Optional SQL "ORDER BY" clause.</param>
    ''' <example>
    '''   <code language="VB">SortFill(dsDataSet, stTransaction, strOrderBy)</code>
    ''' </example>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)

        Using objTrace As New TraceObject

            Try

                Dim strSQL As String
                strSQL = "SELECT " & _
                   "[fldSaleID], " & _
                   "[fldSaleDateTime], " & _
                   "[fldOperatorCode], " & _
                   "[fldCustomerID], " & _
                   "[fldSaleMoneyReceived], " & _
                   "[fldDiscountResonID], " & _
                   "[fldDiscountTypeID], " & _
                   "[fldSaleDiscount], " & _
                   "[fldSaleInvoiceNumber], " & _
                   "[fldSaleMarkDown], " & _
                   "[fldSaleComputerName], " & _
                   "[fldSaledHold], " & _
                   "[fldSaleHoldComment], " & _
                   "[fldSalesShiftID], " & _
                   "[fldSaleGrandTotalEx], " & _
                   "[fldSalePostcode], " & _
                   "[fldSaleComplete], " & _
                   "[fldSaleInTender], " & _
                "[fldSaleTaxTotal] " & _
                   "FROM [SALES]"

                ' strOrderBy is appended verbatim and must be a non-empty sort list, because ORDER
                ' BY is always written.
                strSQL = strSQL & " ORDER BY " & strOrderBy
                Using cmSELECT As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmSELECT.CommandTimeout = 5

                    Using daSELECT As New SqlDataAdapter(cmSELECT)

                        ' Without a WHERE clause every row in SALES is read through stTransaction,
                        ' in strOrderBy order.
                        daSELECT.Fill(dsDataSet, "SALES")

                    End Using

                End Using

            Catch _ex As ThreadAbortException

                objTrace.Exception(_ex)
                Throw

            Catch ex As Exception

                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbSALES.Fill: Error retrieving data from table ""SALES"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' 	Fills a DataSet with all records from the "SALES" table which match the given condition.
    ''' </summary>
    ''' <param name="aspParams">SQL Parameters to be used for the database read.</param>
    ''' <param name="dsDataSet"><see cref="DataSet"/> to be filled with data records.</param>
    ''' <param name="scConnection"><see cref="SqlConnection"/> to be used for the database read.</param>
    ''' <param name="stTransaction"><see cref="SqlTransaction"/> to be used for the database read.</param>
    ''' <remarks>
    ''' 	The parameter names must be the same as the corresponding column names,
    ''' 	prefixed with an at sign ("@"). 
    ''' </remarks>
    ''' <example>
    '''   <code language="VB">Fill(dsDataSet, scConnection, stTransaction, aspParams)</code>
    ''' </example>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction,
     ByVal ParamArray aspParams() As SqlParameter)

        Using objTrace As New TraceObject

            Try

                Dim strSQL As String
                strSQL = "SELECT " & _
                   "[fldSaleID], " & _
                   "[fldSaleDateTime], " & _
                   "[fldOperatorCode], " & _
                   "[fldCustomerID], " & _
                   "[fldSaleMoneyReceived], " & _
                   "[fldDiscountResonID], " & _
                   "[fldDiscountTypeID], " & _
                   "[fldSaleDiscount], " & _
                   "[fldSaleInvoiceNumber], " & _
                   "[fldSaleMarkDown], " & _
                   "[fldSaleComputerName], " & _
                   "[fldSaledHold], " & _
                   "[fldSaleHoldComment], " & _
                   "[fldSalesShiftID], " & _
                   "[fldSaleGrandTotalEx], " & _
                   "[fldSalePostcode], " & _
                   "[fldSaleComplete], " & _
                   "[fldSaleInTender], " & _
                "[fldSaleTaxTotal] " & _
                   "FROM [SALES]"

                Dim alWhere As New List(Of String)
                For Each sp As SqlParameter In aspParams
                    If Not sp.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If
                    ' This overload always uses exact =, even for String values, so % and _ are
                    ' matched literally. FillLike is the pattern-matching form.
                    alWhere.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
                Next
                If alWhere.Count > 0 Then
                    ' With no parameters the query has no WHERE and returns every row visible to
                    ' stTransaction.
                    strSQL = strSQL & " WHERE " & Join(alWhere.ToArray, " AND ")
                End If

                Using cmSELECT As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmSELECT.CommandTimeout = 5
                    ' The parameters are attached to this command and are bound by name, not by
                    ' position.
                    cmSELECT.Parameters.AddRange(aspParams)

                    Using daSELECT As New SqlDataAdapter(cmSELECT)

                        daSELECT.Fill(dsDataSet, "SALES")

                    End Using

                End Using

            Catch _ex As ThreadAbortException

                objTrace.Exception(_ex)
                Throw

            Catch ex As Exception

                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbSALES.Fill: Error retrieving data from table ""SALES"": " & ex.Message, ex)

            End Try

        End Using

    End Sub


    ''' <summary>
    ''' 	Fills a DataSet with all records from the "SALES" table which match the given condition.
    ''' </summary>
    ''' <param name="strOrderBy">Optional SQL "ORDER BY" clause.</param>
    ''' <param name="aspParams">SQL Parameters to be used for the database read.</param>
    ''' <param name="dsDataSet"><see cref="DataSet"/> to be filled with data records.</param>
    ''' <param name="scConnection"><see cref="SqlConnection"/> to be used for the database read.</param>
    ''' <param name="stTransaction"><see cref="SqlTransaction"/> to be used for the database read.</param>
    ''' <remarks>
    ''' 	The parameter names must be the same as the corresponding column names,
    ''' 	prefixed with an at sign ("@"). 
    ''' </remarks>
    ''' <example>
    '''   <code language="VB">SortFill(dsDataSet, stTransaction, strOrderBy, aspParams)</code>
    ''' </example>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction,
     ByVal ParamArray aspParams() As SqlParameter)

        Using objTrace As New TraceObject

            Try

                Dim strSQL As String
                strSQL = "SELECT " & _
                   "[fldSaleID], " & _
                   "[fldSaleDateTime], " & _
                   "[fldOperatorCode], " & _
                   "[fldCustomerID], " & _
                   "[fldSaleMoneyReceived], " & _
                   "[fldDiscountResonID], " & _
                   "[fldDiscountTypeID], " & _
                   "[fldSaleDiscount], " & _
                   "[fldSaleInvoiceNumber], " & _
                   "[fldSaleMarkDown], " & _
                   "[fldSaleComputerName], " & _
                   "[fldSaledHold], " & _
                   "[fldSaleHoldComment], " & _
                   "[fldSalesShiftID], " & _
                   "[fldSaleGrandTotalEx], " & _
                   "[fldSalePostcode], " & _
                   "[fldSaleComplete], " & _
                   "[fldSaleInTender], " & _
                "[fldSaleTaxTotal] " & _
                   "FROM [SALES]"

                Dim alWhere As New List(Of String)
                For Each sp As SqlParameter In aspParams
                    If Not sp.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If
                    ' Exact = for every value, String or not. The WHERE clause is built before
                    ' ORDER BY is appended, because the SQL order requires it.
                    alWhere.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
                Next
                If alWhere.Count > 0 Then
                    strSQL = strSQL & " WHERE " & Join(alWhere.ToArray, " AND ")
                End If

                ' strOrderBy is appended verbatim and must be a non-empty sort list, because ORDER
                ' BY is always written.
                strSQL = strSQL & " ORDER BY " & strOrderBy
                Using cmSELECT As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmSELECT.CommandTimeout = 5
                    ' The parameters are attached to this command and are bound by name, not by
                    ' position.
                    cmSELECT.Parameters.AddRange(aspParams)

                    Using daSELECT As New SqlDataAdapter(cmSELECT)

                        daSELECT.Fill(dsDataSet, "SALES")

                    End Using

                End Using

            Catch _ex As ThreadAbortException

                objTrace.Exception(_ex)
                Throw

            Catch ex As Exception

                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbSALES.Fill: Error retrieving data from table ""SALES"": " & ex.Message, ex)

            End Try

        End Using

    End Sub


    ''' <summary>
    ''' 	Fills a DataSet with all records from the "SALES" table which match the given condition.
    ''' </summary>
    ''' <param name="aspParams">SQL Parameters to be used for the database read.</param>
    ''' <param name="dsDataSet"><see cref="DataSet"/> to be filled with data records.</param>
    ''' <param name="scConnection"><see cref="SqlConnection"/> to be used for the database read.</param>
    ''' <param name="stTransaction"><see cref="SqlTransaction"/> to be used for the database read.</param>
    ''' <remarks>
    ''' 	The parameter names must be the same as the corresponding column names,
    ''' 	prefixed with an at sign ("@"). 
    ''' </remarks>
    ''' <example>
    '''   <code language="VB">FillLike(dsDataSet, stTransaction, aspParams)</code>
    ''' </example>
    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction,
     ByVal ParamArray aspParams() As SqlParameter)

        Using objTrace As New TraceObject

            Try

                Dim strSQL As String
                strSQL = "SELECT " & _
                   "[fldSaleID], " & _
                   "[fldSaleDateTime], " & _
                   "[fldOperatorCode], " & _
                   "[fldCustomerID], " & _
                   "[fldSaleMoneyReceived], " & _
                   "[fldDiscountResonID], " & _
                   "[fldDiscountTypeID], " & _
                   "[fldSaleDiscount], " & _
                   "[fldSaleInvoiceNumber], " & _
                   "[fldSaleMarkDown], " & _
                   "[fldSaleComputerName], " & _
                   "[fldSaledHold], " & _
                   "[fldSaleHoldComment], " & _
                   "[fldSalesShiftID], " & _
                   "[fldSaleGrandTotalEx], " & _
                   "[fldSalePostcode], " & _
                   "[fldSaleComplete], " & _
                   "[fldSaleInTender], " & _
                "[fldSaleTaxTotal] " & _
                   "FROM [SALES]"

                Dim alWhere As New List(Of String)
                For Each sp As SqlParameter In aspParams
                    If Not sp.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If
                    If TypeOf sp.Value Is String Then
                        ' Same rule as FillLikeSort: a String value means LIKE with wildcards,
                        ' anything else means exact =.
                        alWhere.Add("[" & sp.ParameterName.Trim("@"c) & "] LIKE " & sp.ParameterName)
                    Else
                        alWhere.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
                    End If
                Next
                If alWhere.Count > 0 Then
                    strSQL = strSQL & " WHERE " & Join(alWhere.ToArray, " AND ")
                End If

                Using cmSELECT As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmSELECT.CommandTimeout = 5
                    ' The parameters are attached to this command. The order of the names in the
                    ' WHERE text need not match the order in the collection, because SqlClient
                    ' binds by name.
                    cmSELECT.Parameters.AddRange(aspParams)

                    Using daSELECT As New SqlDataAdapter(cmSELECT)

                        daSELECT.Fill(dsDataSet, "SALES")

                    End Using

                End Using

            Catch _ex As ThreadAbortException

                objTrace.Exception(_ex)
                Throw

            Catch ex As Exception

                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbSALES.Fill: Error retrieving data from table ""SALES"": " & ex.Message, ex)

            End Try

        End Using

    End Sub


    ''' <summary>
    ''' 	Fills a DataSet with all records from the "SALES" table which match the given condition.
    ''' </summary>
    ''' <param name="strOrderBy">Optional SQL "ORDER BY" clause.</param>
    ''' <param name="aspParams">SQL Parameters to be used for the database read.</param>
    ''' <param name="dsDataSet"><see cref="DataSet"/> to be filled with data records.</param>
    ''' <param name="scConnection"><see cref="SqlConnection"/> to be used for the database read.</param>
    ''' <param name="stTransaction"><see cref="SqlTransaction"/> to be used for the database read.</param>
    ''' <remarks>
    ''' 	The parameter names must be the same as the corresponding column names,
    ''' 	prefixed with an at sign ("@"). 
    ''' </remarks>
    ''' <example>
    '''   <code language="VB">FillLikeSort(dsDataSet, strOrderBy, scConnection, stTransaction, aspParams)</code>
    ''' </example>
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction,
     ByVal ParamArray aspParams() As SqlParameter)

        Using objTrace As New TraceObject

            Try

                Dim strSQL As String
                strSQL = "SELECT " & _
                   "[fldSaleID], " & _
                   "[fldSaleDateTime], " & _
                   "[fldOperatorCode], " & _
                   "[fldCustomerID], " & _
                   "[fldSaleMoneyReceived], " & _
                   "[fldDiscountResonID], " & _
                   "[fldDiscountTypeID], " & _
                   "[fldSaleDiscount], " & _
                   "[fldSaleInvoiceNumber], " & _
                   "[fldSaleMarkDown], " & _
                   "[fldSaleComputerName], " & _
                   "[fldSaledHold], " & _
                   "[fldSaleHoldComment], " & _
                   "[fldSalesShiftID], " & _
                   "[fldSaleGrandTotalEx], " & _
                   "[fldSalePostcode], " & _
                   "[fldSaleComplete], " & _
                   "[fldSaleInTender], " & _
                "[fldSaleTaxTotal] " & _
                   "FROM [SALES]"

                Dim alWhere As New List(Of String)
                For Each sp As SqlParameter In aspParams
                    If Not sp.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If
                    If TypeOf sp.Value Is String Then
                        ' A String value means LIKE and anything else means =. The clauses are
                        ' joined with AND, so every parameter must match.
                        alWhere.Add("[" & sp.ParameterName.Trim("@"c) & "] LIKE " & sp.ParameterName)
                    Else
                        alWhere.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
                    End If
                Next
                If alWhere.Count > 0 Then
                    strSQL = strSQL & " WHERE " & Join(alWhere.ToArray, " AND ")
                End If

                ' strOrderBy is appended verbatim after the WHERE clause and must be non-empty.
                strSQL = strSQL & " ORDER BY " & strOrderBy
                Using cmSELECT As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmSELECT.CommandTimeout = 5
                    ' The parameters are attached to this command and are bound by name, not by
                    ' position.
                    cmSELECT.Parameters.AddRange(aspParams)

                    Using daSELECT As New SqlDataAdapter(cmSELECT)

                        daSELECT.Fill(dsDataSet, "SALES")

                    End Using

                End Using

            Catch _ex As ThreadAbortException

                objTrace.Exception(_ex)
                Throw

            Catch ex As Exception

                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbSALES.Fill: Error retrieving data from table ""SALES"": " & ex.Message, ex)

            End Try

        End Using

    End Sub


    ''' <summary>
    ''' 	Fills a DataSet with all records from the "SALES" table which match the primary key given.
    ''' </summary>
    ''' <param name="lngfldSaleID">Value for record selection.</param>
    ''' <param name="dsDataSet"><see cref="DataSet"/> to be filled with data records.</param>
    ''' <param name="scConnection"><see cref="SqlConnection"/> to be used for the database read.</param>
    ''' <param name="stTransaction"><see cref="SqlTransaction"/> to be used for the database read.</param>
    ''' <remarks>
    ''' 	This method only returns a single record because the primary key is unique by definition.
    ''' </remarks>
    ''' <example>
    '''   <code language="VB">Fill(dsDataSet, stTransaction, strfldSaleID)</code>
    ''' </example>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal lngfldSaleID As Long)

        Using objTrace As New TraceObject

            Try

                Dim strSQL As String
                strSQL = "SELECT " & _
                  "[fldSaleID], " & _
                  "[fldSaleDateTime], " & _
                  "[fldOperatorCode], " & _
                  "[fldCustomerID], " & _
                  "[fldSaleMoneyReceived], " & _
                  "[fldDiscountResonID], " & _
                  "[fldDiscountTypeID], " & _
                  "[fldSaleDiscount], " & _
                  "[fldSaleInvoiceNumber], " & _
                  "[fldSaleMarkDown], " & _
                  "[fldSaleComputerName], " & _
                  "[fldSaledHold], " & _
                  "[fldSaleHoldComment], " & _
                  "[fldSalesShiftID], " & _
                  "[fldSaleGrandTotalEx], " & _
                  "[fldSalePostcode], " & _
                  "[fldSaleComplete], " & _
                  "[fldSaleInTender], " & _
               "[fldSaleTaxTotal] " & _
                  "FROM [SALES] " & _
                  "WHERE [fldSaleID] = @fldSaleID"

                Using cmSELECT As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmSELECT.CommandTimeout = 5
                    ' The Long is sent as bigint. The read is enlisted in stTransaction and sees
                    ' that transaction's uncommitted changes.
                    cmSELECT.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)

                    Using daSELECT As New SqlDataAdapter(cmSELECT)

                        ' Fill adds at most one row for this ID. If no row matches, an empty
                        ' "SALES" table is still created when absent.
                        daSELECT.Fill(dsDataSet, "SALES")

                    End Using

                End Using

            Catch _ex As ThreadAbortException

                objTrace.Exception(_ex)
                Throw

            Catch ex As Exception

                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbSALES.Fill: Error retrieving data from table ""SALES"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' 	Deletes one or more records in the "SALES" table matching the given primary key(s).
    ''' </summary>
    ''' <param name="lngfldSaleID">Value for record selection.</param>
    ''' <remarks>
    ''' 	This method operates transactionless, a new connection to the database will be used.
    ''' </remarks>
    ''' <example>
    '''   <code language="VB">Delete(strfldSaleID)</code>
    ''' </example>
    Friend Shared Sub Delete(ByVal lngfldSaleID As Long)

        Using objTrace As New TraceObject

            Try

                Dim strSQL As String
                strSQL = "DELETE FROM [SALES] WHERE [fldSaleID] = @fldSaleID"

                ' Each call opens and disposes its own connection from g_strConnectionString. The
                ' delete therefore commits on its own and cannot join a transaction the caller
                ' holds.
                Using cnSDEDesign As New SqlConnection(g_strConnectionString)
                    cnSDEDesign.Open()

                    Using cmDELETE As New SqlCommand(strSQL, cnSDEDesign)
                        cmDELETE.CommandTimeout = 5
                        ' The Long is sent as bigint. A missing ID deletes nothing and raises no
                        ' error.
                        cmDELETE.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)
                        cmDELETE.ExecuteNonQuery()
                    End Using

                    ' Close is called explicitly before End Using; disposal would close the
                    ' connection as well.
                    cnSDEDesign.Close()
                End Using

            Catch _ex As ThreadAbortException

                objTrace.Exception(_ex)
                Throw

            Catch ex As Exception

                objTrace.Exception(ex)
                ' The original error stays as InnerException. The delete either ran fully or not
                ' at all, because it is a single statement.
                Throw New ApplicationException("clsDbSALES.Delete: Error deleting data from table ""SALES"": " & ex.Message, ex)

            End Try

        End Using

    End Sub


    ''' <summary>
    ''' 	Deletes one or more records in the "SALES" table which match the given condition.
    ''' </summary>
    ''' <param name="aspParams">SQL Parameters to be used for the record deletion.</param>
    ''' <remarks>
    ''' 	The parameter names must be the same as the corresponding column names,
    ''' 	prefixed with an at sign ("@"). This method operates transactionless,
    ''' 	a new connection to the database will be used.
    ''' </remarks>
    ''' <example>
    '''   <code language="VB">Delete(aspParams)</code>
    ''' </example>
    Friend Shared Sub Delete(ByVal ParamArray aspParams() As SqlParameter)

        Using objTrace As New TraceObject

            Try

                Dim strSQL As String
                strSQL = "DELETE FROM [SALES]"

                Dim alWhere As New List(Of String)
                Using cnSDEDesign As New SqlConnection(g_strConnectionString)
                    cnSDEDesign.Open()

                    ' The '@' check runs after the connection is open. A bad name still closes the
                    ' connection through the Using block before the exception is wrapped.
                    For Each sp As SqlParameter In aspParams
                        If Not sp.ParameterName.StartsWith("@") Then
                            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                        End If
                        ' Exact = for every value. The row count affected by ExecuteNonQuery is
                        ' discarded, so zero matches is not an error.
                        alWhere.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
                    Next
                    If alWhere.Count > 0 Then
                        ' With no parameters no WHERE clause is added, so this statement deletes
                        ' every row in SALES.
                        strSQL = strSQL & " WHERE " & Join(alWhere.ToArray, " AND ")
                    End If

                    Using cmDELETE As New SqlCommand(strSQL, cnSDEDesign)
                        cmDELETE.CommandTimeout = 5
                        cmDELETE.Parameters.AddRange(aspParams)
                        ' Runs after AddRange so every name used in the WHERE text has a matching
                        ' parameter. Parameters are bound by name.
                        cmDELETE.ExecuteNonQuery()
                    End Using

                    ' Close is called explicitly before End Using; disposal would close the
                    ' connection as well.
                    cnSDEDesign.Close()
                End Using

            Catch _ex As ThreadAbortException

                objTrace.Exception(_ex)
                Throw

            Catch ex As Exception

                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbSALES.Delete: Error deleting data from table ""SALES"": " & ex.Message, ex)

            End Try

        End Using

    End Sub


    ''' <summary>
    ''' 	Deletes one or more records in the "SALES" table matching the given primary key(s).
    ''' </summary>
    ''' <param name="lngfldSaleID">Value for record selection.</param>
    ''' <param name="scConnection"><see cref="SqlConnection"/> to be used for the database read.</param>
    ''' <remarks>
    ''' 	This method does not perform any database transaction handling.
    ''' </remarks>
    ''' <example>
    '''   <code language="VB">Delete(scConnection, strfldSaleID)</code>
    ''' </example>
    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal lngfldSaleID As Long)

        Using objTrace As New TraceObject

            Try

                Dim strSQL As String
                strSQL = "DELETE FROM [SALES] WHERE [fldSaleID] = @fldSaleID"
                ' scConnection must already be open, because ExecuteNonQuery does not open it the
                ' way Fill does. A pending transaction on it makes the command fail, since none is
                ' attached.
                Using cmDELETE As New SqlCommand(strSQL, scConnection)
                    cmDELETE.CommandTimeout = 5
                    ' A missing ID deletes nothing and raises no error, because the affected row
                    ' count is not checked.
                    cmDELETE.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)
                    cmDELETE.ExecuteNonQuery()
                End Using

            Catch _ex As ThreadAbortException

                objTrace.Exception(_ex)
                Throw

            Catch ex As Exception

                objTrace.Exception(ex)
                ' The original error stays as InnerException, and the caller's connection is left
                ' in whatever state it had.
                Throw New ApplicationException("clsDbSALES.Delete: Error deleting data from table ""SALES"": " & ex.Message, ex)

            End Try

        End Using

    End Sub


    ''' <summary>
    ''' 	Deletes one or more records in the "SALES" table which match the given condition.
    ''' </summary>
    ''' <param name="scConnection"><see cref="SqlConnection"/> to be used for the database read.</param>
    ''' <param name="aspParams">SQL Parameters to be used for the record deletion.</param>
    ''' <remarks>
    ''' 	The parameter names must be the same as the corresponding column names,
    ''' 	prefixed with an at sign ("@"). This method does not perform any database
    ''' 	transaction handling.
    ''' </remarks>
    ''' <example>
    '''   <code language="VB">Delete(scConnection, aspParams)</code>
    ''' </example>
    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)

        Using objTrace As New TraceObject

            Try

                Dim strSQL As String
                strSQL = "DELETE FROM [SALES]"

                Dim alWhere As New List(Of String)
                For Each sp As SqlParameter In aspParams
                    If Not sp.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If
                    alWhere.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
                Next
                ' With no parameters no WHERE clause is added, so this statement deletes every row
                ' in SALES. It runs on the caller's connection without a transaction.
                If alWhere.Count > 0 Then
                    strSQL = strSQL & " WHERE " & Join(alWhere.ToArray, " AND ")
                End If

                Using cmDELETE As New SqlCommand(strSQL, scConnection)
                    ' Five seconds. A long delete is cancelled by the timeout, which the handler
                    ' below wraps.
                    cmDELETE.CommandTimeout = 5
                    cmDELETE.Parameters.AddRange(aspParams)
                    cmDELETE.ExecuteNonQuery()
                End Using

            Catch _ex As ThreadAbortException

                objTrace.Exception(_ex)
                Throw

            Catch ex As Exception

                objTrace.Exception(ex)
                ' The original error stays as InnerException. A transaction the caller holds is
                ' not rolled back here.
                Throw New ApplicationException("clsDbSALES.Delete: Error deleting data from table ""SALES"": " & ex.Message, ex)

            End Try

        End Using

    End Sub


    ''' <summary>
    ''' 	Deletes one or more records in the "SALES" table matching the given primary key(s).
    ''' </summary>
    ''' <param name="lngfldSaleID">Value for record selection.</param>
    ''' <param name="scConnection"><see cref="SqlConnection"/> to be used for the record deletion.</param>
    ''' <param name="stTransaction"><see cref="SqlTransaction"/> to be used for the record deletion.</param>
    ''' <remarks>
    ''' 	This method does not perform any database transaction handling.
    ''' </remarks>
    ''' <example>
    '''   <code language="VB">Delete(scConnection, stTransaction, strfldSaleID)</code>
    ''' </example>
    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal lngfldSaleID As Long)

        Using objTrace As New TraceObject

            Try

                Dim strSQL As String
                strSQL = "DELETE FROM [SALES] WHERE [fldSaleID] = @fldSaleID"
                ' The delete is enlisted in stTransaction, so it is committed or rolled back
                ' together with the caller's other work. Nothing here commits.
                Using cmDELETE As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmDELETE.CommandTimeout = 5
                    ' The Long is sent as bigint. A missing ID deletes nothing and raises no
                    ' error.
                    cmDELETE.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)
                    cmDELETE.ExecuteNonQuery()
                End Using

            Catch _ex As ThreadAbortException

                objTrace.Exception(_ex)
                Throw

            Catch ex As Exception

                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbSALES.Delete: Error deleting data from table ""SALES"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

#End Region ' Operations


#Region " Properites "

#End Region ' Properites

End Class
