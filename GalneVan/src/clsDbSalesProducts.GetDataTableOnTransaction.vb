' Reads rows of the SalesProducts table into a new typed clsDtSalesProducts table or
' clsDsSalesProducts data set, always running on the connection and transaction the caller passes
' in. Every method builds the same 29-column SELECT and may add a WHERE clause and an ORDER BY
' clause. The WHERE clause is either the fixed key pair or one condition per SqlParameter, with
' the column named after the parameter. The method then fills a fresh container through a
' SqlDataAdapter and returns it. The Sort variants place caller text after ORDER BY, and the Like
' variants compare string-valued parameters with LIKE instead of "=". The methods are Shared and
' keep no state between calls; each one records failures on its own TraceObject and rethrows them.
#Region "Imports"

Imports System
Imports System.Collections.Generic
Imports System.Data.Common
Imports System.Reflection
Imports System.Data.SqlClient

#End Region

Partial Public NotInheritable Class clsDbSalesProducts

#Region "Functions"

#Region "GetDataTable"

    ''' <summary>
    ''' Gets rows from table "SalesProducts" into a data table
    ''' </summary>
    ''' <param name="scConnection">Connection to the database</param>
    ''' <param name="stTransaction">Transaction</param>
    ''' <returns>Data table with rows from table "SalesProducts"</returns>
    Friend Shared Function GetDataTable( _
 ByVal scConnection As SqlConnection, _
 ByVal stTransaction As SqlTransaction, _
 ByVal lngfldSaleID As Long, _
 ByVal intfldSaleProductID As Integer) As clsDtSalesProducts

        ' The TraceObject spans the whole call, including both catch blocks, so objTrace.Exception
        ' can record a failure before it leaves the method; it is disposed only after the Try
        ' block has returned or thrown.
        Using objTrace As New modPerformance.TraceObject()
            Try

                Dim strSQL As String

                strSQL = "SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], [fldSaleProductWeight], [fldSaleProductPrice], [fldSaleProductQuantity], [fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit], [fldSaleProductManualWeight], [fldSaleProductManualPrice], [fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], [ScannedBarcode], [IsWeightCalculated], [ParentSaleProductID], [PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak] FROM [SalesProducts] WHERE [fldSaleID] = @fldSaleID AND [fldSaleProductID] = @fldSaleProductID"

                ' Passing stTransaction is required when the connection has a pending local
                ' transaction, since SqlCommand refuses to run without it then; it also lets this
                ' read see rows changed earlier in the same transaction.
                Using cmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)

                    ' The timeout is in seconds. A query that runs longer fails with a
                    ' SqlException, which the general catch below wraps like any other error.
                    cmdSelect.CommandTimeout = 60
                    ' AddWithValue infers the SQL type from the .NET type, so Long is sent as
                    ' bigint and Integer as int. The values travel as parameters, not as text in
                    ' the statement.
                    cmdSelect.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)
                    cmdSelect.Parameters.AddWithValue("@fldSaleProductID", intfldSaleProductID)

                    ' Disposing the adapter and the command when Return leaves these blocks does
                    ' not affect the filled table, which holds its rows disconnected from the
                    ' database.
                    Using adData As New SqlDataAdapter(cmdSelect)

                        Dim tblData As New clsDtSalesProducts

                        ' Fill matches result columns to the typed table's columns by name and
                        ' appends one row per result row. The column list above therefore has to
                        ' stay in step with clsDtSalesProducts.
                        adData.Fill(tblData)

                        Return tblData

                    End Using

                End Using

            Catch excThread As Threading.ThreadAbortException

                ' This catch has to stay ahead of the general Exception catch, which would
                ' otherwise take thread aborts. Here the abort is only recorded, and the plain
                ' Throw keeps its type and stack trace.
                objTrace.Exception(excThread)

                Throw

            Catch excError As Exception

                ' Every other failure ends up here: connection errors, timeouts, SQL errors, and
                ' ApplicationExceptions raised inside the Try. It is recorded and rethrown as
                ' ApplicationException, with the original kept as InnerException and its message
                ' appended to the prefix.
                objTrace.Exception(excError)

                Throw New ApplicationException("clsDbSalesProducts.GetDataTable: Error retrieving data from table ""SalesProducts"": " & excError.Message, excError)

            End Try

        End Using

    End Function

    ''' <summary>
    ''' Gets rows from table "SalesProducts" into a data table
    ''' </summary>
    ''' <param name="scConnection">Connection to the database</param>
    ''' <param name="stTransaction">Transaction</param>
    ''' <returns>Data table with rows from table "SalesProducts"</returns>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, _
 ByVal scConnection As SqlConnection, _
 ByVal stTransaction As SqlTransaction, _
 ByVal lngfldSaleID As Long, _
 ByVal intfldSaleProductID As Integer) As clsDtSalesProducts

        ' Runs the same key lookup as GetDataTable, with identical parameter binding, and only
        ' adds the ORDER BY clause.
        Using objTrace As New modPerformance.TraceObject()
            Try

                ' An empty string or Nothing in strOrderBy is replaced by "(SELECT NULL)". SQL
                ' Server accepts this constant expression in ORDER BY, so the clause stays
                ' well-formed but sets no particular order. For example, Nothing produces "...
                ' ORDER BY (SELECT NULL)".
                Dim strSQL As String

                ' strOrderBy is written into the SQL text as given, because ORDER BY cannot take a
                ' parameter. It must be a valid ORDER BY list for this table, e.g.
                ' "[fldSaleProductID] DESC".
                strSQL = "SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], [fldSaleProductWeight], [fldSaleProductPrice], [fldSaleProductQuantity], [fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit], [fldSaleProductManualWeight], [fldSaleProductManualPrice], [fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], [ScannedBarcode], [IsWeightCalculated], [ParentSaleProductID], [PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak] FROM [SalesProducts] WHERE [fldSaleID] = @fldSaleID AND [fldSaleProductID] = @fldSaleProductID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)

                    cmdSelect.CommandTimeout = 60
                    cmdSelect.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)
                    cmdSelect.Parameters.AddWithValue("@fldSaleProductID", intfldSaleProductID)

                    Using adData As New SqlDataAdapter(cmdSelect)

                        Dim tblData As New clsDtSalesProducts

                        ' The adapter adds rows in the order SQL Server returns them, so the ORDER
                        ' BY decides the row order of the returned table.
                        adData.Fill(tblData)

                        Return tblData

                    End Using

                End Using

            Catch excThread As Threading.ThreadAbortException

                objTrace.Exception(excThread)

                Throw

            Catch excError As Exception

                objTrace.Exception(excError)

                Throw New ApplicationException("clsDbSalesProducts.GetDataTable: Error retrieving data from table ""SalesProducts"": " & excError.Message, excError)

            End Try

        End Using

    End Function

