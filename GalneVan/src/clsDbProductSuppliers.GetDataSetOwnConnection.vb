Partial Public NotInheritable Class clsDbProductSuppliers

#Region "Load Data"

    '''--------------------------------------------------------------------------------
    ''' <summary>
    ''' Pobiera i zwraca wiersze z tabeli [ProductSuppliers], filtrując wyłącznie z zadanymi wartościami.
    ''' </summary>
    ''' <param name="aspParams">Lista parametrów filtrowania danych. Objaśnienie: każdy parametr to obiekt typu SqlClient.SqlParameter, który zawiera nazwę komórki tabelarycznej i filtrowaną wartość. Parametry są łączone operatorem "AND", a nazwy komórek tabelarycznych muszą być poprzedzone znakiem "@".</param>
    ''' <returns>
    ''' Zwraca Zwraca wypełniony wierszami obiekt <c cref="clsDtProductSuppliers">Typowana tabela danych [ProductSuppliers]</c>.
    ''' </returns>
    ''' <exception cref="System.ApplicationException">Gdy wystąpi błąd operacji bazodanowej lub podany parametr nie wskazuje na istniejącą komórkę tabelaryczną.</exception>
    ''' <remarks>Dostępność: Server w oparciu o ADO .Net.</remarks>
    '''--------------------------------------------------------------------------------
    Friend Shared Function GetDataTable(ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtProductSuppliers
        ' Builds the SELECT from the parameter names, runs it on a new connection and returns a
        ' new typed table. The table is empty, not Nothing, when no row matches, and an empty
        ' parameter list returns the whole table.
        Using objPerf As New TraceObject
            Dim dtData As clsDtProductSuppliers
            Try
                'Sprawdzenie i przygotowanie filtrów

                Dim aspParam As SqlClient.SqlParameter
                Dim aspParamList As New Generic.List(Of String)
                Dim strSelectCmd As String

                strSelectCmd = "SELECT [ProductSuppliersID], [fldProductCode], [fldSupplierCode], [ProductSuppliersOrder], [ProductSuppliersCode], [ProductSuppliersIsActive] " & _
                               "FROM [ProductSuppliers]"


                For Each aspParam In aspParams
                    ' Checked before anything is sent, because the name is also used as the
                    ' column. A name without '@' such as "fldProductCode" would build
                    ' "[fldProductCode] = fldProductCode", which compares the column with itself
                    ' and matches every row where it is not NULL.
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        ' Like every exception raised inside the Try, this one is rewrapped by the
                        ' general handler, so callers receive the ApplicationException below with
                        ' this one as InnerException.
                        Throw New ApplicationException(String.Concat("Parameter name missing leading '@'. Parameter: ", aspParam.ParameterName))
                    End If

                    ' The parameter name doubles as the column name, so "@fldProductCode" becomes
                    ' "[fldProductCode] = @fldProductCode". Trim removes '@' from both ends of the
                    ' name. Only the name enters the command text; the value travels as a
                    ' parameter. A name that is not a column of ProductSuppliers fails at the
                    ' server and reaches the caller wrapped in an ApplicationException.
                    aspParamList.Add(String.Format("[{0}] = {1}", aspParam.ParameterName.Trim("@"c), aspParam.ParameterName))
                Next
                If (aspParamList.Count > 0) Then
                    ' Conditions are joined with AND, so "@fldProductCode" plus "@fldSupplierCode"
                    ' gives "WHERE [fldProductCode] = @fldProductCode AND [fldSupplierCode] =
                    ' @fldSupplierCode". With no parameters the WHERE is left out and every row is
                    ' returned.
                    strSelectCmd = String.Concat(strSelectCmd, " WHERE ", Join(aspParamList.ToArray, " AND "))
                End If


                Using objConn As New SqlClient.SqlConnection(g_strConnectionString)
                    objConn.Open()
                    Using objCmd As New SqlClient.SqlCommand(strSelectCmd, objConn)
                        ' Sixty seconds, twice the SqlCommand default of 30. A query that runs
                        ' longer fails with a timeout that is wrapped like any other error.
                        objCmd.CommandTimeout = 60
                        ' AddRange attaches the caller's own SqlParameter objects to this command.
                        ' A SqlParameter can belong to only one SqlParameterCollection at a time,
                        ' and nothing here detaches them. Each call therefore needs freshly
                        ' created parameter objects, because passing the same instances to another
                        ' command throws ArgumentException.
                        objCmd.Parameters.AddRange(aspParams)
                        Using objAdapter As New SqlClient.SqlDataAdapter(objCmd)

                            dtData = New clsDtProductSuppliers
                            ' Fill matches result columns to the typed table by name. With the
                            ' adapter's default MissingSchemaAction.Add, a select-list name that
                            ' differs from the typed table's columns adds an extra untyped column
                            ' instead of filling the typed one. The column list above and
                            ' clsDtProductSuppliers must therefore change together.
                            objAdapter.Fill(dtData)

                        End Using
                    End Using
                    objConn.Close()
                End Using

            Catch exThreadAbort As Threading.ThreadAbortException
                ' A thread abort is logged and rethrown unchanged, so the general handler below
                ' never turns it into an ApplicationException. The runtime would re-raise it at
                ' the end of this block in any case.
                objPerf.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                objPerf.Exception(ex)
                ' Every other failure is logged and wrapped, with the original as InnerException.
                ' All table-returning methods use the prefix "clsDbProductSuppliers.GetDataTable",
                ' including the sort and LIKE variants, so the inner stack trace is what
                ' identifies the actual call.
                Throw New ApplicationException(String.Concat("clsDbProductSuppliers.GetDataTable: Error retrieving data from table ""ProductSuppliers"": ", ex.Message), ex)
            End Try
            ' Reached only when the Try block ended without an exception, so dtData has been
            ' assigned by then.
            Return dtData
        End Using
    End Function

    '''--------------------------------------------------------------------------------
    ''' <summary>
    ''' Pobiera i zwraca wiersze z tabeli [ProductSuppliers], filtrując wyłącznie z zadanymi wartościami, posortowane wg podanej kolejności.
    ''' </summary>
    ''' <param name="strOrderBy">Kolejność sortowania danych (fragment konstrukcji ORDER BY w przeważającej mierze SQL)</param>
    ''' <param name="aspParams">Lista parametrów filtrowania danych. Objaśnienie: każdy parametr to obiekt typu SqlClient.SqlParameter, który zawiera nazwę komórki tabelarycznej i filtrowaną wartość. Parametry są łączone operatorem "AND", a nazwy komórek tabelarycznych muszą być poprzedzone znakiem "@".</param>
    ''' <returns>
    ''' Zwraca Zwraca wypełniony wierszami obiekt <c cref="clsDtProductSuppliers">Typowana tabela danych [ProductSuppliers]</c>.
    ''' </returns>
    ''' <exception cref="System.ApplicationException">Gdy wystąpi błąd operacji bazodanowej lub podany parametr nie wskazuje na istniejącą komórkę tabelaryczną.</exception>
    ''' <remarks>Dostępność: Server w oparciu o ADO .Net.</remarks>
    '''--------------------------------------------------------------------------------
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtProductSuppliers
        ' Same filter rules as GetDataTable, plus a validated ORDER BY; a sort string that fails
        ' the pattern stops the call before any connection is opened.
        Using objPerf As New TraceObject
            Dim dtData As clsDtProductSuppliers
            Try
                'Sprawdzenie i przygotowanie filtrów

                Dim aspParam As SqlClient.SqlParameter
                Dim aspParamList As New Generic.List(Of String)
                Dim strSelectCmd As String

                strSelectCmd = "SELECT [ProductSuppliersID], [fldProductCode], [fldSupplierCode], [ProductSuppliersOrder], [ProductSuppliersCode], [ProductSuppliersIsActive] " & _
                               "FROM [ProductSuppliers]"


                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException(String.Concat("Parameter name missing leading '@'. Parameter: ", aspParam.ParameterName))
                    End If

                    aspParamList.Add(String.Format("[{0}] = {1}", aspParam.ParameterName.Trim("@"c), aspParam.ParameterName))
                Next
                If (aspParamList.Count > 0) Then
                    strSelectCmd = String.Concat(strSelectCmd, " WHERE ", Join(aspParamList.ToArray, " AND "))
                End If

                ' The sort text is pasted into the command, so it has to match this pattern first.
                ' It allows one or more comma-separated names made of word characters, dots and
                ' square brackets, each optionally followed by ASC or DESC in any letter case.
                ' "[fldSupplierCode] DESC, ProductSuppliersOrder" passes. So does a bare number
                ' such as "2", which SQL Server reads as the second column of the select list. An
                ' empty or blank string, a bracketed name containing a space, parentheses, quotes
                ' or a semicolon do not pass.
                If Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, "^\s*[\w\.\[\]]+(\s+(ASC|DESC))?(\s*,\s*[\w\.\[\]]+(\s+(ASC|DESC))?)*\s*$", Text.RegularExpressions.RegexOptions.IgnoreCase) Then
                    ' Thrown inside the Try, so the general handler below catches it and wraps it
                    ' again. Callers see "...Error retrieving data from table "ProductSuppliers":
                    ' Invalid sort order: ..." with this exception as InnerException. A Nothing
                    ' sort string makes Regex.IsMatch throw ArgumentNullException, which is
                    ' wrapped the same way.
                    Throw New ApplicationException(String.Concat("Invalid sort order: ", strOrderBy))
                End If
                ' ORDER BY must follow the WHERE clause, which is why the filter is assembled
                ' first and the sort appended last.
                strSelectCmd = strSelectCmd + " ORDER BY " + strOrderBy

                Using objConn As New SqlClient.SqlConnection(g_strConnectionString)
                    objConn.Open()
                    Using objCmd As New SqlClient.SqlCommand(strSelectCmd, objConn)
                        objCmd.CommandTimeout = 60
                        objCmd.Parameters.AddRange(aspParams)
                        Using objAdapter As New SqlClient.SqlDataAdapter(objCmd)

                            dtData = New clsDtProductSuppliers
                            objAdapter.Fill(dtData)

                        End Using
                    End Using
                    objConn.Close()
                End Using

            Catch exThreadAbort As Threading.ThreadAbortException
                objPerf.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                objPerf.Exception(ex)
                ' Same wrapping as the other methods; the message prefix still names GetDataTable.
                Throw New ApplicationException(String.Concat("clsDbProductSuppliers.GetDataTable: Error retrieving data from table ""ProductSuppliers"": ", ex.Message), ex)
            End Try
            Return dtData
        End Using
    End Function

    '''--------------------------------------------------------------------------------
    ''' <summary>
    ''' Pobiera i zwraca wiersze z tabeli [ProductSuppliers], filtrując, w przypadku tekstu, wg wzorca (znf. LIKE).
    ''' </summary>
    ''' <param name="aspParams">Lista parametrów filtrowania danych. Objaśnienie: każdy parametr to obiekt typu SqlClient.SqlParameter, który zawiera nazwę komórki tabelarycznej i filtrowaną wartość. Parametry są łączone operatorem "AND", a nazwy komórek tabelarycznych muszą być poprzedzone znakiem "@".</param>
    ''' <returns>
    ''' Zwraca Zwraca wypełniony wierszami obiekt <c cref="clsDtProductSuppliers">Typowana tabela danych [ProductSuppliers]</c>.
    ''' </returns>
    ''' <exception cref="System.ApplicationException">Gdy wystąpi błąd operacji bazodanowej lub podany parametr nie wskazuje na istniejącą komórkę tabelaryczną.</exception>
    ''' <remarks>Dostępność: Server w oparciu o ADO .Net.</remarks>
    '''--------------------------------------------------------------------------------
    Friend Shared Function GetDataTableLike(ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtProductSuppliers
        ' Like GetDataTable, except that string values are matched with LIKE while all other
        ' values use "=".
        Using objPerf As New TraceObject
            Dim dtData As clsDtProductSuppliers
            Try
                'Sprawdzenie i przygotowanie filtrów

                Dim aspParam As SqlClient.SqlParameter
                Dim aspParamList As New Generic.List(Of String)
                Dim strSelectCmd As String

                strSelectCmd = "SELECT [ProductSuppliersID], [fldProductCode], [fldSupplierCode], [ProductSuppliersOrder], [ProductSuppliersCode], [ProductSuppliersIsActive] " & _
                               "FROM [ProductSuppliers]"


                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException(String.Concat("Parameter name missing leading '@'. Parameter: ", aspParam.ParameterName))
                    End If
                    ' Only String values get LIKE, and the caller supplies the wildcards: "ABC%"
                    ' selects codes starting with ABC, while a string without % or _ acts as an
                    ' exact match. Every other value, including DBNull.Value, gets "=". Under the
                    ' default ANSI_NULLS setting "= NULL" matches no row, so NULL columns cannot
                    ' be selected this way.
                    If TypeOf aspParam.Value Is String Then
                        ' The wildcard pattern lives in the parameter value, e.g. Value = "%12",
                        ' so only the column name and the parameter name appear in the command
                        ' text.
                        aspParamList.Add(String.Format("[{0}] LIKE {1}", aspParam.ParameterName.Trim("@"c), aspParam.ParameterName))
                    Else
                        ' Non-string values, such as Guid, Boolean or numbers, are compared
                        ' exactly, as in GetDataTable.
                        aspParamList.Add(String.Format("[{0}] = {1}", aspParam.ParameterName.Trim("@"c), aspParam.ParameterName))
                    End If
                Next
                If (aspParamList.Count > 0) Then
                    strSelectCmd = String.Concat(strSelectCmd, " WHERE ", Join(aspParamList.ToArray, " AND "))
                End If

                Using objConn As New SqlClient.SqlConnection(g_strConnectionString)
                    objConn.Open()
                    Using objCmd As New SqlClient.SqlCommand(strSelectCmd, objConn)
                        objCmd.CommandTimeout = 60
                        objCmd.Parameters.AddRange(aspParams)
                        Using objAdapter As New SqlClient.SqlDataAdapter(objCmd)

                            dtData = New clsDtProductSuppliers
                            objAdapter.Fill(dtData)

                        End Using
                    End Using
                    objConn.Close()
                End Using

            Catch exThreadAbort As Threading.ThreadAbortException
                objPerf.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                objPerf.Exception(ex)
                Throw New ApplicationException(String.Concat("clsDbProductSuppliers.GetDataTable: Error retrieving data from table ""ProductSuppliers"": ", ex.Message), ex)
            End Try
            Return dtData
        End Using
    End Function

    '''--------------------------------------------------------------------------------
    ''' <summary>
    ''' Pobiera i zwraca wiersze z tabeli [ProductSuppliers], filtrując, w przypadku tekstu, wg wzorca (znf. LIKE). Wiersze posortowane wg podanej kolejności.
    ''' </summary>
    ''' <param name="strOrderBy">Kolejność sortowania danych (fragment konstrukcji ORDER BY w przeważającej mierze SQL)</param>
    ''' <param name="aspParams">Lista parametrów filtrowania danych. Objaśnienie: każdy parametr to obiekt typu SqlClient.SqlParameter, który zawiera nazwę komórki tabelarycznej i filtrowaną wartość. Parametry są łączone operatorem "AND", a nazwy komórek tabelarycznych muszą być poprzedzone znakiem "@".</param>
    ''' <returns>
    ''' Zwraca Zwraca wypełniony wierszami obiekt <c cref="clsDtProductSuppliers">Typowana tabela danych [ProductSuppliers]</c>.
    ''' </returns>
    ''' <exception cref="System.ApplicationException">Gdy wystąpi błąd operacji bazodanowej lub podany parametr nie wskazuje na istniejącą komórkę tabelaryczną.</exception>
    ''' <remarks>Dostępność: Server w oparciu o ADO .Net.</remarks>
    '''--------------------------------------------------------------------------------
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtProductSuppliers
        ' Combines the LIKE rules of GetDataTableLike with the validated ORDER BY of
        ' GetDataTableSort.
        Using objPerf As New TraceObject
            Dim dtData As clsDtProductSuppliers
            Try
                'Sprawdzenie i przygotowanie filtrów

                Dim aspParam As SqlClient.SqlParameter
                Dim aspParamList As New Generic.List(Of String)
                Dim strSelectCmd As String

                strSelectCmd = "SELECT [ProductSuppliersID], [fldProductCode], [fldSupplierCode], [ProductSuppliersOrder], [ProductSuppliersCode], [ProductSuppliersIsActive] " & _
                               "FROM [ProductSuppliers]"


                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException(String.Concat("Parameter name missing leading '@'. Parameter: ", aspParam.ParameterName))
                    End If
                    If TypeOf aspParam.Value Is String Then
                        aspParamList.Add(String.Format("[{0}] LIKE {1}", aspParam.ParameterName.Trim("@"c), aspParam.ParameterName))
                    Else
                        aspParamList.Add(String.Format("[{0}] = {1}", aspParam.ParameterName.Trim("@"c), aspParam.ParameterName))
                    End If
                Next
                If (aspParamList.Count > 0) Then
                    strSelectCmd = String.Concat(strSelectCmd, " WHERE ", Join(aspParamList.ToArray, " AND "))
                End If

                ' Same sort pattern as the other sort methods; it is checked after the filter is
                ' built but before anything is sent.
                If Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, "^\s*[\w\.\[\]]+(\s+(ASC|DESC))?(\s*,\s*[\w\.\[\]]+(\s+(ASC|DESC))?)*\s*$", Text.RegularExpressions.RegexOptions.IgnoreCase) Then
                    Throw New ApplicationException(String.Concat("Invalid sort order: ", strOrderBy))
                End If
                ' Appended after the WHERE clause so that the final command reads SELECT ... WHERE
                ' ... ORDER BY ....
                strSelectCmd = strSelectCmd + " ORDER BY " + strOrderBy

                Using objConn As New SqlClient.SqlConnection(g_strConnectionString)
                    objConn.Open()
                    Using objCmd As New SqlClient.SqlCommand(strSelectCmd, objConn)
                        objCmd.CommandTimeout = 60
                        objCmd.Parameters.AddRange(aspParams)
                        Using objAdapter As New SqlClient.SqlDataAdapter(objCmd)

                            dtData = New clsDtProductSuppliers
                            objAdapter.Fill(dtData)

                        End Using
                    End Using
                    objConn.Close()
                End Using

            Catch exThreadAbort As Threading.ThreadAbortException
                objPerf.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                objPerf.Exception(ex)
                Throw New ApplicationException(String.Concat("clsDbProductSuppliers.GetDataTable: Error retrieving data from table ""ProductSuppliers"": ", ex.Message), ex)
            End Try
            Return dtData
        End Using
    End Function

    '''--------------------------------------------------------------------------------
    ''' <summary>
    ''' Pobiera i zwraca wiersz z tabeli [ProductSuppliers], identyfikowany przez kolumnę/e klucza głównego.
    ''' </summary>
    ''' <param name="guidProductSuppliersID">[ProductSuppliersID] kolumna klucza głównego.</param>
    ''' <returns>
    ''' Zwraca Zwraca wypełniony wierszami obiekt <c cref="clsDtProductSuppliers">Typowana tabela danych [ProductSuppliers]</c>.
    ''' </returns>
    ''' <exception cref="System.ApplicationException">Gdy wystąpi błąd operacji bazodanowej.</exception>
    ''' <remarks>Dostępność: Server w oparciu o ADO .Net.</remarks>
    '''--------------------------------------------------------------------------------
    Friend Shared Function GetDataTable(ByVal guidProductSuppliersID As System.Guid) As clsDtProductSuppliers
        ' Reads rows by [ProductSuppliersID] only. A key that matches nothing gives an empty
        ' table, not Nothing.
        Using objPerf As New TraceObject
            Dim dtData As clsDtProductSuppliers
            Try


                ' Const, because no part of the command is computed at run time; the key reaches
                ' the server only as @ProductSuppliersID.
                Const strSelectCmd As String = "SELECT [ProductSuppliersID], [fldProductCode], [fldSupplierCode], [ProductSuppliersOrder], [ProductSuppliersCode], [ProductSuppliersIsActive] " & _
                                               "FROM [ProductSuppliers] " & _
                                               "WHERE [ProductSuppliersID] = @ProductSuppliersID"

                Using objConn As New SqlClient.SqlConnection(g_strConnectionString)
                    objConn.Open()
                    Using objCmd As New SqlClient.SqlCommand(strSelectCmd, objConn)
                        objCmd.CommandTimeout = 60
                        ' AddWithValue infers SqlDbType.UniqueIdentifier from the Guid, which
                        ' matches the parameter to the ID column without an explicit type.
                        objCmd.Parameters.AddWithValue("@ProductSuppliersID", guidProductSuppliersID)
                        Using objAdapter As New SqlClient.SqlDataAdapter(objCmd)

                            dtData = New clsDtProductSuppliers
                            objAdapter.Fill(dtData)

                        End Using
                    End Using
                    objConn.Close()
                End Using

            Catch exThreadAbort As Threading.ThreadAbortException
                objPerf.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                objPerf.Exception(ex)
                Throw New ApplicationException(String.Concat("clsDbProductSuppliers.GetDataTable: Error retrieving data from table ""ProductSuppliers"": ", ex.Message), ex)
            End Try
            Return dtData
        End Using
    End Function

    '''--------------------------------------------------------------------------------
    ''' <summary>
    ''' Pobiera i zwraca wiersz z tabeli [ProductSuppliers], identyfikowany przez kolumnę/e klucza głównego.
    ''' </summary>
    ''' <param name="strOrderBy">Kolejność sortowania danych (fragment konstrukcji ORDER BY w przeważającej mierze SQL)</param>
    ''' <param name="guidProductSuppliersID">[ProductSuppliersID] kolumna klucza głównego.</param>
    ''' <returns>
    ''' Zwraca Zwraca wypełniony wierszami obiekt <c cref="clsDtProductSuppliers">Typowana tabela danych [ProductSuppliers]</c>.
    ''' </returns>
    ''' <exception cref="System.ApplicationException">Gdy wystąpi błąd operacji bazodanowej.</exception>
    ''' <remarks>Dostępność: Server w oparciu o ADO .Net.</remarks>
    '''--------------------------------------------------------------------------------
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal guidProductSuppliersID As System.Guid) As clsDtProductSuppliers
        ' Same key lookup as GetDataTable(Guid), with the sort order validated before the command
        ' string is built.
        Using objPerf As New TraceObject
            Dim dtData As clsDtProductSuppliers
            Try

                ' Validated before concatenation, so an invalid string never reaches the command,
                ' even though the filter here is on the ID alone.
                If Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, "^\s*[\w\.\[\]]+(\s+(ASC|DESC))?(\s*,\s*[\w\.\[\]]+(\s+(ASC|DESC))?)*\s*$", Text.RegularExpressions.RegexOptions.IgnoreCase) Then
                    Throw New ApplicationException(String.Concat("Invalid sort order: ", strOrderBy))
                End If

                ' Dim rather than Const, because the ORDER BY part is only known at run time.
                Dim strSelectCmd As String = "SELECT [ProductSuppliersID], [fldProductCode], [fldSupplierCode], [ProductSuppliersOrder], [ProductSuppliersCode], [ProductSuppliersIsActive] " & _
                                             "FROM [ProductSuppliers] " & _
                                             "WHERE [ProductSuppliersID] = @ProductSuppliersID " & _
                                             "ORDER BY " + strOrderBy

                Using objConn As New SqlClient.SqlConnection(g_strConnectionString)
                    objConn.Open()
                    Using objCmd As New SqlClient.SqlCommand(strSelectCmd, objConn)
                        objCmd.CommandTimeout = 60
                        objCmd.Parameters.AddWithValue("@ProductSuppliersID", guidProductSuppliersID)
                        Using objAdapter As New SqlClient.SqlDataAdapter(objCmd)

                            dtData = New clsDtProductSuppliers
                            objAdapter.Fill(dtData)

                        End Using
                    End Using
                    objConn.Close()
                End Using

            Catch exThreadAbort As Threading.ThreadAbortException
                objPerf.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                objPerf.Exception(ex)
                Throw New ApplicationException(String.Concat("clsDbProductSuppliers.GetDataTable: Error retrieving data from table ""ProductSuppliers"": ", ex.Message), ex)
            End Try
            Return dtData
        End Using
    End Function

    '''--------------------------------------------------------------------------------
    ''' <summary>
    ''' Pobiera i zwraca wszystkie wiersze z tabeli [ProductSuppliers].
    ''' </summary>
    ''' <returns>
    ''' Zwraca Zwraca wypełniony wierszami obiekt <c cref="clsDsProductSuppliers">Typowany zbiór danych będący po części reprezentacją bazy danych.</c>.
    ''' </returns>
    ''' <exception cref="System.ApplicationException">Gdy wystąpi błąd operacji bazodanowej.</exception>
    ''' <remarks>Dostępność: Server w oparciu o ADO .Net.</remarks>
    '''--------------------------------------------------------------------------------
    Friend Shared Function GetDataSet() As clsDsProductSuppliers
        ' No filter, so each call reads the whole table into a new typed dataset.
        Using objPerf As New TraceObject
            Dim dsData As clsDsProductSuppliers
            Try


                ' The same column list as the table-returning methods, so the typed dataset table
                ' is filled column for column.
                Const strSelectCmd As String = "SELECT [ProductSuppliersID], [fldProductCode], [fldSupplierCode], [ProductSuppliersOrder], [ProductSuppliersCode], [ProductSuppliersIsActive] " & _
                                               "FROM [ProductSuppliers]"

                Using objConn As New SqlClient.SqlConnection(g_strConnectionString)
                    objConn.Open()
                    Using objCmd As New SqlClient.SqlCommand(strSelectCmd, objConn)
                        objCmd.CommandTimeout = 60
                        Using objAdapter As New SqlClient.SqlDataAdapter(objCmd)

                            dsData = New clsDsProductSuppliers
                            ' The table name makes Fill load the rows into the dataset's
                            ' "ProductSuppliers" table. Without it, Fill would add a separate
                            ' table named "Table" and leave the typed one empty.
                            objAdapter.Fill(dsData, "ProductSuppliers")

                        End Using
                    End Using
                    objConn.Close()
                End Using

            Catch exThreadAbort As Threading.ThreadAbortException
                objPerf.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                objPerf.Exception(ex)
                ' DataSet methods use the prefix "clsDbProductSuppliers.GetDataSet" in their
                ' messages, again shared by all their variants.
                Throw New ApplicationException(String.Concat("clsDbProductSuppliers.GetDataSet: Error retrieving data from table ""ProductSuppliers"": ", ex.Message), ex)
            End Try
            Return dsData
        End Using
    End Function

    '''--------------------------------------------------------------------------------
    ''' <summary>
    ''' Pobiera i zwraca wszystkie wiersze z tabeli [ProductSuppliers], posortowane wg podanej kolejności.
    ''' </summary>
    ''' <param name="strOrderBy">Kolejność sortowania danych (fragment konstrukcji ORDER BY w przeważającej mierze SQL)</param>
    ''' <returns>
    ''' Zwraca Zwraca wypełniony wierszami obiekt <c cref="clsDsProductSuppliers">Typowany zbiór danych będący po części reprezentacją bazy danych.</c>.
    ''' </returns>
    ''' <exception cref="System.ApplicationException">Gdy wystąpi błąd operacji bazodanowej.</exception>
    ''' <remarks>Dostępność: Server w oparciu o ADO .Net.</remarks>
    '''--------------------------------------------------------------------------------
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String) As clsDsProductSuppliers
        ' Whole table, ordered by the validated sort string.
        Using objPerf As New TraceObject
            Dim dsData As clsDsProductSuppliers
            Try

                ' Same pattern as the other sort methods; an empty string fails it, so there is no
                ' unsorted fallback here, and GetDataSet() is the unsorted call.
                If Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, "^\s*[\w\.\[\]]+(\s+(ASC|DESC))?(\s*,\s*[\w\.\[\]]+(\s+(ASC|DESC))?)*\s*$", Text.RegularExpressions.RegexOptions.IgnoreCase) Then
                    Throw New ApplicationException(String.Concat("Invalid sort order: ", strOrderBy))
                End If

                Dim strSelectCmd As String = "SELECT [ProductSuppliersID], [fldProductCode], [fldSupplierCode], [ProductSuppliersOrder], [ProductSuppliersCode], [ProductSuppliersIsActive] " & _
                                             "FROM [ProductSuppliers] " & _
                                             "ORDER BY " + strOrderBy

                Using objConn As New SqlClient.SqlConnection(g_strConnectionString)
                    objConn.Open()
                    Using objCmd As New SqlClient.SqlCommand(strSelectCmd, objConn)
                        objCmd.CommandTimeout = 60
                        Using objAdapter As New SqlClient.SqlDataAdapter(objCmd)

                            dsData = New clsDsProductSuppliers
                            objAdapter.Fill(dsData, "ProductSuppliers")

                        End Using
                    End Using
                    objConn.Close()
                End Using

            Catch exThreadAbort As Threading.ThreadAbortException
                objPerf.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                objPerf.Exception(ex)
                Throw New ApplicationException(String.Concat("clsDbProductSuppliers.GetDataSet: Error retrieving data from table ""ProductSuppliers"": ", ex.Message), ex)
            End Try
            Return dsData
        End Using
    End Function

    '''--------------------------------------------------------------------------------
    ''' <summary>
    ''' Pobiera i zwraca wiersze z tabeli [ProductSuppliers], filtrując wyłącznie z zadanymi wartościami.
    ''' </summary>
    ''' <param name="aspParams">Lista parametrów filtrowania danych. Objaśnienie: każdy parametr to obiekt typu SqlClient.SqlParameter, który zawiera nazwę komórki tabelarycznej i filtrowaną wartość. Parametry są łączone operatorem "AND", a nazwy komórek tabelarycznych muszą być poprzedzone znakiem "@".</param>
    ''' <returns>
    ''' Zwraca Zwraca wypełniony wierszami obiekt <c cref="clsDsProductSuppliers">Typowany zbiór danych będący po części reprezentacją bazy danych.</c>.
    ''' </returns>
    ''' <exception cref="System.ApplicationException">Gdy wystąpi błąd operacji bazodanowej lub podany parametr nie wskazuje na istniejącą komórkę tabelaryczną.</exception>
    ''' <remarks>Dostępność: Server w oparciu o ADO .Net.</remarks>
    '''--------------------------------------------------------------------------------
    Friend Shared Function GetDataSet(ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsProductSuppliers
        ' Dataset counterpart of GetDataTable with parameters; the same '@' rule and AND joining
        ' apply.
        Using objPerf As New TraceObject
            Dim dsData As clsDsProductSuppliers
            Try
                'Sprawdzenie i przygotowanie filtrów

                Dim aspParam As SqlClient.SqlParameter
                Dim aspParamList As New Generic.List(Of String)
                Dim strSelectCmd As String

                strSelectCmd = "SELECT [ProductSuppliersID], [fldProductCode], [fldSupplierCode], [ProductSuppliersOrder], [ProductSuppliersCode], [ProductSuppliersIsActive] " & _
                               "FROM [ProductSuppliers]"


                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException(String.Concat("Parameter name missing leading '@'. Parameter: ", aspParam.ParameterName))
                    End If

                    ' The name, trimmed of '@', becomes the bracketed column name, e.g.
                    ' "@ProductSuppliersIsActive" gives "[ProductSuppliersIsActive] =
                    ' @ProductSuppliersIsActive".
                    aspParamList.Add(String.Format("[{0}] = {1}", aspParam.ParameterName.Trim("@"c), aspParam.ParameterName))
                Next
                If (aspParamList.Count > 0) Then
                    strSelectCmd = String.Concat(strSelectCmd, " WHERE ", Join(aspParamList.ToArray, " AND "))
                End If


                Using objConn As New SqlClient.SqlConnection(g_strConnectionString)
                    objConn.Open()
                    Using objCmd As New SqlClient.SqlCommand(strSelectCmd, objConn)
                        objCmd.CommandTimeout = 60
                        ' The caller's parameter objects join this command's collection, so they
                        ' cannot be reused in another call without being recreated.
                        objCmd.Parameters.AddRange(aspParams)
                        Using objAdapter As New SqlClient.SqlDataAdapter(objCmd)

                            dsData = New clsDsProductSuppliers
                            ' Loads into the dataset's "ProductSuppliers" table, as in
                            ' GetDataSet().
                            objAdapter.Fill(dsData, "ProductSuppliers")

                        End Using
                    End Using
                    objConn.Close()
                End Using

            Catch exThreadAbort As Threading.ThreadAbortException
                objPerf.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                objPerf.Exception(ex)
                Throw New ApplicationException(String.Concat("clsDbProductSuppliers.GetDataSet: Error retrieving data from table ""ProductSuppliers"": ", ex.Message), ex)
            End Try
            Return dsData
        End Using
    End Function

    '''--------------------------------------------------------------------------------
    ''' <summary>
    ''' Pobiera i zwraca wiersze z tabeli [ProductSuppliers], filtrując wyłącznie z zadanymi wartościami, posortowane wg podanej kolejności.
    ''' </summary>
    ''' <param name="strOrderBy">Kolejność sortowania danych (fragment konstrukcji ORDER BY w przeważającej mierze SQL)</param>
    ''' <param name="aspParams">Lista parametrów filtrowania danych. Objaśnienie: każdy parametr to obiekt typu SqlClient.SqlParameter, który zawiera nazwę komórki tabelarycznej i filtrowaną wartość. Parametry są łączone operatorem "AND", a nazwy komórek tabelarycznych muszą być poprzedzone znakiem "@".</param>
    ''' <returns>
    ''' Zwraca Zwraca wypełniony wierszami obiekt <c cref="clsDsProductSuppliers">Typowany zbiór danych będący po części reprezentacją bazy danych.</c>.
    ''' </returns>
    ''' <exception cref="System.ApplicationException">Gdy wystąpi błąd operacji bazodanowej lub podany parametr nie wskazuje na istniejącą komórkę tabelaryczną.</exception>
    ''' <remarks>Dostępność: Server w oparciu o ADO .Net.</remarks>
    '''--------------------------------------------------------------------------------
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsProductSuppliers
        ' Dataset counterpart of GetDataTableSort: exact-value filter first, then the validated
        ' ORDER BY.
        Using objPerf As New TraceObject
            Dim dsData As clsDsProductSuppliers
            Try
                'Sprawdzenie i przygotowanie filtrów

                Dim aspParam As SqlClient.SqlParameter
                Dim aspParamList As New Generic.List(Of String)
                Dim strSelectCmd As String

                strSelectCmd = "SELECT [ProductSuppliersID], [fldProductCode], [fldSupplierCode], [ProductSuppliersOrder], [ProductSuppliersCode], [ProductSuppliersIsActive] " & _
                               "FROM [ProductSuppliers]"


                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException(String.Concat("Parameter name missing leading '@'. Parameter: ", aspParam.ParameterName))
                    End If

                    aspParamList.Add(String.Format("[{0}] = {1}", aspParam.ParameterName.Trim("@"c), aspParam.ParameterName))
                Next
                If (aspParamList.Count > 0) Then
                    strSelectCmd = String.Concat(strSelectCmd, " WHERE ", Join(aspParamList.ToArray, " AND "))
                End If

                ' The sort check runs after the filter is built and before the connection opens,
                ' so a bad sort string costs no round trip.
                If Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, "^\s*[\w\.\[\]]+(\s+(ASC|DESC))?(\s*,\s*[\w\.\[\]]+(\s+(ASC|DESC))?)*\s*$", Text.RegularExpressions.RegexOptions.IgnoreCase) Then
                    Throw New ApplicationException(String.Concat("Invalid sort order: ", strOrderBy))
                End If
                strSelectCmd = strSelectCmd + " ORDER BY " + strOrderBy

                Using objConn As New SqlClient.SqlConnection(g_strConnectionString)
                    objConn.Open()
                    Using objCmd As New SqlClient.SqlCommand(strSelectCmd, objConn)
                        objCmd.CommandTimeout = 60
                        objCmd.Parameters.AddRange(aspParams)
                        Using objAdapter As New SqlClient.SqlDataAdapter(objCmd)

                            dsData = New clsDsProductSuppliers
                            objAdapter.Fill(dsData, "ProductSuppliers")

                        End Using
                    End Using
                    objConn.Close()
                End Using

            Catch exThreadAbort As Threading.ThreadAbortException
                objPerf.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                objPerf.Exception(ex)
                Throw New ApplicationException(String.Concat("clsDbProductSuppliers.GetDataSet: Error retrieving data from table ""ProductSuppliers"": ", ex.Message), ex)
            End Try
            Return dsData
        End Using
    End Function

    '''--------------------------------------------------------------------------------
    ''' <summary>
    ''' Pobiera i zwraca wiersze z tabeli [ProductSuppliers], filtrując, w przypadku tekstu, wg wzorca (znf. LIKE).
    ''' </summary>
    ''' <param name="aspParams">Lista parametrów filtrowania danych. Objaśnienie: każdy parametr to obiekt typu SqlClient.SqlParameter, który zawiera nazwę komórki tabelarycznej i filtrowaną wartość. Parametry są łączone operatorem "AND", a nazwy komórek tabelarycznych muszą być poprzedzone znakiem "@".</param>
    ''' <returns>
    ''' Zwraca Zwraca wypełniony wierszami obiekt <c cref="clsDsProductSuppliers">Typowany zbiór danych będący po części reprezentacją bazy danych.</c>.
    ''' </returns>
    ''' <exception cref="System.ApplicationException">Gdy wystąpi błąd operacji bazodanowej lub podany parametr nie wskazuje na istniejącą komórkę tabelaryczną.</exception>
    ''' <remarks>Dostępność: Server w oparciu o ADO .Net.</remarks>
    '''--------------------------------------------------------------------------------
    Friend Shared Function GetDataSetLike(ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsProductSuppliers
        ' Dataset counterpart of GetDataTableLike: strings are matched with LIKE, everything else
        ' with "=".
        Using objPerf As New TraceObject
            Dim dsData As clsDsProductSuppliers
            Try
                'Sprawdzenie i przygotowanie filtrów

                Dim aspParam As SqlClient.SqlParameter
                Dim aspParamList As New Generic.List(Of String)
                Dim strSelectCmd As String

                strSelectCmd = "SELECT [ProductSuppliersID], [fldProductCode], [fldSupplierCode], [ProductSuppliersOrder], [ProductSuppliersCode], [ProductSuppliersIsActive] " & _
                               "FROM [ProductSuppliers]"


                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException(String.Concat("Parameter name missing leading '@'. Parameter: ", aspParam.ParameterName))
                    End If
                    ' A Nothing value is not a String, so it falls to "="; only a real String
                    ' value switches the condition to LIKE.
                    If TypeOf aspParam.Value Is String Then
                        aspParamList.Add(String.Format("[{0}] LIKE {1}", aspParam.ParameterName.Trim("@"c), aspParam.ParameterName))
                    Else
                        aspParamList.Add(String.Format("[{0}] = {1}", aspParam.ParameterName.Trim("@"c), aspParam.ParameterName))
                    End If
                Next
                If (aspParamList.Count > 0) Then
                    strSelectCmd = String.Concat(strSelectCmd, " WHERE ", Join(aspParamList.ToArray, " AND "))
                End If

                Using objConn As New SqlClient.SqlConnection(g_strConnectionString)
                    objConn.Open()
                    Using objCmd As New SqlClient.SqlCommand(strSelectCmd, objConn)
                        objCmd.CommandTimeout = 60
                        objCmd.Parameters.AddRange(aspParams)
                        Using objAdapter As New SqlClient.SqlDataAdapter(objCmd)

                            dsData = New clsDsProductSuppliers
                            objAdapter.Fill(dsData, "ProductSuppliers")

                        End Using
                    End Using
                    objConn.Close()
                End Using

            Catch exThreadAbort As Threading.ThreadAbortException
                objPerf.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                objPerf.Exception(ex)
                Throw New ApplicationException(String.Concat("clsDbProductSuppliers.GetDataSet: Error retrieving data from table ""ProductSuppliers"": ", ex.Message), ex)
            End Try
            Return dsData
        End Using
    End Function

    '''--------------------------------------------------------------------------------
    ''' <summary>
    ''' Pobiera i zwraca wiersze z tabeli [ProductSuppliers], filtrując, w przypadku tekstu, wg wzorca (znf. LIKE). Wiersze posortowane wg podanej kolejności.
    ''' </summary>
    ''' <param name="strOrderBy">Kolejność sortowania danych (fragment konstrukcji ORDER BY w przeważającej mierze SQL)</param>
    ''' <param name="aspParams">Lista parametrów filtrowania danych. Objaśnienie: każdy parametr to obiekt typu SqlClient.SqlParameter, który zawiera nazwę komórki tabelarycznej i filtrowaną wartość. Parametry są łączone operatorem "AND", a nazwy komórek tabelarycznych muszą być poprzedzone znakiem "@".</param>
    ''' <returns>
    ''' Zwraca Zwraca wypełniony wierszami obiekt <c cref="clsDsProductSuppliers">Typowany zbiór danych będący po części reprezentacją bazy danych.</c>.
    ''' </returns>
    ''' <exception cref="System.ApplicationException">Gdy wystąpi błąd operacji bazodanowej lub podany parametr nie wskazuje na istniejącą komórkę tabelaryczną.</exception>
    ''' <remarks>Dostępność: Server w oparciu o ADO .Net.</remarks>
    '''--------------------------------------------------------------------------------
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsProductSuppliers
        ' Dataset counterpart of GetDataTableLikeSort: LIKE for strings, "=" for other values,
        ' then the validated ORDER BY.
        Using objPerf As New TraceObject
            Dim dsData As clsDsProductSuppliers
            Try
                'Sprawdzenie i przygotowanie filtrów

                Dim aspParam As SqlClient.SqlParameter
                Dim aspParamList As New Generic.List(Of String)
                Dim strSelectCmd As String

                strSelectCmd = "SELECT [ProductSuppliersID], [fldProductCode], [fldSupplierCode], [ProductSuppliersOrder], [ProductSuppliersCode], [ProductSuppliersIsActive] " & _
                               "FROM [ProductSuppliers]"


                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException(String.Concat("Parameter name missing leading '@'. Parameter: ", aspParam.ParameterName))
                    End If
                    If TypeOf aspParam.Value Is String Then
                        aspParamList.Add(String.Format("[{0}] LIKE {1}", aspParam.ParameterName.Trim("@"c), aspParam.ParameterName))
                    Else
                        aspParamList.Add(String.Format("[{0}] = {1}", aspParam.ParameterName.Trim("@"c), aspParam.ParameterName))
                    End If
                Next
                If (aspParamList.Count > 0) Then
                    strSelectCmd = String.Concat(strSelectCmd, " WHERE ", Join(aspParamList.ToArray, " AND "))
                End If

                If Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, "^\s*[\w\.\[\]]+(\s+(ASC|DESC))?(\s*,\s*[\w\.\[\]]+(\s+(ASC|DESC))?)*\s*$", Text.RegularExpressions.RegexOptions.IgnoreCase) Then
                    Throw New ApplicationException(String.Concat("Invalid sort order: ", strOrderBy))
                End If
                ' Added last so that ORDER BY follows the WHERE clause.
                strSelectCmd = strSelectCmd + " ORDER BY " + strOrderBy

                Using objConn As New SqlClient.SqlConnection(g_strConnectionString)
                    objConn.Open()
                    Using objCmd As New SqlClient.SqlCommand(strSelectCmd, objConn)
                        objCmd.CommandTimeout = 60
                        objCmd.Parameters.AddRange(aspParams)
                        Using objAdapter As New SqlClient.SqlDataAdapter(objCmd)

                            dsData = New clsDsProductSuppliers
                            objAdapter.Fill(dsData, "ProductSuppliers")

                        End Using
                    End Using
                    objConn.Close()
                End Using

            Catch exThreadAbort As Threading.ThreadAbortException
                objPerf.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                objPerf.Exception(ex)
                Throw New ApplicationException(String.Concat("clsDbProductSuppliers.GetDataSet: Error retrieving data from table ""ProductSuppliers"": ", ex.Message), ex)
            End Try
            Return dsData
        End Using
    End Function

    '''--------------------------------------------------------------------------------
    ''' <summary>
    ''' Pobiera i zwraca wiersz z tabeli [ProductSuppliers], identyfikowany przez kolumnę/e klucza głównego.
    ''' </summary>
    ''' <param name="guidProductSuppliersID">[ProductSuppliersID] kolumna klucza głównego.</param>
    ''' <returns>
    ''' Zwraca Zwraca wypełniony wierszami obiekt <c cref="clsDsProductSuppliers">Typowany zbiór danych będący po części reprezentacją bazy danych.</c>.
    ''' </returns>
    ''' <exception cref="System.ApplicationException">Gdy wystąpi błąd operacji bazodanowej.</exception>
    ''' <remarks>Dostępność: Server w oparciu o ADO .Net.</remarks>
    '''--------------------------------------------------------------------------------
    Friend Shared Function GetDataSet(ByVal guidProductSuppliersID As System.Guid) As clsDsProductSuppliers
        ' Dataset counterpart of GetDataTable(Guid). The dataset's table is empty when the key
        ' matches no row.
        Using objPerf As New TraceObject
            Dim dsData As clsDsProductSuppliers
            Try


                Const strSelectCmd As String = "SELECT [ProductSuppliersID], [fldProductCode], [fldSupplierCode], [ProductSuppliersOrder], [ProductSuppliersCode], [ProductSuppliersIsActive] " & _
                                               "FROM [ProductSuppliers] " & _
                                               "WHERE [ProductSuppliersID] = @ProductSuppliersID"

                Using objConn As New SqlClient.SqlConnection(g_strConnectionString)
                    objConn.Open()
                    Using objCmd As New SqlClient.SqlCommand(strSelectCmd, objConn)
                        objCmd.CommandTimeout = 60
                        ' The Guid is sent as a uniqueidentifier parameter, so the key never
                        ' appears in the command text.
                        objCmd.Parameters.AddWithValue("@ProductSuppliersID", guidProductSuppliersID)
                        Using objAdapter As New SqlClient.SqlDataAdapter(objCmd)

                            dsData = New clsDsProductSuppliers
                            ' Same table mapping as the other dataset methods, so the row lands in
                            ' the typed "ProductSuppliers" table.
                            objAdapter.Fill(dsData, "ProductSuppliers")

                        End Using
                    End Using
                    objConn.Close()
                End Using

            Catch exThreadAbort As Threading.ThreadAbortException
                objPerf.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                objPerf.Exception(ex)
                Throw New ApplicationException(String.Concat("clsDbProductSuppliers.GetDataSet: Error retrieving data from table ""ProductSuppliers"": ", ex.Message), ex)
            End Try
            Return dsData
        End Using
    End Function

#End Region

End Class
