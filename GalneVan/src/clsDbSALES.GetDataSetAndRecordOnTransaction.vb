' Reads rows of the SALES table into new clsDtSALES or clsDsSALES objects, using a connection and
' transaction that the caller supplies and keeps owning. Every query selects the same 19 columns.
' The filter is a sale ID, a set of conditions built from the caller's SqlParameter names, or
' nothing at all, and each Sort variant appends an ORDER BY that ValidateSalesOrderBy has checked.
' Each method follows the same path: build the SQL text, create a command bound to the transaction
' with a 5-second timeout, fill through a SqlDataAdapter, and return the result. Failures are
' reported to a trace object and rethrown wrapped, except thread aborts. No state is shared
' between calls.
Imports GalneVan.modFunctions
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbSALES

    ''' <summary>
    ''' Accepts only a comma-separated list of column names, each plain or bracketed, optionally
    ''' dotted and followed by ASC or DESC, for example "[fldSaleDateTime] DESC, fldSaleID".
    ''' Anything else, including further words, an empty string or Nothing, throws before any SQL
    ''' is built. The accepted text goes into the query as it stands, so an unknown column fails
    ''' only when the command runs.
    ''' </summary>
    Private Shared Function ValidateSalesOrderBy(ByVal strOrderBy As String) As String
        'Only column names, brackets, commas, dots and sort keywords are allowed
        If strOrderBy Is Nothing OrElse Not Regex.IsMatch(strOrderBy, g_strOrderByColumnListPattern) Then
            ' Callers invoke this inside their own Try blocks, so this exception is logged and
            ' wrapped by the caller's generic catch, giving for example "clsDbSALES.GetDataSet:
            ' Error retrieving data from table "SALES": Invalid ORDER BY clause: fldSaleID DESC
            ' NULLS". For Nothing, the text after the colon is empty, because VB concatenates
            ' Nothing as an empty string.
            Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
        End If
        ' The text comes back unchanged, neither trimmed nor re-bracketed, so the caller's spacing
        ' and casing reach the SQL exactly as given.
        Return strOrderBy
    End Function

    ''' <summary>
    ''' Fetches the rows whose fldSaleID equals the given ID into a standalone clsDtSALES table
    ''' rather than a data set. An ID with no match gives an empty table, not an error.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal lngfldSaleID As Long) As clsDtSALES
        ' The trace object wraps the whole Try, so it is disposed on every exit path, including
        ' throws, after the catch blocks have reported the exception to it.
        Using _TraceObj As New modPerformance.TraceObject
            Try
                ' Each method in this class holds its own copy of this column list, so a column
                ' added to SALES must be added to every copy for all the lookups to return it.
                Dim strSQL As String = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode]," _
                 & " [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID]," _
                 & " [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber]," _
                 & " [fldSaleMarkDown], [fldSaleComputerName], [fldSaledHold]," _
                 & " [fldSaleHoldComment], [fldSalesShiftID], [fldSaleGrandTotalEx]," _
                 & " [fldSalePostcode], [fldSaleComplete], [fldSaleInTender]," _
                 & " [fldSaleTaxTotal]" _
                 & " FROM [SALES]" _
                 & " WHERE [fldSaleID] = @fldSaleID"

                ' Passing stTransaction enlists the command in the caller's transaction. SqlClient
                ' refuses to run a command on a connection with a pending local transaction unless
                ' that transaction is set on it, so a missing or mismatched transaction fails when
                ' Fill runs and is wrapped below.
                Using cmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)
                    ' The timeout is in seconds. A query running longer than 5 seconds raises a
                    ' SqlException, which the generic catch wraps.
                    cmdSelect.CommandTimeout = 5
                    'Add Parameters to SELECT Command
                    cmdSelect.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)

                    'Create adapter to retrieve data
                    Using adSelect As New SqlDataAdapter(cmdSelect)
                        'Create data set
                        Dim dtSales As New clsDtSALES

                        'Load the table
                        adSelect.Fill(dtSales)
                        ' Returning inside the Using blocks still disposes the adapter and the
                        ' command, but the filled table does not depend on them and stays usable.
                        ' The connection is not disposed because it belongs to the caller. Fill
                        ' opens a closed connection and closes it again, while an open one, as
                        ' with a live transaction, stays open.
                        Return dtSales

                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                ' The abort is logged and rethrown unwrapped, so callers still see a
                ' ThreadAbortException. This catch must stay above the general one, which would
                ' otherwise wrap it.
                _TraceObj.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                _TraceObj.Exception(ex)
                ' Every other failure is logged and rethrown as an ApplicationException whose
                ' message puts the method and table before the original text, with the original
                ' kept as InnerException. This includes SQL errors, timeouts and connection or
                ' transaction problems.
                Throw New ApplicationException("clsDbSALES.GetDataTable: Error retrieving data from table ""SALES"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Performs the same single-ID lookup as GetDataTable with an ORDER BY added. The sort text is
    ''' checked while the SQL string is being built, so a rejected clause throws before any command
    ''' or parameter exists.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal lngfldSaleID As Long) As clsDtSALES
        Using _TraceObj As New modPerformance.TraceObject
            Try
                Dim strSQL As String = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode]," _
                  & " [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID]," _
                  & " [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber]," _
                  & " [fldSaleMarkDown], [fldSaleComputerName], [fldSaledHold]," _
                  & " [fldSaleHoldComment], [fldSalesShiftID], [fldSaleGrandTotalEx]," _
                  & " [fldSalePostcode], [fldSaleComplete], [fldSaleInTender]," _
                  & " [fldSaleTaxTotal]" _
                  & " FROM [SALES]" _
                  & " WHERE [fldSaleID] = @fldSaleID" _
                  & " ORDER BY " & ValidateSalesOrderBy(strOrderBy)
                ' From here on, the steps match the unsorted lookup: bind to the caller's
                ' transaction, add @fldSaleID and fill.
                Using cmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdSelect.CommandTimeout = 5
                    'Add Parameters to SELECT Command
                    cmdSelect.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)

                    'Create adapter to retrieve data
                    Using adSelect As New SqlDataAdapter(cmdSelect)
                        'Create data set
                        Dim dtSales As New clsDtSALES

                        'Load the table
                        adSelect.Fill(dtSales)
                        Return dtSales

                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                _TraceObj.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                _TraceObj.Exception(ex)
                ' Failures here, including a rejected ORDER BY, carry the same
                ' "clsDbSALES.GetDataTable" prefix as the unsorted lookup.
                Throw New ApplicationException("clsDbSALES.GetDataTable: Error retrieving data from table ""SALES"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Loads every row of SALES, with no WHERE clause, into a new clsDsSALES. The whole table is
    ''' read within the 5-second command timeout, so the time grows with the table's size.
    ''' </summary>
    Friend Overloads Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDsSALES
        Using _TraceObj As New modPerformance.TraceObject
            Try
                Dim strSQL As String = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode]," _
                 & " [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID]," _
                 & " [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber]," _
                 & " [fldSaleMarkDown], [fldSaleComputerName], [fldSaledHold]," _
                 & " [fldSaleHoldComment], [fldSalesShiftID], [fldSaleGrandTotalEx]," _
                 & " [fldSalePostcode], [fldSaleComplete], [fldSaleInTender]," _
                 & " [fldSaleTaxTotal]" _
                 & " FROM [SALES]"

                Using cmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdSelect.CommandTimeout = 5
                    'Create adapter to retrieve data
                    Using adSelect As New SqlDataAdapter(cmdSelect)
                        'Create data set
                        Dim dsSALES As New clsDsSALES

                        'Load the table
                        adSelect.Fill(dsSALES, "SALES")
                        ' Fill with the source name "SALES" puts the rows into the data set's
                        ' table of that name, so callers find them under Tables("SALES").
                        Return dsSALES

                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                _TraceObj.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                _TraceObj.Exception(ex)
                Throw New ApplicationException("clsDbSALES.GetDataSet: Error retrieving data from table ""SALES"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns the whole table in the requested order. The ORDER BY text is validated and then
    ''' spliced in as text, because column names cannot be passed as SQL parameters.
    ''' </summary>
    Friend Overloads Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDsSALES
        Using _TraceObj As New modPerformance.TraceObject
            Try
                Dim strSQL As String = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode]," _
                  & " [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID]," _
                  & " [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber]," _
                  & " [fldSaleMarkDown], [fldSaleComputerName], [fldSaledHold]," _
                  & " [fldSaleHoldComment], [fldSalesShiftID], [fldSaleGrandTotalEx]," _
                  & " [fldSalePostcode], [fldSaleComplete], [fldSaleInTender]," _
                  & " [fldSaleTaxTotal]" _
                  & " FROM [SALES]" _
                  & " ORDER BY " & ValidateSalesOrderBy(strOrderBy)

                Using cmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdSelect.CommandTimeout = 5
                    'Create adapter to retrieve data
                    Using adSelect As New SqlDataAdapter(cmdSelect)
                        'Create data set
                        Dim dsSALES As New clsDsSALES

                        'Load the table
                        adSelect.Fill(dsSALES, "SALES")
                        Return dsSALES

                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                _TraceObj.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                _TraceObj.Exception(ex)
                Throw New ApplicationException("clsDbSALES.GetDataSet: Error retrieving data from table ""SALES"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Builds its WHERE clause from the parameters themselves. Each parameter's name, minus its
    ''' '@', is taken as a SALES column and compared for equality, and the conditions are joined
    ''' with AND. With no parameters, every row is returned.
    ''' </summary>
    Friend Overloads Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsSALES
        Using _TraceObj As New modPerformance.TraceObject
            Try
                Dim strSQL As String
                ' Holds one condition per parameter in array order, which fixes the order of the
                ' AND terms.
                Dim strFields As New List(Of String)
                Dim para As SqlParameter

                strSQL = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode]," _
                 & " [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID]," _
                 & " [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber]," _
                 & " [fldSaleMarkDown], [fldSaleComputerName], [fldSaledHold]," _
                 & " [fldSaleHoldComment], [fldSalesShiftID], [fldSaleGrandTotalEx]," _
                 & " [fldSalePostcode], [fldSaleComplete], [fldSaleInTender]," _
                 & " [fldSaleTaxTotal]" _
                 & " FROM [SALES]"

                For Each para In aspParams
                    ' The name must start with '@' because it serves both as the column name and
                    ' as the placeholder. A name such as "fldCustomerID" stops the loop, and the
                    ' whole call fails with a wrapped ApplicationException.
                    If Not para.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & para.ParameterName)
                    End If
                    ' Trim strips '@' from both ends, so "@fldCustomerID" becomes "[fldCustomerID]
                    ' = @fldCustomerID". The column is not checked against the select list, so an
                    ' unknown name fails only when the command runs.
                    strFields.Add("[" & para.ParameterName.Trim(New Char() {"@"c}) & "] = " & para.ParameterName)
                Next

                ' Parameters @fldCustomerID and @fldSaleComplete give " WHERE [fldCustomerID] =
                ' @fldCustomerID AND [fldSaleComplete] = @fldSaleComplete". With none, no WHERE is
                ' appended at all.
                If strFields.Count > 0 Then
                    strSQL &= " WHERE " & Join(strFields.ToArray, " AND ")
                End If
                Using cmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdSelect.CommandTimeout = 5
                    ' The caller's SqlParameter objects are attached to this command. A
                    ' SqlParameter can belong to only one parameter collection, so objects already
                    ' on another command throw here, and the same objects cannot be passed to a
                    ' second call. A DBNull value is compared with "=", which matches no rows
                    ' under default ANSI_NULLS settings.
                    cmdSelect.Parameters.AddRange(aspParams)

                    'Create adapter to retrieve data
                    Using adSelect As New SqlDataAdapter(cmdSelect)
                        'Create data set
                        Dim dsSALES As New clsDsSALES

                        'Load the table
                        adSelect.Fill(dsSALES, "SALES")
                        Return dsSALES

                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                _TraceObj.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                _TraceObj.Exception(ex)
                Throw New ApplicationException("clsDbSALES.GetDataSet: Error retrieving data from table ""SALES"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Builds the WHERE clause as the unsorted ParamArray GetDataSet does, then adds the ORDER BY.
    ''' Because the sort text is validated after the loop, a bad parameter name is reported before a
    ''' bad sort clause.
    ''' </summary>
    Friend Overloads Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsSALES
        Using _TraceObj As New modPerformance.TraceObject
            Try
                Dim strSQL As String
                Dim strFields As New List(Of String)
                Dim para As SqlParameter

                strSQL = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode]," _
                  & " [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID]," _
                  & " [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber]," _
                  & " [fldSaleMarkDown], [fldSaleComputerName], [fldSaledHold]," _
                  & " [fldSaleHoldComment], [fldSalesShiftID], [fldSaleGrandTotalEx]," _
                  & " [fldSalePostcode], [fldSaleComplete], [fldSaleInTender]," _
                  & " [fldSaleTaxTotal]" _
                  & " FROM [SALES]"

                For Each para In aspParams
                    If Not para.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & para.ParameterName)
                    End If
                    ' The condition is built the same way as in the unsorted version, so each
                    ' column is matched by equality only.
                    strFields.Add("[" & para.ParameterName.Trim(New Char() {"@"c}) & "] = " & para.ParameterName)
                Next

                If strFields.Count > 0 Then
                    strSQL &= " WHERE " & Join(strFields.ToArray, " AND ")
                End If

                ' ORDER BY follows the WHERE clause, or FROM when no parameters were given, so the
                ' statement is valid in both cases.
                strSQL &= " ORDER BY " & ValidateSalesOrderBy(strOrderBy)
                Using cmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdSelect.CommandTimeout = 5

                    ' Parameters are attached only after the SQL text is final. A parameter that
                    ' fails the '@' check therefore never reaches a command.
                    cmdSelect.Parameters.AddRange(aspParams)

                    'Create adapter to retrieve data
                    Using adSelect As New SqlDataAdapter(cmdSelect)
                        'Create data set
                        Dim dsSALES As New clsDsSALES

                        'Load the table
                        adSelect.Fill(dsSALES, "SALES")
                        Return dsSALES

                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                _TraceObj.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                _TraceObj.Exception(ex)
                Throw New ApplicationException("clsDbSALES.GetDataSet: Error retrieving data from table ""SALES"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Works like the ParamArray GetDataSet, except that parameters whose Value is a String are
    ''' matched with LIKE. The caller supplies any wildcards in the value, for example "AB%" for
    ''' values starting with AB. All other values keep equality.
    ''' </summary>
    Friend Overloads Shared Function GetDataSetLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsSALES
        Using _TraceObj As New modPerformance.TraceObject
            Try
                Dim strSQL As String
                Dim strFields As New List(Of String)
                Dim para As SqlParameter

                strSQL = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode]," _
                 & " [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID]," _
                 & " [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber]," _
                 & " [fldSaleMarkDown], [fldSaleComputerName], [fldSaledHold]," _
                 & " [fldSaleHoldComment], [fldSalesShiftID], [fldSaleGrandTotalEx]," _
                 & " [fldSalePostcode], [fldSaleComplete], [fldSaleInTender]," _
                 & " [fldSaleTaxTotal]" _
                 & " FROM [SALES]"

                For Each para In aspParams
                    If Not para.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & para.ParameterName)
                    End If
                    ' The choice rests on the runtime type of Value, not on the parameter's
                    ' SqlDbType. A parameter for a text column that holds a non-String value, or
                    ' DBNull, therefore gets "=" rather than LIKE.
                    If TypeOf para.Value Is String Then
                        ' @fldSalePostcode with Value "SW1%" gives "[fldSalePostcode] LIKE
                        ' @fldSalePostcode". A value without % or _ behaves much like equality,
                        ' while one containing those characters is read as a pattern.
                        strFields.Add("[" & para.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & para.ParameterName)
                    Else
                        strFields.Add("[" & para.ParameterName.Trim(New Char() {"@"c}) & "] = " & para.ParameterName)
                    End If
                Next

                If strFields.Count > 0 Then
                    strSQL &= " WHERE " & Join(strFields.ToArray, " AND ")
                End If
                Using cmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdSelect.CommandTimeout = 5
                    ' The parameters are attached here just as in the equality overloads, so the
                    ' same one-collection rule applies to them.
                    cmdSelect.Parameters.AddRange(aspParams)

                    'Create adapter to retrieve data
                    Using adSelect As New SqlDataAdapter(cmdSelect)
                        'Create data set
                        Dim dsSALES As New clsDsSALES

                        'Load the table
                        adSelect.Fill(dsSALES, "SALES")
                        Return dsSALES

                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                _TraceObj.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                _TraceObj.Exception(ex)
                Throw New ApplicationException("clsDbSALES.GetDataSet: Error retrieving data from table ""SALES"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Combines the LIKE or equality filter of GetDataSetLike with a validated ORDER BY appended
    ''' after it.
    ''' </summary>
    Friend Overloads Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsSALES
        Using _TraceObj As New modPerformance.TraceObject
            Try
                Dim strSQL As String
                Dim strFields As New List(Of String)
                Dim para As SqlParameter

                strSQL = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode]," _
                  & " [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID]," _
                  & " [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber]," _
                  & " [fldSaleMarkDown], [fldSaleComputerName], [fldSaledHold]," _
                  & " [fldSaleHoldComment], [fldSalesShiftID], [fldSaleGrandTotalEx]," _
                  & " [fldSalePostcode], [fldSaleComplete], [fldSaleInTender]," _
                  & " [fldSaleTaxTotal]" _
                  & " FROM [SALES]"

                For Each para In aspParams
                    If Not para.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & para.ParameterName)
                    End If
                    ' As in GetDataSetLike, only String values switch to LIKE, so sorting does not
                    ' change which rows match.
                    If TypeOf para.Value Is String Then
                        strFields.Add("[" & para.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & para.ParameterName)
                    Else
                        strFields.Add("[" & para.ParameterName.Trim(New Char() {"@"c}) & "] = " & para.ParameterName)
                    End If
                Next

                If strFields.Count > 0 Then
                    strSQL &= " WHERE " & Join(strFields.ToArray, " AND ")
                End If

                ' This is added last, after the WHERE clause. An invalid sort clause throws here,
                ' before any command is created.
                strSQL &= " ORDER BY " & ValidateSalesOrderBy(strOrderBy)

                Using cmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdSelect.CommandTimeout = 5

                    cmdSelect.Parameters.AddRange(aspParams)
                    'Create adapter to retrieve data
                    Using adSelect As New SqlDataAdapter(cmdSelect)
                        'Create data set
                        Dim dsSALES As New clsDsSALES

                        'Load the table
                        adSelect.Fill(dsSALES, "SALES")
                        Return dsSALES

                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                _TraceObj.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                _TraceObj.Exception(ex)
                Throw New ApplicationException("clsDbSALES.GetDataSet: Error retrieving data from table ""SALES"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Runs the same single-ID query as GetDataTable, but the rows go into the SALES table of a new
    ''' clsDsSALES instead of a standalone clsDtSALES.
    ''' </summary>
    Friend Overloads Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal lngfldSaleID As Long) As clsDsSALES
        Using _TraceObj As New modPerformance.TraceObject
            Try
                Dim strSQL As String = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode]," _
                   & " [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID]," _
                   & " [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber]," _
                   & " [fldSaleMarkDown], [fldSaleComputerName], [fldSaledHold]," _
                   & " [fldSaleHoldComment], [fldSalesShiftID], [fldSaleGrandTotalEx]," _
                   & " [fldSalePostcode], [fldSaleComplete], [fldSaleInTender]," _
                   & " [fldSaleTaxTotal]" _
                   & " FROM [SALES]" _
                   & " WHERE [fldSaleID] = @fldSaleID"

                ' AddWithValue infers the parameter type from the Long argument, so @fldSaleID is
                ' sent as a bigint.
                Using cmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdSelect.CommandTimeout = 5
                    'Add Parameters to SELECT Command
                    cmdSelect.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)

                    'Create adapter to retrieve data
                    Using adSelect As New SqlDataAdapter(cmdSelect)
                        'Create data set
                        Dim dsSALES As New clsDsSALES

                        'Load the table
                        adSelect.Fill(dsSALES, "SALES")
                        Return dsSALES

                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                _TraceObj.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                _TraceObj.Exception(ex)
                Throw New ApplicationException("clsDbSALES.GetDataSet: Error retrieving data from table ""SALES"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns the same data set as GetDataSet with a sale ID. Only the method name in a wrapped
    ''' error message differs. An ID with no match yields a data set whose SALES table is empty.
    ''' </summary>
    Friend Overloads Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal lngfldSaleID As Long) As clsDsSALES
        Using _TraceObj As New modPerformance.TraceObject
            Try
                Dim strSQL As String = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode]," _
                 & " [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID]," _
                 & " [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber]," _
                 & " [fldSaleMarkDown], [fldSaleComputerName], [fldSaledHold]," _
                 & " [fldSaleHoldComment], [fldSalesShiftID], [fldSaleGrandTotalEx]," _
                 & " [fldSalePostcode], [fldSaleComplete], [fldSaleInTender]," _
                 & " [fldSaleTaxTotal]" _
                 & " FROM [SALES]" _
                 & " WHERE [fldSaleID] = @fldSaleID"

                Using cmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdSelect.CommandTimeout = 5
                    'Add Parameters to SELECT Command
                    cmdSelect.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)

                    'Create adapter to retrieve data
                    Using adSelect As New SqlDataAdapter(cmdSelect)
                        'Create data set
                        Dim dsSALES As New clsDsSALES

                        'Load the table
                        adSelect.Fill(dsSALES, "SALES")
                        Return dsSALES

                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                _TraceObj.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                _TraceObj.Exception(ex)
                Throw New ApplicationException("clsDbSALES.GetRecord: Error retrieving data from table ""SALES"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Filters by equality exactly as the ParamArray GetDataSet does. Nothing checks that the
    ''' result holds at most one row, so parameters that match several sales return all of them.
    ''' </summary>
    Friend Overloads Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsSALES
        Using _TraceObj As New modPerformance.TraceObject
            Try
                Dim strSQL As String
                Dim strFields As New List(Of String)
                Dim para As SqlParameter

                strSQL = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode]," _
                 & " [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID]," _
                 & " [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber]," _
                 & " [fldSaleMarkDown], [fldSaleComputerName], [fldSaledHold]," _
                 & " [fldSaleHoldComment], [fldSalesShiftID], [fldSaleGrandTotalEx]," _
                 & " [fldSalePostcode], [fldSaleComplete], [fldSaleInTender]," _
                 & " [fldSaleTaxTotal]" _
                 & " FROM [SALES]"

                For Each para In aspParams
                    If Not para.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & para.ParameterName)
                    End If
                    strFields.Add("[" & para.ParameterName.Trim(New Char() {"@"c}) & "] = " & para.ParameterName)
                Next
                ' With an empty parameter array the whole table comes back, despite the
                ' single-record name.
                If strFields.Count > 0 Then
                    strSQL &= " WHERE " & Join(strFields.ToArray, " AND ")
                End If
                Using cmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdSelect.CommandTimeout = 5
                    cmdSelect.Parameters.AddRange(aspParams)

                    'Create adapter to retrieve data
                    Using adSelect As New SqlDataAdapter(cmdSelect)
                        'Create data set
                        Dim dsSALES As New clsDsSALES

                        'Load the table
                        adSelect.Fill(dsSALES, "SALES")
                        Return dsSALES

                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                _TraceObj.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                _TraceObj.Exception(ex)
                Throw New ApplicationException("clsDbSALES.GetRecord: Error retrieving data from table ""SALES"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Uses the same LIKE-or-equality rule as GetDataSetLike, with the GetRecord prefix on errors.
    ''' A wildcard pattern can match many sales, so the returned SALES table may hold more than one
    ''' row.
    ''' </summary>
    Friend Overloads Shared Function GetRecordLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsSALES
        Using _TraceObj As New modPerformance.TraceObject
            Try
                Dim strSQL As String
                Dim strFields As New List(Of String)
                Dim para As SqlParameter

                strSQL = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode]," _
                 & " [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID]," _
                 & " [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber]," _
                 & " [fldSaleMarkDown], [fldSaleComputerName], [fldSaledHold]," _
                 & " [fldSaleHoldComment], [fldSalesShiftID], [fldSaleGrandTotalEx]," _
                 & " [fldSalePostcode], [fldSaleComplete], [fldSaleInTender]," _
                 & " [fldSaleTaxTotal]" _
                 & " FROM [SALES]"

                For Each para In aspParams
                    If Not para.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & para.ParameterName)
                    End If
                    If TypeOf para.Value Is String Then
                        strFields.Add("[" & para.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & para.ParameterName)
                    Else
                        strFields.Add("[" & para.ParameterName.Trim(New Char() {"@"c}) & "] = " & para.ParameterName)
                    End If
                Next
                If strFields.Count > 0 Then
                    strSQL &= " WHERE " & Join(strFields.ToArray, " AND ")
                End If
                Using cmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdSelect.CommandTimeout = 5
                    cmdSelect.Parameters.AddRange(aspParams)

                    'Create adapter to retrieve data
                    Using adSelect As New SqlDataAdapter(cmdSelect)
                        'Create data set
                        Dim dsSALES As New clsDsSALES

                        'Load the table
                        adSelect.Fill(dsSALES, "SALES")
                        Return dsSALES

                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                _TraceObj.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                _TraceObj.Exception(ex)
                ' Errors, including a missing '@' on a parameter name, reach the caller under the
                ' "clsDbSALES.GetRecord" prefix with the original exception kept inside.
                Throw New ApplicationException("clsDbSALES.GetRecord: Error retrieving data from table ""SALES"": " & ex.Message, ex)
            End Try
        End Using
    End Function

End Class