#End Region

#Region "GetDataSet"

    ''' <summary>
    ''' Gets rows from table "SalesProducts" into a data set
    ''' </summary>
    ''' <param name="scConnection">Connection to the database</param>
    ''' <param name="stTransaction">Transaction</param>
    ''' <returns>Data set with rows from table "SalesProducts"</returns>
    Friend Shared Function GetDataSet( _
 ByVal scConnection As SqlConnection, _
 ByVal stTransaction As SqlTransaction) As clsDsSalesProducts

        ' Has no WHERE clause, so it returns every row of SalesProducts in one call and loads all
        ' of them into memory.
        Using objTrace As New modPerformance.TraceObject()
            Try

                Dim strSQL As String

                strSQL = "SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], [fldSaleProductWeight], [fldSaleProductPrice], [fldSaleProductQuantity], [fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit], [fldSaleProductManualWeight], [fldSaleProductManualPrice], [fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], [ScannedBarcode], [IsWeightCalculated], [ParentSaleProductID], [PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak] FROM [SalesProducts]"

                Using cmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)

                    cmdSelect.CommandTimeout = 60

                    Using adData As New SqlDataAdapter(cmdSelect)

                        Dim dsData As New clsDsSalesProducts

                        ' The table name argument sends the result into the data set's table
                        ' called "SalesProducts", and Fill creates that table if the set has none.
                        ' Rows are added to it, not merged into a different table.
                        adData.Fill(dsData, "SalesProducts")

                        Return dsData

                    End Using

                End Using

            Catch excThread As Threading.ThreadAbortException

                objTrace.Exception(excThread)

                Throw

            Catch excError As Exception

                objTrace.Exception(excError)

                Throw New ApplicationException("clsDbSalesProducts.GetDataSet: Error retrieving data from table ""SalesProducts"": " & excError.Message, excError)

            End Try

        End Using

    End Function

    ''' <summary>
    ''' Gets rows from table "SalesProducts" into a data set
    ''' </summary>
    ''' <param name="scConnection">Connection to the database</param>
    ''' <param name="stTransaction">Transaction</param>
    ''' <returns>Data set with rows from table "SalesProducts"</returns>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, _
 ByVal scConnection As SqlConnection, _
 ByVal stTransaction As SqlTransaction) As clsDsSalesProducts

        ' Loads the whole table as GetDataSet does, ordered by strOrderBy. An empty or missing
        ' strOrderBy again falls back to "(SELECT NULL)", which leaves the order unspecified.
        Using objTrace As New modPerformance.TraceObject()
            Try

                Dim strSQL As String

                ' strOrderBy is inserted as SQL text and follows the same rules as in
                ' GetDataTableSort: a valid ORDER BY list.
                strSQL = "SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], [fldSaleProductWeight], [fldSaleProductPrice], [fldSaleProductQuantity], [fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit], [fldSaleProductManualWeight], [fldSaleProductManualPrice], [fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], [ScannedBarcode], [IsWeightCalculated], [ParentSaleProductID], [PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak] FROM [SalesProducts] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)

                    cmdSelect.CommandTimeout = 60

                    Using adData As New SqlDataAdapter(cmdSelect)

                        Dim dsData As New clsDsSalesProducts

                        ' The result set's order becomes the row order inside the data set's
                        ' "SalesProducts" table.
                        adData.Fill(dsData, "SalesProducts")

                        Return dsData

                    End Using

                End Using

            Catch excThread As Threading.ThreadAbortException

                objTrace.Exception(excThread)

                Throw

            Catch excError As Exception

                objTrace.Exception(excError)

                Throw New ApplicationException("clsDbSalesProducts.GetDataSet: Error retrieving data from table ""SalesProducts"": " & excError.Message, excError)

            End Try

        End Using

    End Function

    ''' <summary>
    ''' Builds an equality filter from the parameters themselves. Each parameter's name, without its
    ''' '@', is taken as a column name, and all conditions must hold together.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, _
 ByVal stTransaction As SqlTransaction, _
 ByVal ParamArray aspParams() As SqlParameter) As clsDsSalesProducts

        Using objTrace As New modPerformance.TraceObject()
            Try

                Dim strSQL As String
                ' Collects one "[column] = @name" condition per parameter, in argument order.
                Dim aBuffer As New List(Of String)

                strSQL = "SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], [fldSaleProductWeight], [fldSaleProductPrice], [fldSaleProductQuantity], [fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit], [fldSaleProductManualWeight], [fldSaleProductManualPrice], [fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], [ScannedBarcode], [IsWeightCalculated], [ParentSaleProductID], [PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak] FROM [SalesProducts]"

                ' Calling with no SqlParameter arguments gives an empty ParamArray, so the loop
                ' does nothing and no WHERE clause is added.
                For Each spParameter As SqlParameter In aspParams

                    ' The '@' check runs inside the Try. Its ApplicationException is therefore
                    ' caught by the general catch below and reaches the caller wrapped inside a
                    ' second ApplicationException.
                    If Not spParameter.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)

                    ' Trim removes '@' from both ends of the name. For example, "@fldSaleID"
                    ' becomes "[fldSaleID] = @fldSaleID". The parameter name must therefore equal
                    ' a column name of SalesProducts, or SQL Server rejects the statement.
                    aBuffer.Add("[" & spParameter.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParameter.ParameterName)

                Next

                ' Conditions are joined with AND. For example, @fldSaleID and @Printed give "
                ' WHERE [fldSaleID] = @fldSaleID AND [Printed] = @Printed". With no parameters,
                ' every row is returned.
                If aBuffer.Count > 0 Then strSQL += " WHERE " & Join(aBuffer.ToArray(), " AND ")

                Using cmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)

                    cmdSelect.CommandTimeout = 60
                    ' The same parameter objects whose names were written into the text are bound
                    ' here, so the placeholders and the bound values always match. ADO.NET rejects
                    ' a SqlParameter that another command's collection already holds.
                    cmdSelect.Parameters.AddRange(aspParams)

                    Using adData As New SqlDataAdapter(cmdSelect)

                        Dim dsData As New clsDsSalesProducts

                        adData.Fill(dsData, "SalesProducts")

                        Return dsData

                    End Using

                End Using

            Catch excThread As Threading.ThreadAbortException

                objTrace.Exception(excThread)

                Throw

            Catch excError As Exception

                objTrace.Exception(excError)

                Throw New ApplicationException("clsDbSalesProducts.GetDataSet: Error retrieving data from table ""SalesProducts"": " & excError.Message, excError)

            End Try

        End Using

    End Function

    ''' <summary>
    ''' Uses the same equality filter as the ParamArray GetDataSet, then sorts. The result goes into
    ''' the data set's "SalesProducts" table.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, _
 ByVal scConnection As SqlConnection, _
 ByVal stTransaction As SqlTransaction, _
 ByVal ParamArray aspParams() As SqlParameter) As clsDsSalesProducts

        Using objTrace As New modPerformance.TraceObject()
            Try

                Dim strSQL As String
                Dim aBuffer As New List(Of String)

                strSQL = "SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], [fldSaleProductWeight], [fldSaleProductPrice], [fldSaleProductQuantity], [fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit], [fldSaleProductManualWeight], [fldSaleProductManualPrice], [fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], [ScannedBarcode], [IsWeightCalculated], [ParentSaleProductID], [PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak] FROM [SalesProducts]"

                For Each spParameter As SqlParameter In aspParams

                    If Not spParameter.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)

                    aBuffer.Add("[" & spParameter.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParameter.ParameterName)

                Next

                ' SQL requires WHERE before ORDER BY, so the filter is appended first and the sort
                ' after it. This ordering holds even when there is no WHERE clause.
                If aBuffer.Count > 0 Then strSQL += " WHERE " & Join(aBuffer.ToArray(), " AND ")
                ' strOrderBy is inserted as SQL text, so it must be a valid ORDER BY
                ' list.
                strSQL += " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)

                    cmdSelect.CommandTimeout = 60
                    cmdSelect.Parameters.AddRange(aspParams)

                    Using adData As New SqlDataAdapter(cmdSelect)

                        Dim dsData As New clsDsSalesProducts

                        adData.Fill(dsData, "SalesProducts")

                        Return dsData

                    End Using

                End Using

            Catch excThread As Threading.ThreadAbortException

                objTrace.Exception(excThread)

                Throw

            Catch excError As Exception

                objTrace.Exception(excError)

                Throw New ApplicationException("clsDbSalesProducts.GetDataSet: Error retrieving data from table ""SalesProducts"": " & excError.Message, excError)

            End Try

        End Using

    End Function

