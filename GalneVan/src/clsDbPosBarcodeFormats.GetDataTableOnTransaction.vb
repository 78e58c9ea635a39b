' Reads rows of the PosBarcodeFormats table (columns ID, PrefixMatch and DataFormat) into either a
' typed table, clsDtPosBarcodeFormats, or a typed data set, clsDsPosBarcodeFormats. Each function
' builds one SELECT string and runs it through a SqlDataAdapter on the caller's connection and
' transaction, with a 60-second timeout. The string may get a WHERE clause built from the names of
' the SqlParameters passed in, or from a single ID. It may also get an ORDER BY clause from caller
' text. The Like variants test string-valued parameters with LIKE instead of "=". Calls share no
' state, and each failure except a thread abort is passed to a TraceObject and rethrown as an
' ApplicationException that wraps the original.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosBarcodeFormats

   ''' <summary>
   ''' Returns every row of the table in the order given by strOrderBy, with no filter, into a new
   ''' typed table. The connection and transaction are used as given and are neither opened nor
   ''' committed here. When stTransaction is set, it must belong to scConnection. When the
   ''' connection has an open local transaction, SqlCommand refuses to run without it.
   ''' </summary>
   Friend Shared Function GetDataTableSort( _
         ByVal strOrderBy As String, _
         ByVal scConnection As SqlClient.SqlConnection, _
         ByVal stTransaction As SqlClient.SqlTransaction) As clsDtPosBarcodeFormats

      ' The Using scope disposes op on every exit path, including the Return inside the inner
      ' Using blocks and any rethrow from the Catch clauses.
      Using op As TraceObject = New TraceObject()
         Dim strSQL As String

         Try
            ' strOrderBy is inserted as SQL text after ORDER BY, not as a parameter, so it must be
            ' a valid column list such as "[PrefixMatch], [ID] DESC".
            strSQL = "SELECT [ID], [PrefixMatch], [DataFormat] " & _
                     "FROM [PosBarcodeFormats] " & _
                     String.Format("ORDER BY {0}", If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy))

            ' The command is bound to the caller's transaction, so it sees that transaction's
            ' uncommitted changes and takes part in its locks.
            Using cmCommand As New SqlCommand(strSQL, scConnection, stTransaction)

               ' Sixty seconds, in place of SqlCommand's default of 30, before the server call is
               ' abandoned with a timeout error that the general Catch below wraps.
               cmCommand.CommandTimeout = 60

               Using daAdapter As SqlDataAdapter = New SqlDataAdapter(cmCommand)

                  Dim dt As New clsDtPosBarcodeFormats
                  ' Fill needs a DataTable, so the typed table derives from one. If the connection
                  ' is closed, the adapter opens it for the fetch and closes it again; an already
                  ' open connection stays open. No matching rows gives an empty table, not
                  ' Nothing.
                  daAdapter.Fill(dt)

                  Return dt

               End Using

            End Using

         Catch exThreadAbort As Threading.ThreadAbortException
            op.Exception(exThreadAbort)
            Throw

         Catch ex As Exception
            ' The caller gets an ApplicationException whose InnerException is the original
            ' failure, for example a SqlException for a bad ORDER BY text or a timeout.
            op.Exception(ex)
            Throw New ApplicationException(String.Format( _
               "clsDbPosBarcodeFormats.GetDataTable: Error retrieving data from table ""PosBarcodeFormats"": {0}", ex.Message), ex)

         End Try
      End Using
   End Function

   Friend Shared Function GetDataTable( _
         ByVal scConnection As SqlClient.SqlConnection, _
         ByVal stTransaction As SqlClient.SqlTransaction, _
         ByVal ParamArray aspParams As SqlParameter()) As clsDtPosBarcodeFormats

      Using op As TraceObject = New TraceObject()
         Dim strSQL As String

         Try
            Dim aspr As SqlParameter
            Dim aList As New List(Of String)

            strSQL = "SELECT [ID], [PrefixMatch], [DataFormat] " & _
                     "FROM [PosBarcodeFormats]"

            ' The parameter name doubles as the column name, so each name must be "@" followed by
            ' an existing column of the table, and the same name should not appear twice.
            For Each aspr In aspParams
               ' A name without "@" could not serve as a SQL variable in the generated text, so
               ' the call is refused before any SQL is sent. The exception is thrown inside the
               ' Try, so the caller gets it wrapped a second time by the general Catch.
               If Not aspr.ParameterName.StartsWith("@") Then
                  Throw New ApplicationException(String.Format("Parameter name missing leading '@'. Parameter: {0}", aspr.ParameterName))
               End If

               ' Trim removes "@" from both ends of the name, so "@PrefixMatch" becomes the
               ' bracketed column [PrefixMatch] while the value stays a bound parameter.
               aList.Add(String.Format("[{0}] = {1}", aspr.ParameterName.Trim(New Char() {"@"c}), aspr.ParameterName))
            Next

            ' Skipping the clause when the list is empty keeps the SQL valid, since a bare "WHERE"
            ' would be a syntax error.
            If aList.Count > 0 Then
               strSQL &= " WHERE " & Join(aList.ToArray, " AND ")
            End If

            Using cmCommand As New SqlCommand(strSQL, scConnection, stTransaction)

               cmCommand.CommandTimeout = 60

               ' The same SqlParameter objects that named the columns now supply the values, so
               ' the names in the SQL text and in the collection always match. A SqlParameter can
               ' sit in only one command's collection, so each call needs parameter objects that
               ' no other command holds.
               cmCommand.Parameters.AddRange(aspParams)

               Using daAdapter As SqlDataAdapter = New SqlDataAdapter(cmCommand)

                  Dim dt As New clsDtPosBarcodeFormats
                  daAdapter.Fill(dt)

                  Return dt

               End Using

            End Using

         Catch exThreadAbort As Threading.ThreadAbortException
            op.Exception(exThreadAbort)
            Throw

         Catch ex As Exception
            op.Exception(ex)
            Throw New ApplicationException(String.Format( _
               "clsDbPosBarcodeFormats.GetDataTable: Error retrieving data from table ""PosBarcodeFormats"": {0}", ex.Message), ex)

         End Try
      End Using
   End Function

   Friend Shared Function GetDataTableSort( _
         ByVal strOrderBy As String, _
         ByVal scConnection As SqlClient.SqlConnection, _
         ByVal stTransaction As SqlClient.SqlTransaction, _
         ByVal ParamArray aspParams As SqlParameter()) As clsDtPosBarcodeFormats

      Using op As TraceObject = New TraceObject()
         Dim strSQL As String

         Try
            Dim aspr As SqlParameter
            Dim aList As New List(Of String)

            strSQL = "SELECT [ID], [PrefixMatch], [DataFormat] " & _
                     "FROM [PosBarcodeFormats]"

            For Each aspr In aspParams
               If Not aspr.ParameterName.StartsWith("@") Then
                  Throw New ApplicationException(String.Format("Parameter name missing leading '@'. Parameter: {0}", aspr.ParameterName))
               End If

               aList.Add(String.Format("[{0}] = {1}", aspr.ParameterName.Trim(New Char() {"@"c}), aspr.ParameterName))
            Next

            If aList.Count > 0 Then
               strSQL &= " WHERE " & Join(aList.ToArray, " AND ")
            End If

            ' Appended only after the optional WHERE clause, because SQL requires ORDER BY to
            ' follow WHERE. The leading space separates it from the table name or from the last
            ' condition.
            strSQL &= String.Format(" ORDER BY {0}", If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy))

            Using cmCommand As New SqlCommand(strSQL, scConnection, stTransaction)

               cmCommand.CommandTimeout = 60

               cmCommand.Parameters.AddRange(aspParams)

               Using daAdapter As SqlDataAdapter = New SqlDataAdapter(cmCommand)

                  Dim dt As New clsDtPosBarcodeFormats
                  daAdapter.Fill(dt)

                  Return dt

               End Using

            End Using

         Catch exThreadAbort As Threading.ThreadAbortException
            op.Exception(exThreadAbort)
            Throw

         Catch ex As Exception
            op.Exception(ex)
            Throw New ApplicationException(String.Format( _
               "clsDbPosBarcodeFormats.GetDataTable: Error retrieving data from table ""PosBarcodeFormats"": {0}", ex.Message), ex)

         End Try
      End Using
   End Function

   ''' <summary>
   ''' Like the ParamArray GetDataTable, except that string values are matched with LIKE, so the
   ''' caller supplies any wildcards inside the value. For example, "49%" matches every PrefixMatch
   ''' starting with 49, while "49" with no wildcard behaves like equality.
   ''' </summary>
   Friend Shared Function GetDataTableLike( _
         ByVal scConnection As SqlClient.SqlConnection, _
         ByVal stTransaction As SqlClient.SqlTransaction, _
         ByVal ParamArray aspParams As SqlParameter()) As clsDtPosBarcodeFormats

      Using op As TraceObject = New TraceObject()
         Dim strSQL As String

         Try
            Dim aspr As SqlParameter
            Dim aList As New List(Of String)

            strSQL = "SELECT [ID], [PrefixMatch], [DataFormat] " & _
                     "FROM [PosBarcodeFormats]"

            For Each aspr In aspParams
               If Not aspr.ParameterName.StartsWith("@") Then
                  Throw New ApplicationException(String.Format("Parameter name missing leading '@'. Parameter: {0}", aspr.ParameterName))
               End If

               ' The choice is made from the runtime type of Value. An Integer or DBNull value, or
               ' a Value of Nothing, is not a String and takes the "=" branch.
               If TypeOf aspr.Value Is String Then
                  aList.Add(String.Format("[{0}] LIKE {1}", aspr.ParameterName.Trim(New Char() {"@"c}), aspr.ParameterName))
               Else
                  aList.Add(String.Format("[{0}] = {1}", aspr.ParameterName.Trim(New Char() {"@"c}), aspr.ParameterName))
               End If
            Next

            If aList.Count > 0 Then
               strSQL &= " WHERE " & Join(aList.ToArray, " AND ")
            End If

            Using cmCommand As New SqlCommand(strSQL, scConnection, stTransaction)

               cmCommand.CommandTimeout = 60

               cmCommand.Parameters.AddRange(aspParams)

               Using daAdapter As SqlDataAdapter = New SqlDataAdapter(cmCommand)

                  Dim dt As New clsDtPosBarcodeFormats
                  daAdapter.Fill(dt)

                  Return dt

               End Using

            End Using

         Catch exThreadAbort As Threading.ThreadAbortException
            op.Exception(exThreadAbort)
            Throw

         Catch ex As Exception
            op.Exception(ex)
            Throw New ApplicationException(String.Format( _
               "clsDbPosBarcodeFormats.GetDataTable: Error retrieving data from table ""PosBarcodeFormats"": {0}", ex.Message), ex)

         End Try
      End Using
   End Function

   Friend Shared Function GetDataTableLikeSort( _
         ByVal strOrderBy As String, _
         ByVal scConnection As SqlClient.SqlConnection, _
         ByVal stTransaction As SqlClient.SqlTransaction, _
         ByVal ParamArray aspParams As SqlParameter()) As clsDtPosBarcodeFormats

      Using op As TraceObject = New TraceObject()
         Dim strSQL As String

         Try
            Dim aspr As SqlParameter
            Dim aList As New List(Of String)

            strSQL = "SELECT [ID], [PrefixMatch], [DataFormat] " & _
                     "FROM [PosBarcodeFormats]"

            For Each aspr In aspParams
               If Not aspr.ParameterName.StartsWith("@") Then
                  Throw New ApplicationException(String.Format("Parameter name missing leading '@'. Parameter: {0}", aspr.ParameterName))
               End If

               ' The same String test as in GetDataTableLike, so a parameter whose Value is later
               ' changed to another type would switch between LIKE and "=".
               If TypeOf aspr.Value Is String Then
                  aList.Add(String.Format("[{0}] LIKE {1}", aspr.ParameterName.Trim(New Char() {"@"c}), aspr.ParameterName))
               Else
                  aList.Add(String.Format("[{0}] = {1}", aspr.ParameterName.Trim(New Char() {"@"c}), aspr.ParameterName))
               End If
            Next

            If aList.Count > 0 Then
               strSQL &= " WHERE " & Join(aList.ToArray, " AND ")
            End If

            ' The same fallback as in the other Sort functions: an empty strOrderBy still gives
            ' valid SQL with an unspecified row order.
            strSQL &= String.Format(" ORDER BY {0}", If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy))

            Using cmCommand As New SqlCommand(strSQL, scConnection, stTransaction)

               cmCommand.CommandTimeout = 60

               cmCommand.Parameters.AddRange(aspParams)

               Using daAdapter As SqlDataAdapter = New SqlDataAdapter(cmCommand)

                  Dim dt As New clsDtPosBarcodeFormats
                  daAdapter.Fill(dt)

                  Return dt

               End Using

            End Using

         Catch exThreadAbort As Threading.ThreadAbortException
            op.Exception(exThreadAbort)
            Throw

         Catch ex As Exception
            op.Exception(ex)
            Throw New ApplicationException(String.Format( _
               "clsDbPosBarcodeFormats.GetDataTable: Error retrieving data from table ""PosBarcodeFormats"": {0}", ex.Message), ex)

         End Try
      End Using
   End Function


   ''' <summary>
   ''' Fetches the rows whose ID equals intID into a typed table. If no row has that ID, the table
   ''' is empty.
   ''' </summary>
   Friend Shared Function GetDataTable( _
         ByVal scConnection As SqlClient.SqlConnection, _
         ByVal stTransaction As SqlClient.SqlTransaction, _
         ByVal intID As Integer) As clsDtPosBarcodeFormats

      Using op As TraceObject = New TraceObject()
         Dim strSQL As String

         Try
            strSQL = "SELECT [ID], [PrefixMatch], [DataFormat] " & _
                     "FROM [PosBarcodeFormats] " & _
                     "WHERE [ID] = @ID"

            Using cmCommand As New SqlCommand(strSQL, scConnection, stTransaction)

               cmCommand.CommandTimeout = 60

               ' AddWithValue infers the SQL type from the Integer argument, so @ID is sent as an
               ' int. The name must match the "@ID" in the SQL text above.
               cmCommand.Parameters.AddWithValue("@ID", intID)

               Using daAdapter As SqlDataAdapter = New SqlDataAdapter(cmCommand)

                  Dim dt As New clsDtPosBarcodeFormats
                  daAdapter.Fill(dt)

                  Return dt

               End Using

            End Using

         Catch exThreadAbort As Threading.ThreadAbortException
            op.Exception(exThreadAbort)
            Throw

         Catch ex As Exception
            op.Exception(ex)
            Throw New ApplicationException(String.Format( _
               "clsDbPosBarcodeFormats.GetDataTable: Error retrieving data from table ""PosBarcodeFormats"": {0}", ex.Message), ex)

         End Try
      End Using
   End Function

   Friend Shared Function GetDataTableSort( _
         ByVal strOrderBy As String, _
         ByVal scConnection As SqlClient.SqlConnection, _
         ByVal stTransaction As SqlClient.SqlTransaction, _
         ByVal intID As Integer) As clsDtPosBarcodeFormats

      Using op As TraceObject = New TraceObject()
         Dim strSQL As String

         Try
            ' Here the ORDER BY fragment is built into the initial string, not appended later,
            ' because the WHERE clause is fixed and known ahead of time.
            strSQL = "SELECT [ID], [PrefixMatch], [DataFormat] " & _
                     "FROM [PosBarcodeFormats] " & _
                     "WHERE [ID] = @ID " & _
                     String.Format("ORDER BY {0}", If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy))

            Using cmCommand As New SqlCommand(strSQL, scConnection, stTransaction)

               cmCommand.CommandTimeout = 60

               cmCommand.Parameters.AddWithValue("@ID", intID)

               Using daAdapter As SqlDataAdapter = New SqlDataAdapter(cmCommand)

                  Dim dt As New clsDtPosBarcodeFormats
                  daAdapter.Fill(dt)

                  Return dt

               End Using

            End Using

         Catch exThreadAbort As Threading.ThreadAbortException
            op.Exception(exThreadAbort)
            Throw

         Catch ex As Exception
            op.Exception(ex)
            Throw New ApplicationException(String.Format( _
               "clsDbPosBarcodeFormats.GetDataTable: Error retrieving data from table ""PosBarcodeFormats"": {0}", ex.Message), ex)

         End Try
      End Using
   End Function

   ''' <summary>
   ''' The data-set form of the unfiltered query. The rows land in a table named "PosBarcodeFormats"
   ''' inside a new clsDsPosBarcodeFormats, not in a standalone table.
   ''' </summary>
   Friend Shared Function GetDataSet( _
         ByVal scConnection As SqlClient.SqlConnection, _
         ByVal stTransaction As SqlClient.SqlTransaction) As clsDsPosBarcodeFormats

      Using op As TraceObject = New TraceObject()
         Dim strSQL As String

         Try
            strSQL = "SELECT [ID], [PrefixMatch], [DataFormat] " & _
                     "FROM [PosBarcodeFormats]"

            Using cmCommand As New SqlCommand(strSQL, scConnection, stTransaction)

               cmCommand.CommandTimeout = 60

               Using daAdapter As SqlDataAdapter = New SqlDataAdapter(cmCommand)

                  Dim ds As New clsDsPosBarcodeFormats
                  ' The table name decides which table of the data set receives the rows. If the
                  ' data set has no table of that name, Fill creates one from the result columns.
                  daAdapter.Fill(ds, "PosBarcodeFormats")

                  Return ds

               End Using

            End Using

         Catch exThreadAbort As Threading.ThreadAbortException
            op.Exception(exThreadAbort)
            Throw

         Catch ex As Exception
            op.Exception(ex)
            Throw New ApplicationException(String.Format( _
               "clsDbPosBarcodeFormats.GetDataSet: Error retrieving data from table ""PosBarcodeFormats"": {0}", ex.Message), ex)

         End Try
      End Using
   End Function

   ''' <summary>
   ''' Unfiltered rows into the data set, ordered by strOrderBy, or in server order when strOrderBy
   ''' is empty.
   ''' </summary>
   Friend Shared Function GetDataSetSort( _
         ByVal strOrderBy As String, _
         ByVal scConnection As SqlClient.SqlConnection, _
         ByVal stTransaction As SqlClient.SqlTransaction) As clsDsPosBarcodeFormats

      Using op As TraceObject = New TraceObject()
         Dim strSQL As String

         Try
            strSQL = "SELECT [ID], [PrefixMatch], [DataFormat] " & _
                     "FROM [PosBarcodeFormats] " & _
                     String.Format("ORDER BY {0}", If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy))

            Using cmCommand As New SqlCommand(strSQL, scConnection, stTransaction)

               cmCommand.CommandTimeout = 60

               Using daAdapter As SqlDataAdapter = New SqlDataAdapter(cmCommand)

                  Dim ds As New clsDsPosBarcodeFormats
                  daAdapter.Fill(ds, "PosBarcodeFormats")

                  Return ds

               End Using

            End Using

         Catch exThreadAbort As Threading.ThreadAbortException
            op.Exception(exThreadAbort)
            Throw

         Catch ex As Exception
            op.Exception(ex)
            Throw New ApplicationException(String.Format( _
               "clsDbPosBarcodeFormats.GetDataSet: Error retrieving data from table ""PosBarcodeFormats"": {0}", ex.Message), ex)

         End Try
      End Using
   End Function

   ''' <summary>
   ''' The ParamArray equality filter, filling the "PosBarcodeFormats" table of a new data set. The
   ''' WHERE text is built the same way as in the ParamArray GetDataTable.
   ''' </summary>
   Friend Shared Function GetDataSet( _
         ByVal scConnection As SqlClient.SqlConnection, _
         ByVal stTransaction As SqlClient.SqlTransaction, _
         ByVal ParamArray aspParams As SqlParameter()) As clsDsPosBarcodeFormats

      Using op As TraceObject = New TraceObject()
         Dim strSQL As String

         Try
            Dim aspr As SqlParameter
            Dim aList As New List(Of String)

            strSQL = "SELECT [ID], [PrefixMatch], [DataFormat] " & _
                     "FROM [PosBarcodeFormats]"

            For Each aspr In aspParams
               If Not aspr.ParameterName.StartsWith("@") Then
                  Throw New ApplicationException(String.Format("Parameter name missing leading '@'. Parameter: {0}", aspr.ParameterName))
               End If

               ' One "[column] = @column" term per parameter, in the order the parameters were
               ' passed. Because the terms are joined with AND, every condition must hold for a
               ' row to be returned.
               aList.Add(String.Format("[{0}] = {1}", aspr.ParameterName.Trim(New Char() {"@"c}), aspr.ParameterName))
            Next

            If aList.Count > 0 Then
               strSQL &= " WHERE " & Join(aList.ToArray, " AND ")
            End If

            Using cmCommand As New SqlCommand(strSQL, scConnection, stTransaction)

               cmCommand.CommandTimeout = 60

               cmCommand.Parameters.AddRange(aspParams)

               Using daAdapter As SqlDataAdapter = New SqlDataAdapter(cmCommand)

                  Dim ds As New clsDsPosBarcodeFormats
                  daAdapter.Fill(ds, "PosBarcodeFormats")

                  Return ds

               End Using

            End Using

         Catch exThreadAbort As Threading.ThreadAbortException
            op.Exception(exThreadAbort)
            Throw

         Catch ex As Exception
            op.Exception(ex)
            Throw New ApplicationException(String.Format( _
               "clsDbPosBarcodeFormats.GetDataSet: Error retrieving data from table ""PosBarcodeFormats"": {0}", ex.Message), ex)

         End Try
      End Using
   End Function

   ''' <summary>
   ''' The equality filter plus ordering, into the data set. The clauses are appended in the order
   ''' the SQL grammar requires: WHERE first, then ORDER BY.
   ''' </summary>
   Friend Shared Function GetDataSetSort( _
         ByVal strOrderBy As String, _
         ByVal scConnection As SqlClient.SqlConnection, _
         ByVal stTransaction As SqlClient.SqlTransaction, _
         ByVal ParamArray aspParams As SqlParameter()) As clsDsPosBarcodeFormats

      Using op As TraceObject = New TraceObject()
         Dim strSQL As String

         Try
            Dim aspr As SqlParameter
            Dim aList As New List(Of String)

            strSQL = "SELECT [ID], [PrefixMatch], [DataFormat] " & _
                     "FROM [PosBarcodeFormats]"

            For Each aspr In aspParams
               If Not aspr.ParameterName.StartsWith("@") Then
                  Throw New ApplicationException(String.Format("Parameter name missing leading '@'. Parameter: {0}", aspr.ParameterName))
               End If

               aList.Add(String.Format("[{0}] = {1}", aspr.ParameterName.Trim(New Char() {"@"c}), aspr.ParameterName))
            Next

            If aList.Count > 0 Then
               strSQL &= " WHERE " & Join(aList.ToArray, " AND ")
            End If

            ' ORDER BY is appended whether or not a WHERE clause was added before it, so the text
            ' stays valid for an empty parameter list too.
            strSQL &= String.Format(" ORDER BY {0}", If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy))

            Using cmCommand As New SqlCommand(strSQL, scConnection, stTransaction)

               cmCommand.CommandTimeout = 60

               cmCommand.Parameters.AddRange(aspParams)

               Using daAdapter As SqlDataAdapter = New SqlDataAdapter(cmCommand)

                  Dim ds As New clsDsPosBarcodeFormats
                  daAdapter.Fill(ds, "PosBarcodeFormats")

                  Return ds

               End Using

            End Using

         Catch exThreadAbort As Threading.ThreadAbortException
            op.Exception(exThreadAbort)
            Throw

         Catch ex As Exception
            op.Exception(ex)
            Throw New ApplicationException(String.Format( _
               "clsDbPosBarcodeFormats.GetDataSet: Error retrieving data from table ""PosBarcodeFormats"": {0}", ex.Message), ex)

         End Try
      End Using
   End Function

   ''' <summary>
   ''' The Like filter, into the data set. String values are tested with LIKE, and all other values
   ''' with "=".
   ''' </summary>
   Friend Shared Function GetDataSetLike( _
         ByVal scConnection As SqlClient.SqlConnection, _
         ByVal stTransaction As SqlClient.SqlTransaction, _
         ByVal ParamArray aspParams As SqlParameter()) As clsDsPosBarcodeFormats

      Using op As TraceObject = New TraceObject()
         Dim strSQL As String

         Try
            Dim aspr As SqlParameter
            Dim aList As New List(Of String)

            strSQL = "SELECT [ID], [PrefixMatch], [DataFormat] " & _
                     "FROM [PosBarcodeFormats]"

            For Each aspr In aspParams
               If Not aspr.ParameterName.StartsWith("@") Then
                  Throw New ApplicationException(String.Format("Parameter name missing leading '@'. Parameter: {0}", aspr.ParameterName))
               End If

               ' For example, @DataFormat = "%X%" becomes "[DataFormat] LIKE @DataFormat", while
               ' @ID = 2 becomes "[ID] = @ID".
               If TypeOf aspr.Value Is String Then
                  aList.Add(String.Format("[{0}] LIKE {1}", aspr.ParameterName.Trim(New Char() {"@"c}), aspr.ParameterName))
               Else
                  aList.Add(String.Format("[{0}] = {1}", aspr.ParameterName.Trim(New Char() {"@"c}), aspr.ParameterName))
               End If
            Next

            If aList.Count > 0 Then
               strSQL &= " WHERE " & Join(aList.ToArray, " AND ")
            End If

            Using cmCommand As New SqlCommand(strSQL, scConnection, stTransaction)

               cmCommand.CommandTimeout = 60

               cmCommand.Parameters.AddRange(aspParams)

               Using daAdapter As SqlDataAdapter = New SqlDataAdapter(cmCommand)

                  Dim ds As New clsDsPosBarcodeFormats
                  daAdapter.Fill(ds, "PosBarcodeFormats")

                  Return ds

               End Using

            End Using

         Catch exThreadAbort As Threading.ThreadAbortException
            op.Exception(exThreadAbort)
            Throw

         Catch ex As Exception
            op.Exception(ex)
            Throw New ApplicationException(String.Format( _
               "clsDbPosBarcodeFormats.GetDataSet: Error retrieving data from table ""PosBarcodeFormats"": {0}", ex.Message), ex)

         End Try
      End Using
   End Function

   ''' <summary>
   ''' The Like filter with ordering, into the data set. It follows the same steps as
   ''' GetDataTableLikeSort and differs only in the target of Fill.
   ''' </summary>
   Friend Shared Function GetDataSetLikeSort( _
         ByVal strOrderBy As String, _
         ByVal scConnection As SqlClient.SqlConnection, _
         ByVal stTransaction As SqlClient.SqlTransaction, _
         ByVal ParamArray aspParams As SqlParameter()) As clsDsPosBarcodeFormats

      Using op As TraceObject = New TraceObject()
         Dim strSQL As String

         Try
            Dim aspr As SqlParameter
            Dim aList As New List(Of String)

            strSQL = "SELECT [ID], [PrefixMatch], [DataFormat] " & _
                     "FROM [PosBarcodeFormats]"

            For Each aspr In aspParams
               If Not aspr.ParameterName.StartsWith("@") Then
                  Throw New ApplicationException(String.Format("Parameter name missing leading '@'. Parameter: {0}", aspr.ParameterName))
               End If

               ' The LIKE branch applies only when Value is a String at the moment the SQL is
               ' built.
               If TypeOf aspr.Value Is String Then
                  aList.Add(String.Format("[{0}] LIKE {1}", aspr.ParameterName.Trim(New Char() {"@"c}), aspr.ParameterName))
               Else
                  aList.Add(String.Format("[{0}] = {1}", aspr.ParameterName.Trim(New Char() {"@"c}), aspr.ParameterName))
               End If
            Next

            If aList.Count > 0 Then
               strSQL &= " WHERE " & Join(aList.ToArray, " AND ")
            End If

            strSQL &= String.Format(" ORDER BY {0}", If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy))

            Using cmCommand As New SqlCommand(strSQL, scConnection, stTransaction)

               cmCommand.CommandTimeout = 60

               cmCommand.Parameters.AddRange(aspParams)

               Using daAdapter As SqlDataAdapter = New SqlDataAdapter(cmCommand)

                  Dim ds As New clsDsPosBarcodeFormats
                  daAdapter.Fill(ds, "PosBarcodeFormats")

                  Return ds

               End Using

            End Using

         Catch exThreadAbort As Threading.ThreadAbortException
            op.Exception(exThreadAbort)
            Throw

         Catch ex As Exception
            op.Exception(ex)
            Throw New ApplicationException(String.Format( _
               "clsDbPosBarcodeFormats.GetDataSet: Error retrieving data from table ""PosBarcodeFormats"": {0}", ex.Message), ex)

         End Try
      End Using
   End Function

   ''' <summary>
   ''' The single-ID lookup, filling the "PosBarcodeFormats" table of a new data set. That table is
   ''' empty when no row has the given ID.
   ''' </summary>
   Friend Shared Function GetDataSet( _
         ByVal scConnection As SqlClient.SqlConnection, _
         ByVal stTransaction As SqlClient.SqlTransaction, _
         ByVal intID As Integer) As clsDsPosBarcodeFormats

      Using op As TraceObject = New TraceObject()
         Dim strSQL As String

         Try
            strSQL = "SELECT [ID], [PrefixMatch], [DataFormat] " & _
                     "FROM [PosBarcodeFormats] " & _
                     "WHERE [ID] = @ID"

            Using cmCommand As New SqlCommand(strSQL, scConnection, stTransaction)

               cmCommand.CommandTimeout = 60

               ' The parameter is bound before the adapter is created, so the SELECT command the
               ' adapter runs already carries @ID.
               cmCommand.Parameters.AddWithValue("@ID", intID)

               Using daAdapter As SqlDataAdapter = New SqlDataAdapter(cmCommand)

                  Dim ds As New clsDsPosBarcodeFormats
                  daAdapter.Fill(ds, "PosBarcodeFormats")

                  Return ds

               End Using

            End Using

         Catch exThreadAbort As Threading.ThreadAbortException
            op.Exception(exThreadAbort)
            Throw

         Catch ex As Exception
            ' The data-set functions use a message prefix that names GetDataSet, while the
            ' original error stays reachable through InnerException.
            op.Exception(ex)
            Throw New ApplicationException(String.Format( _
               "clsDbPosBarcodeFormats.GetDataSet: Error retrieving data from table ""PosBarcodeFormats"": {0}", ex.Message), ex)

         End Try
      End Using
   End Function

End Class
