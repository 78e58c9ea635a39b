' Reads rows of the Customer table into a new clsDtCustomer table or clsDsCustomer set, and each
' method opens and closes its own connection from g_strConnectionString. Every query selects the
' same 19 columns, so a column change has to be made in all twelve SELECT strings. Filters come
' from two sources: a customer id bound as @fldCustomerID, or SqlParameter objects whose names,
' minus the '@', become bracketed column names joined with AND. The Sort variants add an ORDER BY
' clause, and (SELECT NULL) takes its place when no sort text is given. Every method traces
' through TraceObject, rethrows ThreadAbortException unchanged, and wraps any other failure in an
' ApplicationException.
Option Strict On
Option Explicit On

Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbCustomer

#Region "GetDataTable Methods"

   ''' <summary>
   ''' Returns the customers that match every supplied parameter, with string values compared by
   ''' LIKE and all other values compared by equality. With no parameters the query has no WHERE
   ''' clause and returns every row.
   ''' </summary>
   Friend Shared Function GetDataTableLike(ByVal ParamArray aspParams() As SqlParameter) As clsDtCustomer

      ' The trace object encloses the whole body, so both the query and the exception handlers
      ' below report through it before the method returns or throws.
      Using clsTrace As New modPerformance.TraceObject()
         Try
            Dim strSQL As String
            Dim astrWheres As New List(Of String)

            strSQL = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], " & _
            "[fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], " & _
            "[fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints], " & _
            "[IsPosCustomer], [PosDiscountTypeID], [PosDiscountReasonID] FROM [Customer]"

            ' Each parameter produces exactly one condition, so its name must be a real column of
            ' Customer written with a leading '@'.
            For Each sp As SqlParameter In aspParams
               ' This check runs inside the Try block, so the caller receives it wrapped by the
               ' general handler below, with the extra message prefix.
               If Not sp.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
               ' LIKE does not add wildcards of its own, so the caller puts them in the value: a
               ' value of "Smi%" on @fldCustomerName matches "Smith" and "Smithers", and "Smith"
               ' without a wildcard matches only "Smith".
               If TypeOf sp.Value Is String Then
                  ' Trim with '@' strips that character from both ends, so "@fldCustomerName"
                  ' produces "[fldCustomerName] LIKE @fldCustomerName" and the parameter name
                  ' doubles as the column name.
                  astrWheres.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & sp.ParameterName)
               Else
                  ' Numbers, booleans, dates and DBNull.Value are not String, so they take the
                  ' equality branch.
                  astrWheres.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & "] = " & sp.ParameterName)
               End If
            Next

            ' Two parameters, such as @fldCustomerCity = "Perth%" and @fldCustomerActive = True,
            ' give " WHERE [fldCustomerCity] LIKE @fldCustomerCity AND [fldCustomerActive] =
            ' @fldCustomerActive".
            If astrWheres.Count > 0 Then strSQL &= " WHERE " & Join(astrWheres.ToArray(), " AND ")

            ' Each call uses a connection of its own, so the method shares no connection or
            ' transaction with its caller.
            Using cn As New SqlConnection(g_strConnectionString)
               cn.Open()
               Using cmd As New SqlCommand(strSQL, cn)
                  ' Allows the query 60 seconds, which is double ADO.NET's default of 30.
                  cmd.CommandTimeout = 60
                  ' The caller's own SqlParameter objects are attached here, and one SqlParameter
                  ' can belong to only one command's collection. Pass new instances on every call
                  ' rather than reusing objects from an earlier call.
                  cmd.Parameters.AddRange(aspParams)
                  Using da As New SqlDataAdapter(cmd)
                     ' Assigning to the function name sets the return value. A new table is
                     ' created on every call, so no rows carry over between calls.
                     GetDataTableLike = New clsDtCustomer
                     ' When no row matches, the returned table is empty rather than Nothing.
                     da.Fill(GetDataTableLike)
                  End Using
               End Using
               ' Closes the connection explicitly. The Using block still disposes it if Fill
               ' throws before this line is reached.
               cn.Close()
            End Using
         Catch tae As System.Threading.ThreadAbortException
            ' Kept apart from the general handler so that an aborting thread is logged and its
            ' original exception keeps propagating, without being wrapped as a data error.
            clsTrace.Exception(tae)
            Throw
         Catch ex As Exception
            clsTrace.Exception(ex)
            ' The original exception becomes InnerException, so the provider's error details and
            ' stack trace stay available under the added message.
            Throw New ApplicationException("clsDbCustomer.GetDataTable: Error retrieving data from table ""Customer"": " & ex.Message, ex)
         End Try
      End Using ' clsTrace

   End Function

   ''' <summary>
   ''' Works like GetDataTableLike and adds an ORDER BY built from strOrderBy. If strOrderBy is
   ''' Nothing or empty, the rows come back in no defined order.
   ''' </summary>
   Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDtCustomer

      Using clsTrace As New modPerformance.TraceObject()
         Try
            Dim strSQL As String
            Dim astrWheres As New List(Of String)

            strSQL = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], " & _
            "[fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], " & _
            "[fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints], " & _
            "[IsPosCustomer], [PosDiscountTypeID], [PosDiscountReasonID] FROM [Customer]"

            For Each sp As SqlParameter In aspParams
               If Not sp.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
               If TypeOf sp.Value Is String Then
                  astrWheres.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & sp.ParameterName)
               Else
                  astrWheres.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & "] = " & sp.ParameterName)
               End If
            Next

            ' The WHERE clause has to be appended before ORDER BY, because SQL requires that
            ' sequence.
            If astrWheres.Count > 0 Then strSQL &= " WHERE " & Join(astrWheres.ToArray(), " AND ")
            ' strOrderBy is appended as written after the WHERE clause, so it must be a valid
            ' ORDER BY list such as "[fldCustomerName] ASC".
            strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

            Using cn As New SqlConnection(g_strConnectionString)
               cn.Open()
               Using cmd As New SqlCommand(strSQL, cn)
                  cmd.CommandTimeout = 60
                  ' As in GetDataTableLike, every SqlParameter passed in must be a new instance
                  ' that belongs to no other command.
                  cmd.Parameters.AddRange(aspParams)
                  Using da As New SqlDataAdapter(cmd)
                     GetDataTableLikeSort = New clsDtCustomer
                     da.Fill(GetDataTableLikeSort)
                  End Using
               End Using
               cn.Close()
            End Using
         Catch tae As System.Threading.ThreadAbortException
            clsTrace.Exception(tae)
            Throw
         Catch ex As Exception
            clsTrace.Exception(ex)
            Throw New ApplicationException("clsDbCustomer.GetDataTable: Error retrieving data from table ""Customer"": " & ex.Message, ex)
         End Try
      End Using ' clsTrace

   End Function

   ''' <summary>
   ''' Returns the customers whose fldCustomerID equals the given id. The result is an empty table
   ''' when no row has that id.
   ''' </summary>
   Friend Shared Function GetDataTable(ByVal lngfldCustomerID As Long) As clsDtCustomer

      Using clsTrace As New modPerformance.TraceObject()
         Try
            Dim strSQL As String

            strSQL = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], " & _
            "[fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], " & _
            "[fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints], " & _
            "[IsPosCustomer], [PosDiscountTypeID], [PosDiscountReasonID] " & _
            "FROM [Customer] WHERE [fldCustomerID] = @fldCustomerID"

            Using cn As New SqlConnection(g_strConnectionString)
               cn.Open()
               Using cmd As New SqlCommand(strSQL, cn)
                  cmd.CommandTimeout = 60
                  ' AddWithValue infers the parameter type from the Long argument, which maps to
                  ' SQL bigint.
                  cmd.Parameters.AddWithValue("@fldCustomerID", lngfldCustomerID)
                  Using da As New SqlDataAdapter(cmd)
                     ' A new table is filled on each call, so earlier results are never merged in.
                     GetDataTable = New clsDtCustomer
                     da.Fill(GetDataTable)
                  End Using
               End Using
               cn.Close()
            End Using
         Catch tae As System.Threading.ThreadAbortException
            clsTrace.Exception(tae)
            Throw
         Catch ex As Exception
            clsTrace.Exception(ex)
            Throw New ApplicationException("clsDbCustomer.GetDataTable: Error retrieving data from table ""Customer"": " & ex.Message, ex)
         End Try
      End Using ' clsTrace

   End Function

   ''' <summary>
   ''' Same lookup by id as GetDataTable, with the result ordered by strOrderBy. Put the id second,
   ''' after the sort text.
   ''' </summary>
   Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal lngfldCustomerID As Long) As clsDtCustomer

      Using clsTrace As New modPerformance.TraceObject()
         Try
            Dim strSQL As String

            ' ORDER BY (SELECT NULL) is valid SQL Server syntax that imposes no order, which keeps
            ' the statement well formed when strOrderBy is Nothing or empty.
            strSQL = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], " & _
            "[fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], " & _
            "[fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints], " & _
            "[IsPosCustomer], [PosDiscountTypeID], [PosDiscountReasonID] " & _
            "FROM [Customer] WHERE [fldCustomerID] = @fldCustomerID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

            Using cn As New SqlConnection(g_strConnectionString)
               cn.Open()
               Using cmd As New SqlCommand(strSQL, cn)
                  cmd.CommandTimeout = 60
                  ' The id is always bound as a parameter. Only strOrderBy is inserted into the
                  ' SQL text.
                  cmd.Parameters.AddWithValue("@fldCustomerID", lngfldCustomerID)
                  Using da As New SqlDataAdapter(cmd)
                     GetDataTableSort = New clsDtCustomer
                     da.Fill(GetDataTableSort)
                  End Using
               End Using
               cn.Close()
            End Using
         Catch tae As System.Threading.ThreadAbortException
            clsTrace.Exception(tae)
            Throw
         Catch ex As Exception
            clsTrace.Exception(ex)
            Throw New ApplicationException("clsDbCustomer.GetDataTable: Error retrieving data from table ""Customer"": " & ex.Message, ex)
         End Try
      End Using ' clsTrace

   End Function

#End Region

#Region "GetDataSet Methods"

   ''' <summary>
   ''' Loads every row of Customer with no filter and no ORDER BY. A call with no arguments binds to
   ''' this overload rather than the ParamArray one.
   ''' </summary>
   Friend Shared Function GetDataSet() As clsDsCustomer

      Using clsTrace As New modPerformance.TraceObject()
         Try
            Dim strSQL As String

            strSQL = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], " & _
            "[fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], " & _
            "[fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints], " & _
            "[IsPosCustomer], [PosDiscountTypeID], [PosDiscountReasonID] FROM [Customer]"

            Using cn As New SqlConnection(g_strConnectionString)
               cn.Open()
               Using cmd As New SqlCommand(strSQL, cn)
                  cmd.CommandTimeout = 60
                  Using da As New SqlDataAdapter(cmd)
                     GetDataSet = New clsDsCustomer
                     ' Fill(DataSet, "Customer") places the rows in the set's table named
                     ' Customer. The adapter creates that table if the set has none by that name.
                     da.Fill(GetDataSet, "Customer")
                  End Using
               End Using
               cn.Close()
            End Using
         Catch tae As System.Threading.ThreadAbortException
            clsTrace.Exception(tae)
            Throw
         Catch ex As Exception
            clsTrace.Exception(ex)
            Throw New ApplicationException("clsDbCustomer.GetDataSet: Error retrieving data from table ""Customer"": " & ex.Message, ex)
         End Try
      End Using ' clsTrace

   End Function

   ''' <summary>
   ''' Loads every row of Customer, ordered by strOrderBy. If strOrderBy is Nothing or empty, the
   ''' ORDER BY (SELECT NULL) form leaves the order undefined.
   ''' </summary>
   Friend Shared Function GetDataSetSort(ByVal strOrderBy As String) As clsDsCustomer

      Using clsTrace As New modPerformance.TraceObject()
         Try
            Dim strSQL As String

            ' The sort text follows FROM directly because this overload has no filter.
            strSQL = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], " & _
            "[fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], " & _
            "[fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints], " & _
            "[IsPosCustomer], [PosDiscountTypeID], [PosDiscountReasonID] FROM [Customer] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

            Using cn As New SqlConnection(g_strConnectionString)
               cn.Open()
               Using cmd As New SqlCommand(strSQL, cn)
                  cmd.CommandTimeout = 60
                  Using da As New SqlDataAdapter(cmd)
                     GetDataSetSort = New clsDsCustomer
                     da.Fill(GetDataSetSort, "Customer")
                  End Using
               End Using
               cn.Close()
            End Using
         Catch tae As System.Threading.ThreadAbortException
            clsTrace.Exception(tae)
            Throw
         Catch ex As Exception
            clsTrace.Exception(ex)
            Throw New ApplicationException("clsDbCustomer.GetDataSet: Error retrieving data from table ""Customer"": " & ex.Message, ex)
         End Try
      End Using ' clsTrace

   End Function

   ''' <summary>
   ''' Filters by exact equality on every parameter, including string values. Use GetDataSetLike
   ''' when a string value carries wildcards.
   ''' </summary>
   Friend Shared Function GetDataSet(ByVal ParamArray aspParams() As SqlParameter) As clsDsCustomer

      Using clsTrace As New modPerformance.TraceObject()
         Try
            Dim strSQL As String
            Dim astrWheres As New List(Of String)

            strSQL = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], " & _
            "[fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], " & _
            "[fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints], " & _
            "[IsPosCustomer], [PosDiscountTypeID], [PosDiscountReasonID] FROM [Customer]"

            For Each sp As SqlParameter In aspParams
               ' Same leading-'@' rule as the LIKE variants, and a failure here is also wrapped by
               ' the general handler.
               If Not sp.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
               ' Every condition uses "=", so a string value "Smi%" matches only a column that
               ' holds exactly "Smi%".
               astrWheres.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & "] = " & sp.ParameterName)
            Next

            ' An empty ParamArray leaves out the WHERE clause, so the method returns all rows, as
            ' GetDataSet() does.
            If astrWheres.Count > 0 Then strSQL &= " WHERE " & Join(astrWheres.ToArray(), " AND ")

            Using cn As New SqlConnection(g_strConnectionString)
               cn.Open()
               Using cmd As New SqlCommand(strSQL, cn)
                  cmd.CommandTimeout = 60
                  ' The parameters are added under the names used in the WHERE text, which is why
                  ' each name must keep its '@'.
                  cmd.Parameters.AddRange(aspParams)
                  Using da As New SqlDataAdapter(cmd)
                     GetDataSet = New clsDsCustomer
                     ' All DataSet methods fill the same table name, so their results can be used
                     ' in the same way.
                     da.Fill(GetDataSet, "Customer")
                  End Using
               End Using
               cn.Close()
            End Using
         Catch tae As System.Threading.ThreadAbortException
            clsTrace.Exception(tae)
            Throw
         Catch ex As Exception
            clsTrace.Exception(ex)
            Throw New ApplicationException("clsDbCustomer.GetDataSet: Error retrieving data from table ""Customer"": " & ex.Message, ex)
         End Try
      End Using ' clsTrace

   End Function

   ''' <summary>
   ''' Same exact-match filter as GetDataSet(ParamArray), with strOrderBy added. Put the sort text
   ''' first and the parameters after it.
   ''' </summary>
   Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDsCustomer

      Using clsTrace As New modPerformance.TraceObject()
         Try
            Dim strSQL As String
            Dim astrWheres As New List(Of String)

            strSQL = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], " & _
            "[fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], " & _
            "[fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints], " & _
            "[IsPosCustomer], [PosDiscountTypeID], [PosDiscountReasonID] FROM [Customer]"

            For Each sp As SqlParameter In aspParams
               If Not sp.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
               astrWheres.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & "] = " & sp.ParameterName)
            Next

            ' For example, @fldCustomerID = 5 with a sort text of "[fldCustomerName]" produces
            ' "... WHERE [fldCustomerID] = @fldCustomerID ORDER BY [fldCustomerName]".
            If astrWheres.Count > 0 Then strSQL &= " WHERE " & Join(astrWheres.ToArray(), " AND ")
            ' Empty or Nothing sort text becomes (SELECT NULL), the same fallback every Sort
            ' method uses.
            strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

            Using cn As New SqlConnection(g_strConnectionString)
               cn.Open()
               Using cmd As New SqlCommand(strSQL, cn)
                  cmd.CommandTimeout = 60
                  ' The same ownership rule applies: each SqlParameter may be attached to only one
                  ' command.
                  cmd.Parameters.AddRange(aspParams)
                  Using da As New SqlDataAdapter(cmd)
                     GetDataSetSort = New clsDsCustomer
                     da.Fill(GetDataSetSort, "Customer")
                  End Using
               End Using
               cn.Close()
            End Using
         Catch tae As System.Threading.ThreadAbortException
            clsTrace.Exception(tae)
            Throw
         Catch ex As Exception
            clsTrace.Exception(ex)
            Throw New ApplicationException("clsDbCustomer.GetDataSet: Error retrieving data from table ""Customer"": " & ex.Message, ex)
         End Try
      End Using ' clsTrace

   End Function

   ''' <summary>
   ''' The DataSet counterpart of GetDataTableLike. String values are compared by LIKE and all other
   ''' values by equality, and the rows go to the table named Customer.
   ''' </summary>
   Friend Shared Function GetDataSetLike(ByVal ParamArray aspParams() As SqlParameter) As clsDsCustomer

      Using clsTrace As New modPerformance.TraceObject()
         Try
            Dim strSQL As String
            Dim astrWheres As New List(Of String)

            strSQL = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], " & _
            "[fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], " & _
            "[fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints], " & _
            "[IsPosCustomer], [PosDiscountTypeID], [PosDiscountReasonID] FROM [Customer]"

            For Each sp As SqlParameter In aspParams
               If Not sp.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
               ' The branch depends on the runtime type of Value, so a string stored in an Object
               ' still selects LIKE.
               If TypeOf sp.Value Is String Then
                  astrWheres.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & sp.ParameterName)
               Else
                  astrWheres.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & "] = " & sp.ParameterName)
               End If
            Next

            ' Conditions keep the order of the parameters and are all joined with AND, so there is
            ' no way to express OR here.
            If astrWheres.Count > 0 Then strSQL &= " WHERE " & Join(astrWheres.ToArray(), " AND ")

            Using cn As New SqlConnection(g_strConnectionString)
               cn.Open()
               Using cmd As New SqlCommand(strSQL, cn)
                  cmd.CommandTimeout = 60
                  ' Parameter names must be unique, because the same name appears once in the
                  ' WHERE text and once in the command's collection.
                  cmd.Parameters.AddRange(aspParams)
                  Using da As New SqlDataAdapter(cmd)
                     GetDataSetLike = New clsDsCustomer
                     da.Fill(GetDataSetLike, "Customer")
                  End Using
               End Using
               cn.Close()
            End Using
         Catch tae As System.Threading.ThreadAbortException
            clsTrace.Exception(tae)
            Throw
         Catch ex As Exception
            clsTrace.Exception(ex)
            Throw New ApplicationException("clsDbCustomer.GetDataSet: Error retrieving data from table ""Customer"": " & ex.Message, ex)
         End Try
      End Using ' clsTrace

   End Function

   ''' <summary>
   ''' Combines the LIKE filter with strOrderBy. With no parameters it returns every row in the
   ''' requested order.
   ''' </summary>
   Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDsCustomer

      Using clsTrace As New modPerformance.TraceObject()
         Try
            Dim strSQL As String
            Dim astrWheres As New List(Of String)

            strSQL = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], " & _
            "[fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], " & _
            "[fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints], " & _
            "[IsPosCustomer], [PosDiscountTypeID], [PosDiscountReasonID] FROM [Customer]"

            For Each sp As SqlParameter In aspParams
               If Not sp.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
               If TypeOf sp.Value Is String Then
                  astrWheres.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & sp.ParameterName)
               Else
                  astrWheres.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & "] = " & sp.ParameterName)
               End If
            Next

            ' ORDER BY is added after this line, whether or not a WHERE clause was produced.
            If astrWheres.Count > 0 Then strSQL &= " WHERE " & Join(astrWheres.ToArray(), " AND ")
            strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

            Using cn As New SqlConnection(g_strConnectionString)
               cn.Open()
               Using cmd As New SqlCommand(strSQL, cn)
                  cmd.CommandTimeout = 60
                  ' The parameters go to the command only after the SQL text is complete. Their
                  ' names must match those written into the WHERE conditions.
                  cmd.Parameters.AddRange(aspParams)
                  Using da As New SqlDataAdapter(cmd)
                     GetDataSetLikeSort = New clsDsCustomer
                     da.Fill(GetDataSetLikeSort, "Customer")
                  End Using
               End Using
               cn.Close()
            End Using
         Catch tae As System.Threading.ThreadAbortException
            clsTrace.Exception(tae)
            Throw
         Catch ex As Exception
            clsTrace.Exception(ex)
            Throw New ApplicationException("clsDbCustomer.GetDataSet: Error retrieving data from table ""Customer"": " & ex.Message, ex)
         End Try
      End Using ' clsTrace

   End Function

   ''' <summary>
   ''' Returns the customers whose fldCustomerID equals the given id, in the table named Customer of
   ''' a new clsDsCustomer. The table is empty when no row has that id.
   ''' </summary>
   Friend Shared Function GetDataSet(ByVal lngfldCustomerID As Long) As clsDsCustomer

      Using clsTrace As New modPerformance.TraceObject()
         Try
            Dim strSQL As String

            strSQL = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], " & _
            "[fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], " & _
            "[fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints], " & _
            "[IsPosCustomer], [PosDiscountTypeID], [PosDiscountReasonID] " & _
            "FROM [Customer] WHERE [fldCustomerID] = @fldCustomerID"

            Using cn As New SqlConnection(g_strConnectionString)
               cn.Open()
               Using cmd As New SqlCommand(strSQL, cn)
                  cmd.CommandTimeout = 60
                  ' The Long id is bound as bigint through AddWithValue, so no value is written
                  ' into the SQL text.
                  cmd.Parameters.AddWithValue("@fldCustomerID", lngfldCustomerID)
                  Using da As New SqlDataAdapter(cmd)
                     GetDataSet = New clsDsCustomer
                     da.Fill(GetDataSet, "Customer")
                  End Using
               End Using
               cn.Close()
            End Using
         Catch tae As System.Threading.ThreadAbortException
            clsTrace.Exception(tae)
            Throw
         Catch ex As Exception
            clsTrace.Exception(ex)
            Throw New ApplicationException("clsDbCustomer.GetDataSet: Error retrieving data from table ""Customer"": " & ex.Message, ex)
         End Try
      End Using ' clsTrace

   End Function

   ''' <summary>
   ''' Same lookup by id as GetDataSet(Long), with the rows ordered by strOrderBy or left unordered
   ''' when that text is empty.
   ''' </summary>
   Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal lngfldCustomerID As Long) As clsDsCustomer

      Using clsTrace As New modPerformance.TraceObject()
         Try
            Dim strSQL As String

            ' The WHERE clause comes before the ORDER BY text, so strOrderBy must contain only the
            ' sort list and no further clauses.
            strSQL = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], " & _
            "[fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], " & _
            "[fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints], " & _
            "[IsPosCustomer], [PosDiscountTypeID], [PosDiscountReasonID] " & _
            "FROM [Customer] WHERE [fldCustomerID] = @fldCustomerID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

            Using cn As New SqlConnection(g_strConnectionString)
               cn.Open()
               Using cmd As New SqlCommand(strSQL, cn)
                  cmd.CommandTimeout = 60
                  cmd.Parameters.AddWithValue("@fldCustomerID", lngfldCustomerID)
                  Using da As New SqlDataAdapter(cmd)
                     GetDataSetSort = New clsDsCustomer
                     ' The set is created inside the Using block, and the method returns it only
                     ' after Fill completes.
                     da.Fill(GetDataSetSort, "Customer")
                  End Using
               End Using
               cn.Close()
            End Using
         Catch tae As System.Threading.ThreadAbortException
            clsTrace.Exception(tae)
            Throw
         Catch ex As Exception
            clsTrace.Exception(ex)
            Throw New ApplicationException("clsDbCustomer.GetDataSet: Error retrieving data from table ""Customer"": " & ex.Message, ex)
         End Try
      End Using ' clsTrace

   End Function

#End Region

End Class