#End Region

#Region "Like"

#Region "GetDataSet"

    ''' <summary>
    ''' Works like the ParamArray GetDataSet, except that each condition's operator depends on the
    ''' runtime type of the parameter's Value rather than its declared SqlDbType.
    ''' </summary>
    Friend Shared Function GetDataSetLike(ByVal scConnection As SqlConnection, _
 ByVal stTransaction As SqlTransaction, _
 ByVal ParamArray aspParams() As SqlParameter) As clsDsSalesProducts

        Using objTrace As New modPerformance.TraceObject()
            Try

                Dim strSQL As String
                Dim aBuffer As New List(Of String)

                strSQL = "SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], [fldSaleProductWeight], [fldSaleProductPrice], [fldSaleProductQuantity], [fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit], [fldSaleProductManualWeight], [fldSaleProductManualPrice], [fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], [ScannedBarcode], [IsWeightCalculated], [ParentSaleProductID], [PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak] FROM [SalesProducts]"

                For Each spParameter As SqlParameter In aspParams

                    If Not spParameter.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)

                    ' String values are compared with LIKE, so % and _ inside the value act as
                    ' wildcards. For example, @fldSaleProductCode with value "AB%" gives
                    ' "[fldSaleProductCode] LIKE @fldSaleProductCode" and matches every code
                    ' starting with "AB".
                    If TypeOf spParameter.Value Is String Then
                        aBuffer.Add("[" & spParameter.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParameter.ParameterName)
                    Else
                        ' Any value that is not a String uses "=", including Nothing and
                        ' DBNull.Value, since TypeOf ... Is String is False for both.
                        aBuffer.Add("[" & spParameter.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParameter.ParameterName)
                    End If

                Next

                ' Equality and LIKE conditions can be mixed. For example, an Integer
                ' @fldSaleProductID and a String @Notes give "[fldSaleProductID] =
                ' @fldSaleProductID AND [Notes] LIKE @Notes".
                If aBuffer.Count > 0 Then strSQL += " WHERE " & Join(aBuffer.ToArray(), " AND ")

                Using cmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)

                    cmdSelect.CommandTimeout = 60
                    cmdSelect.Parameters.AddRange(aspParams)

                    Using adData As New SqlDataAdapter(cmdSelect)

                        Dim dsData As New clsDsSalesProducts

                        ' The matching rows are filled into the data set's "SalesProducts" table,
                        ' as in GetDataSet.
                        adData.Fill(dsData, "SalesProducts")

                        Return dsData

                    End Using

                End Using

            Catch excThread As Threading.ThreadAbortException

                objTrace.Exception(excThread)

                Throw

            Catch excError As Exception

                objTrace.Exception(excError)

                Throw New ApplicationException("clsDbSalesProducts.GetDataSet: Error retrieving data from table ""SalesProducts"": " & excError.Message, excError)

            End Try

        End Using

    End Function

#End Region

#Region "GetDataTable"

    ''' <summary>
    ''' Gets rows from table "SalesProducts" into a data table
    ''' </summary>
    ''' <param name="scConnection">Connection to the database</param>
    ''' <param name="stTransaction">Transaction</param>
    ''' <returns>Data table with rows from table "SalesProducts"</returns>
    Friend Shared Function GetDataTableLike( _
 ByVal scConnection As SqlConnection, _
 ByVal stTransaction As SqlTransaction, _
 ByVal ParamArray aspParams() As SqlParameter) As clsDtSalesProducts

        ' Applies the same LIKE-or-equality filter as GetDataSetLike but fills a standalone typed
        ' table instead of a data set.
        Using objTrace As New modPerformance.TraceObject()
            Try

                Dim strSQL As String
                Dim aBuffer As New List(Of String)

                strSQL = "SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], [fldSaleProductWeight], [fldSaleProductPrice], [fldSaleProductQuantity], [fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit], [fldSaleProductManualWeight], [fldSaleProductManualPrice], [fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], [ScannedBarcode], [IsWeightCalculated], [ParentSaleProductID], [PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak] FROM [SalesProducts]"

                For Each spParameter As SqlParameter In aspParams

                    If Not spParameter.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)

                    ' The operator is chosen per parameter. A String value such as "%kit%" for
                    ' @Notes matches any note containing "kit", while a Long value for @fldSaleID
                    ' must match exactly.
                    If TypeOf spParameter.Value Is String Then
                        aBuffer.Add("[" & spParameter.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParameter.ParameterName)
                    Else
                        aBuffer.Add("[" & spParameter.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParameter.ParameterName)
                    End If

                Next

                If aBuffer.Count > 0 Then strSQL += " WHERE " & Join(aBuffer.ToArray(), " AND ")

                Using cmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)

                    cmdSelect.CommandTimeout = 60
                    cmdSelect.Parameters.AddRange(aspParams)

                    Using adData As New SqlDataAdapter(cmdSelect)

                        Dim tblData As New clsDtSalesProducts

                        ' Filling a typed table directly needs no table name; rows go straight
                        ' into clsDtSalesProducts.
                        adData.Fill(tblData)

                        Return tblData

                    End Using

                End Using

            Catch excThread As Threading.ThreadAbortException

                objTrace.Exception(excThread)

                Throw

            Catch excError As Exception

                objTrace.Exception(excError)

                Throw New ApplicationException("clsDbSalesProducts.GetDataTable: Error retrieving data from table ""SalesProducts"": " & excError.Message, excError)

            End Try

        End Using

    End Function

    ''' <summary>
    ''' Gets rows from table "SalesProducts" into a data table
    ''' </summary>
    ''' <param name="scConnection">Connection to the database</param>
    ''' <param name="stTransaction">Transaction</param>
    ''' <returns>Data table with rows from table "SalesProducts"</returns>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, _
 ByVal scConnection As SqlConnection, _
 ByVal stTransaction As SqlTransaction, _
 ByVal ParamArray aspParams() As SqlParameter) As clsDtSalesProducts

        ' Builds the same filter as GetDataTableLike and then appends the ORDER BY clause.
        Using objTrace As New modPerformance.TraceObject()
            Try

                Dim strSQL As String
                Dim aBuffer As New List(Of String)

                strSQL = "SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], [fldSaleProductWeight], [fldSaleProductPrice], [fldSaleProductQuantity], [fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit], [fldSaleProductManualWeight], [fldSaleProductManualPrice], [fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], [ScannedBarcode], [IsWeightCalculated], [ParentSaleProductID], [PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak] FROM [SalesProducts]"

                For Each spParameter As SqlParameter In aspParams

                    If Not spParameter.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)

                    ' The rule is the same as in GetDataTableLike: only values whose runtime type
                    ' is String switch the condition to LIKE.
                    If TypeOf spParameter.Value Is String Then
                        aBuffer.Add("[" & spParameter.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParameter.ParameterName)
                    Else
                        aBuffer.Add("[" & spParameter.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParameter.ParameterName)
                    End If

                Next

                If aBuffer.Count > 0 Then strSQL += " WHERE " & Join(aBuffer.ToArray(), " AND ")
                ' strOrderBy is inserted as SQL text after the filters, so it must be a valid
                ' ORDER BY list.
                strSQL += " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)

                    cmdSelect.CommandTimeout = 60
                    cmdSelect.Parameters.AddRange(aspParams)

                    Using adData As New SqlDataAdapter(cmdSelect)

                        Dim tblData As New clsDtSalesProducts

                        adData.Fill(tblData)

                        Return tblData

                    End Using

                End Using

            Catch excThread As Threading.ThreadAbortException

                objTrace.Exception(excThread)

                Throw

            Catch excError As Exception

                objTrace.Exception(excError)

                Throw New ApplicationException("clsDbSalesProducts.GetDataTable: Error retrieving data from table ""SalesProducts"": " & excError.Message, excError)

            End Try

        End Using

    End Function

    ''' <summary>
    ''' Gets rows from table "SalesProducts" into a data table
    ''' </summary>
    ''' <param name="scConnection">Connection to the database</param>
    ''' <param name="stTransaction">Transaction</param>
    ''' <returns>Data table with rows from table "SalesProducts"</returns>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, _
 ByVal scConnection As SqlConnection, _
 ByVal stTransaction As SqlTransaction, _
 ByVal ParamArray aspParams() As SqlParameter) As clsDtSalesProducts

        ' This overload is chosen when the arguments after the transaction are SqlParameters, or
        ' when there are none. Passing a Long and an Integer picks the key-based GetDataTableSort
        ' instead.
        Using objTrace As New modPerformance.TraceObject()
            Try

                Dim strSQL As String
                Dim aBuffer As New List(Of String)

                strSQL = "SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], [fldSaleProductWeight], [fldSaleProductPrice], [fldSaleProductQuantity], [fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit], [fldSaleProductManualWeight], [fldSaleProductManualPrice], [fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], [ScannedBarcode], [IsWeightCalculated], [ParentSaleProductID], [PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak] FROM [SalesProducts]"

                For Each spParameter As SqlParameter In aspParams

                    If Not spParameter.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)

                    ' Only equality is used here. A String value of "AB%" therefore matches the
                    ' literal text "AB%", whereas GetDataTableLikeSort would treat the % as a
                    ' wildcard.
                    aBuffer.Add("[" & spParameter.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParameter.ParameterName)

                Next

                If aBuffer.Count > 0 Then strSQL += " WHERE " & Join(aBuffer.ToArray(), " AND ")
                ' strOrderBy is inserted as SQL text after the filters, so it must be a valid
                ' ORDER BY list.
                strSQL += " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)

                    cmdSelect.CommandTimeout = 60
                    cmdSelect.Parameters.AddRange(aspParams)

                    Using adData As New SqlDataAdapter(cmdSelect)

                        Dim tblData As New clsDtSalesProducts

                        ' The ORDER BY clause decides the row order in the returned typed table.
                        adData.Fill(tblData)

                        Return tblData

                    End Using

                End Using

            Catch excThread As Threading.ThreadAbortException

                objTrace.Exception(excThread)

                Throw

            Catch excError As Exception

                objTrace.Exception(excError)

                Throw New ApplicationException("clsDbSalesProducts.GetDataTable: Error retrieving data from table ""SalesProducts"": " & excError.Message, excError)

            End Try

        End Using

    End Function

#End Region

#End Region

#End Region

End Class
