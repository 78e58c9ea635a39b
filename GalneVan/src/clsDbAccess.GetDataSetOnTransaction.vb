' Reads rows of the Access table (ID, description and active flag) into a clsDtAccess table or a
' clsDsAccess dataset. Most methods run on a connection and transaction that the caller supplies,
' so the read takes part in the caller's unit of work. Each method builds a SELECT over the same
' three columns and may add a WHERE clause, built from a single ID or from SqlParameter objects
' whose names also serve as column names. It may then append an ORDER BY that is checked against
' g_strOrderByListPattern, and it runs the query through a SqlDataAdapter with a 60-second
' timeout. Every method runs inside a TraceObject, hands any exception to it, rethrows thread
' aborts unchanged and wraps other errors in an ApplicationException that keeps the original as
' its inner exception; Fill alone opens its own connection from g_strConnectionString and fills a
' DataSet the caller owns.
Option Strict On
Option Explicit On
Option Infer Off

Imports Valtatia.Logging
Imports System.Data.SqlClient
Imports System.Data
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbAccess

   Friend Shared Function GetDataTableLike(scConnection As SqlConnection, stTransaction As System.Data.SqlClient.SqlTransaction, ParamArray aspParams() As SqlParameter) As clsDbAccess.clsDtAccess
      ' The Using disposes the trace object on every exit path, including a Return from inside the
      ' nested Using blocks and a rethrow from either Catch clause.
      Using ToTRACE As New modPerformance.TraceObject()
         Try
            Dim strSql As String
            ' Holds one condition per parameter; they are joined with AND, so a row must satisfy
            ' all of them.
            Dim asWhere As New List(Of String)

            ' Build data query
            strSql = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [Access]"
            For Each spParam As SqlParameter In aspParams
               ' This check runs inside the Try, so its ApplicationException is caught by the
               ' general Catch below and reaches the caller wrapped, with its text appended to the
               ' 'Error retrieving data' message.
               If Not spParam.ParameterName.StartsWith("@") Then
                  Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
               End If
               ' String values are compared with LIKE, so the caller can pass % and _ wildcards;
               ' any other type, such as a Long ID or a Boolean flag, gets an equality test.
               ' Example: '@fldAccessActive' = True and '@fldAccessDescription' = 'Adm%' give
               ' WHERE [fldAccessActive] = @fldAccessActive AND [fldAccessDescription] LIKE
               ' @fldAccessDescription.
               If TypeOf spParam.Value Is String Then
                  ' Trim removes '@' from both ends of the name, so '@fldAccessDescription'
                  ' becomes the bracketed column [fldAccessDescription] while the value itself
                  ' still travels as a parameter.
                  asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
               Else
                  asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
               End If
            Next
            ' Leaving out the WHERE keyword when the list is empty keeps the statement valid for a
            ' call with no parameters.
            If asWhere.Count > 0 Then
               ' Join puts ' AND ' only between conditions, so a single parameter yields one
               ' condition with no trailing AND.
               strSql = strSql + " WHERE " & Join(asWhere.ToArray, " AND ")
            End If

            ' Execute data query
            Using cmData As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
               ' CommandTimeout is in seconds, so the query may run for up to one minute (the
               ' SqlCommand default is 30) before SqlClient raises a timeout, which the general
               ' Catch then wraps.
               cmData.CommandTimeout = 60
               ' The caller's SqlParameter objects are attached to this command as they are; their
               ' names match the placeholders written into the WHERE clause because both come from
               ' ParameterName.
               cmData.Parameters.AddRange(aspParams)
               ' The command carries the caller's transaction, so the read runs inside it and sees
               ' that transaction's own uncommitted changes; SqlClient requires the transaction to
               ' belong to scConnection.
               Using adData As New SqlClient.SqlDataAdapter(cmData)
                     ' Each call creates a new clsDtAccess, so callers never share a result table;
                     ' the adapter adds the fetched rows to it.
                     Dim dtReturn As New clsDtAccess()

                     ' Fill and return result table
                     adData.Fill(dtReturn)
                     ' Returning from inside the Using blocks still disposes the adapter and the
                     ' command before the value reaches the caller; the caller's connection is not
                     ' disposed here.
                     Return dtReturn

               End Using
            End Using
         Catch tae As System.Threading.ThreadAbortException
            ' A ThreadAbortException is logged and rethrown with a bare Throw, which keeps its
            ' type and stack trace instead of wrapping it like other errors.
            ToTRACE.Exception(tae)
            Throw
         Catch tex As Exception
            ToTRACE.Exception(tex)
            ' Other failures, including SQL errors, timeouts and the parameter-name check above,
            ' are rethrown as an ApplicationException whose message ends with the original message
            ' and whose InnerException is the original exception.
            Throw New ApplicationException("clsDbAccess.GetDataTable: Error retrieving data from table ""Access"": " & tex.Message, tex)
         End Try
      End Using
   End Function

   ''' <summary>
   ''' Filters in the same way as GetDataTableLike, then sorts by strOrderBy. Nothing skips the
   ''' pattern check and sorts by (SELECT NULL), which leaves row order to the server. An empty
   ''' string still has to match g_strOrderByListPattern before the same fallback applies.
   ''' </summary>
   Friend Shared Function GetDataTableLikeSort(strOrderBy As String, scConnection As SqlConnection, stTransaction As System.Data.SqlClient.SqlTransaction, ParamArray aspParams() As SqlParameter) As clsDtAccess
      Using ToTRACE As New modPerformance.TraceObject()
         Try
            Dim strSql As String
            Dim asWhere As New List(Of String)

            ' Build data query
            strSql = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [Access]"
            For Each spParam As SqlParameter In aspParams
               If Not spParam.ParameterName.StartsWith("@") Then
                  Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
               End If
               If TypeOf spParam.Value Is String Then
                  asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
               Else
                  asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
               End If
            Next
            If asWhere.Count > 0 Then
               strSql = strSql + " WHERE " & Join(asWhere.ToArray, " AND ")
            End If
            ' strOrderBy is pasted into the SQL text rather than sent as a parameter, so it is
            ' accepted only when it matches g_strOrderByListPattern; a mismatch raises an
            ' ApplicationException that the general Catch wraps.
            If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
               Throw New ApplicationException("Invalid sort expression: " & strOrderBy)
            End If
            ' ORDER BY (SELECT NULL) is the T-SQL form of an ORDER BY with no real sort key, so
            ' the statement keeps one shape whether or not a sort was given. Example:
            ' 'fldAccessDescription DESC', if the pattern accepts it, yields '... ORDER BY
            ' fldAccessDescription DESC'.
            strSql = strSql & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

            ' Execute data query
            Using cmData As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
               cmData.CommandTimeout = 60
               cmData.Parameters.AddRange(aspParams)
               Using adData As New SqlClient.SqlDataAdapter(cmData)
                  Dim dtReturn As New clsDtAccess()

                  ' Fill and return result table
                  adData.Fill(dtReturn)
                  Return dtReturn

               End Using
            End Using
         Catch tae As System.Threading.ThreadAbortException
            ToTRACE.Exception(tae)
            Throw
         Catch tex As Exception
            ToTRACE.Exception(tex)
            Throw New ApplicationException("clsDbAccess.GetDataTable: Error retrieving data from table ""Access"": " & tex.Message, tex)
         End Try
      End Using
   End Function

   ''' <summary>
   ''' Returns a clsDtAccess with the rows whose fldAccessID equals lngfldAccessID, or an empty
   ''' table when none match. The SQL text is fixed and only the ID travels as a parameter.
   ''' </summary>
   Friend Shared Function GetDataTable(scConnection As SqlConnection, stTransaction As System.Data.SqlClient.SqlTransaction, ByVal lngfldAccessID As Long) As clsDbAccess.clsDtAccess
      Using ToTRACE As New modPerformance.TraceObject()
         Try
            Dim strSql As String

            ' Build data query
            strSql = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [Access] WHERE [fldAccessID] = @fldAccessID"

            ' Execute data query
            Using cmData As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
               cmData.CommandTimeout = 60
               ' AddWithValue infers the SQL type from the Long argument, which gives a bigint
               ' parameter for @fldAccessID.
               cmData.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)
               Using adData As New SqlClient.SqlDataAdapter(cmData)
                     Dim dtReturn As New clsDtAccess()

                     ' Fill and return result table
                     adData.Fill(dtReturn)
                     Return dtReturn

               End Using
            End Using
         Catch tae As System.Threading.ThreadAbortException
            ToTRACE.Exception(tae)
            Throw
         Catch tex As Exception
            ToTRACE.Exception(tex)
            Throw New ApplicationException("clsDbAccess.GetDataTable: Error retrieving data from table ""Access"": " & tex.Message, tex)
         End Try
      End Using
   End Function

   ''' <summary>
   ''' Looks up rows by fldAccessID as GetDataTable does and appends an ORDER BY; the sort
   ''' expression is checked before any SQL is built.
   ''' </summary>
   Friend Shared Function GetDataTableSort(strOrderBy As String, scConnection As SqlConnection, stTransaction As System.Data.SqlClient.SqlTransaction, ByVal lngfldAccessID As Long) As clsDbAccess.clsDtAccess
      Using ToTRACE As New modPerformance.TraceObject()
         Try
            Dim strSql As String

            ' Because this check comes first, a rejected sort expression fails before a command is
            ' created. As in the other sort methods, Nothing bypasses the check.
            If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
               Throw New ApplicationException("Invalid sort expression: " & strOrderBy)
            End If

            ' Build data query
            strSql = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [Access] WHERE [fldAccessID] = @fldAccessID" & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

            ' Execute data query
            Using cmData As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
               cmData.CommandTimeout = 60
               cmData.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)
               Using adData As New SqlClient.SqlDataAdapter(cmData)
                     Dim dtReturn As New clsDtAccess()

                     ' Fill and return result table
                     adData.Fill(dtReturn)
                     Return dtReturn

               End Using
            End Using
         Catch tae As System.Threading.ThreadAbortException
            ToTRACE.Exception(tae)
            Throw
         Catch tex As Exception
            ToTRACE.Exception(tex)
            Throw New ApplicationException("clsDbAccess.GetDataTable: Error retrieving data from table ""Access"": " & tex.Message, tex)
         End Try
      End Using
   End Function

   ''' <summary>
   ''' Returns every Access row in a new clsDsAccess, with no filter and no sort, inside the
   ''' caller's transaction.
   ''' </summary>
   Friend Shared Function GetDataSet(scConnection As SqlConnection, stTransaction As System.Data.SqlClient.SqlTransaction) As clsDsAccess
      Using ToTRACE As New modPerformance.TraceObject()
         Try
            Dim strSql As String

            ' Build data query
            strSql = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [Access]"

            ' Execute data query
            Using cmData As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
               cmData.CommandTimeout = 60
               Using adData As New SqlClient.SqlDataAdapter(cmData)
                     ' Each call creates a new dataset; the adapter fills its table named 'Access'
                     ' and creates that table if the dataset does not already contain one.
                     Dim dsReturn As New clsDsAccess()

                     ' Fill and return result set
                     adData.Fill(dsReturn, "Access")
                     Return dsReturn

               End Using
            End Using
         Catch tae As System.Threading.ThreadAbortException
            ToTRACE.Exception(tae)
            Throw
         Catch tex As Exception
            ToTRACE.Exception(tex)
            Throw New ApplicationException("clsDbAccess.GetDataSet: Error retrieving data from table ""Access"": " & tex.Message, tex)
         End Try
      End Using
   End Function

   ''' <summary>
   ''' Returns every Access row in a clsDsAccess, sorted by strOrderBy, or in server order when
   ''' strOrderBy is Nothing or is empty after passing the pattern check.
   ''' </summary>
   Friend Shared Function GetDataSetSort(strOrderBy As String, scConnection As SqlConnection, stTransaction As System.Data.SqlClient.SqlTransaction) As clsDsAccess
      Using ToTRACE As New modPerformance.TraceObject()
         Try
            Dim strSql As String

            If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
               Throw New ApplicationException("Invalid sort expression: " & strOrderBy)
            End If

            ' Build data query
            strSql = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [Access]" & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

            ' Execute data query
            Using cmData As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
               cmData.CommandTimeout = 60
               Using adData As New SqlClient.SqlDataAdapter(cmData)
                     Dim dsReturn As New clsDsAccess()

                     ' Fill and return result set
                     adData.Fill(dsReturn, "Access")
                     Return dsReturn

               End Using
            End Using
         Catch tae As System.Threading.ThreadAbortException
            ToTRACE.Exception(tae)
            Throw
         Catch tex As Exception
            ToTRACE.Exception(tex)
            Throw New ApplicationException("clsDbAccess.GetDataSet: Error retrieving data from table ""Access"": " & tex.Message, tex)
         End Try
      End Using
   End Function

   ''' <summary>
   ''' Filters like GetDataTableLike but always tests equality, even for String values, so wildcard
   ''' characters in a string are matched literally; the rows go into a clsDsAccess.
   ''' </summary>
   Friend Shared Function GetDataSet(scConnection As SqlConnection, stTransaction As System.Data.SqlClient.SqlTransaction, ParamArray aspParams() As SqlParameter) As clsDsAccess
      Using ToTRACE As New modPerformance.TraceObject()
         Try
            Dim strSql As String
            Dim asWhere As New List(Of String)

            ' Build data query
            strSql = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [Access]"
            For Each spParam As SqlParameter In aspParams
               If Not spParam.ParameterName.StartsWith("@") Then
                  Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
               End If
               ' Every parameter becomes 'column = @parameter' whatever the type of its value;
               ' with no parameters the WHERE clause is left out and all rows come back.
               asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
            Next
            If asWhere.Count > 0 Then
               strSql = strSql + " WHERE " & Join(asWhere.ToArray, " AND ")
            End If

            ' Execute data query
            Using cmData As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
               cmData.CommandTimeout = 60
               cmData.Parameters.AddRange(aspParams)
               Using adData As New SqlClient.SqlDataAdapter(cmData)
                     Dim dsReturn As New clsDsAccess()

                     ' Fill and return result set
                     adData.Fill(dsReturn, "Access")
                     Return dsReturn

               End Using
            End Using
         Catch tae As System.Threading.ThreadAbortException
            ToTRACE.Exception(tae)
            Throw
         Catch tex As Exception
            ToTRACE.Exception(tex)
            Throw New ApplicationException("clsDbAccess.GetDataSet: Error retrieving data from table ""Access"": " & tex.Message, tex)
         End Try
      End Using
   End Function

   ''' <summary>
   ''' Uses the equality filter of the parameterised GetDataSet followed by the checked ORDER BY.
   ''' </summary>
   Friend Shared Function GetDataSetSort(strOrderBy As String, scConnection As SqlConnection, stTransaction As System.Data.SqlClient.SqlTransaction, ParamArray aspParams() As SqlParameter) As clsDsAccess
      Using ToTRACE As New modPerformance.TraceObject()
         Try
            Dim strSql As String
            Dim asWhere As New List(Of String)

            ' Build data query
            strSql = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [Access]"
            For Each spParam As SqlParameter In aspParams
               If Not spParam.ParameterName.StartsWith("@") Then
                  Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
               End If
               asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
            Next
            If asWhere.Count > 0 Then
               strSql = strSql + " WHERE " & Join(asWhere.ToArray, " AND ")
            End If
            If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
               Throw New ApplicationException("Invalid sort expression: " & strOrderBy)
            End If
            ' T-SQL requires ORDER BY to follow the WHERE clause, which is why it is appended only
            ' after the conditions have been joined.
            strSql = strSql & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

            ' Execute data query
            Using cmData As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
               cmData.CommandTimeout = 60
               cmData.Parameters.AddRange(aspParams)
               Using adData As New SqlClient.SqlDataAdapter(cmData)
                     Dim dsReturn As New clsDsAccess()

                     ' Fill and return result set
                     adData.Fill(dsReturn, "Access")
                     Return dsReturn

               End Using
            End Using
         Catch tae As System.Threading.ThreadAbortException
            ToTRACE.Exception(tae)
            Throw
         Catch tex As Exception
            ToTRACE.Exception(tex)
            Throw New ApplicationException("clsDbAccess.GetDataSet: Error retrieving data from table ""Access"": " & tex.Message, tex)
         End Try
      End Using
   End Function

   ''' <summary>
   ''' Dataset counterpart of GetDataTableLike: strings match with LIKE, other values with '=', and
   ''' the results go into a clsDsAccess.
   ''' </summary>
   Friend Shared Function GetDataSetLike(scConnection As SqlConnection, stTransaction As System.Data.SqlClient.SqlTransaction, ParamArray aspParams() As SqlParameter) As clsDsAccess
      Using ToTRACE As New modPerformance.TraceObject()
         Try
            Dim strSql As String
            Dim asWhere As New List(Of String)

            ' Build data query
            strSql = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [Access]"
            For Each spParam As SqlParameter In aspParams
               If Not spParam.ParameterName.StartsWith("@") Then
                  Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
               End If
               ' A value of DBNull.Value or Nothing is not a String, so it takes the '=' branch.
               If TypeOf spParam.Value Is String Then
                  asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
               Else
                  asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
               End If
            Next
            If asWhere.Count > 0 Then
               strSql = strSql + " WHERE " & Join(asWhere.ToArray, " AND ")
            End If

            ' Execute data query
            Using cmData As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
               cmData.CommandTimeout = 60
               cmData.Parameters.AddRange(aspParams)
               Using adData As New SqlClient.SqlDataAdapter(cmData)
                     Dim dsReturn As New clsDsAccess()

                     ' Fill and return result set
                     adData.Fill(dsReturn, "Access")
                     Return dsReturn

               End Using
            End Using
         Catch tae As System.Threading.ThreadAbortException
            ToTRACE.Exception(tae)
            Throw
         Catch tex As Exception
            ToTRACE.Exception(tex)
            Throw New ApplicationException("clsDbAccess.GetDataSet: Error retrieving data from table ""Access"": " & tex.Message, tex)
         End Try
      End Using
   End Function

   ''' <summary>
   ''' Combines the LIKE filtering of GetDataSetLike with the checked sort of GetDataSetSort.
   ''' </summary>
   Friend Shared Function GetDataSetLikeSort(strOrderBy As String, scConnection As SqlConnection, stTransaction As System.Data.SqlClient.SqlTransaction, ParamArray aspParams() As SqlParameter) As clsDsAccess
      Using ToTRACE As New modPerformance.TraceObject()
         Try
            Dim strSql As String
            Dim asWhere As New List(Of String)

            ' Build data query
            strSql = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [Access]"
            For Each spParam As SqlParameter In aspParams
               If Not spParam.ParameterName.StartsWith("@") Then
                  Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
               End If
               If TypeOf spParam.Value Is String Then
                  asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
               Else
                  asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
               End If
            Next
            If asWhere.Count > 0 Then
               strSql = strSql + " WHERE " & Join(asWhere.ToArray, " AND ")
            End If
            If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
               Throw New ApplicationException("Invalid sort expression: " & strOrderBy)
            End If
            strSql = strSql & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

            ' Execute data query
            Using cmData As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
               cmData.CommandTimeout = 60
               cmData.Parameters.AddRange(aspParams)
               Using adData As New SqlClient.SqlDataAdapter(cmData)
                     Dim dsReturn As New clsDsAccess()

                     ' Fill and return result set
                     adData.Fill(dsReturn, "Access")
                     Return dsReturn

               End Using
            End Using
         Catch tae As System.Threading.ThreadAbortException
            ToTRACE.Exception(tae)
            Throw
         Catch tex As Exception
            ToTRACE.Exception(tex)
            Throw New ApplicationException("clsDbAccess.GetDataSet: Error retrieving data from table ""Access"": " & tex.Message, tex)
         End Try
      End Using
   End Function

   ''' <summary>
   ''' Dataset form of the single-ID lookup: returns the rows whose fldAccessID equals
   ''' lngfldAccessID, or none if nothing matches.
   ''' </summary>
   Friend Shared Function GetDataSet(scConnection As SqlConnection, stTransaction As System.Data.SqlClient.SqlTransaction, ByVal lngfldAccessID As Long) As clsDsAccess
      Using ToTRACE As New modPerformance.TraceObject()
         Try
            Dim strSql As String

            ' Build data query
            strSql = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [Access] WHERE [fldAccessID] = @fldAccessID"

            ' Execute data query
            Using cmData As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
               cmData.CommandTimeout = 60
               cmData.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)
               Using adData As New SqlClient.SqlDataAdapter(cmData)
                     Dim dsReturn As New clsDsAccess()

                     ' Fill and return result set
                     adData.Fill(dsReturn, "Access")
                     Return dsReturn

               End Using
            End Using
         Catch tae As System.Threading.ThreadAbortException
            ToTRACE.Exception(tae)
            Throw
         Catch tex As Exception
            ToTRACE.Exception(tex)
            Throw New ApplicationException("clsDbAccess.GetDataSet: Error retrieving data from table ""Access"": " & tex.Message, tex)
         End Try
      End Using
   End Function

   ''' <summary>
   ''' Runs the same fixed-ID query as GetDataSet with a Long and returns the same kind of result;
   ''' only the label in its wrapped error message differs.
   ''' </summary>
   Friend Shared Function GetRecord(scConnection As SqlConnection, stTransaction As System.Data.SqlClient.SqlTransaction, ByVal lngfldAccessID As Long) As clsDsAccess
      Using ToTRACE As New modPerformance.TraceObject()
         Try
            Dim strSql As String

            ' Build data query
            strSql = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [Access] WHERE [fldAccessID] = @fldAccessID"

            ' Execute data query
            Using cmData As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
               cmData.CommandTimeout = 60
               cmData.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)
               Using adData As New SqlClient.SqlDataAdapter(cmData)
                     Dim dsReturn As New clsDsAccess()

                     ' Fill and return result set
                     adData.Fill(dsReturn, "Access")
                     Return dsReturn

               End Using
            End Using
         Catch tae As System.Threading.ThreadAbortException
            ToTRACE.Exception(tae)
            Throw
         Catch tex As Exception
            ToTRACE.Exception(tex)
            Throw New ApplicationException("clsDbAccess.GetRecord: Error retrieving data from table ""Access"": " & tex.Message, tex)
         End Try
      End Using
   End Function

   ''' <summary>
   ''' Uses the same equality filter as the parameterised GetDataSet; its errors carry the GetRecord
   ''' label.
   ''' </summary>
   Friend Shared Function GetRecord(scConnection As SqlConnection, stTransaction As System.Data.SqlClient.SqlTransaction, ParamArray aspParams() As SqlParameter) As clsDsAccess
      Using ToTRACE As New modPerformance.TraceObject()
         Try
            Dim strSql As String
            Dim asWhere As New List(Of String)

            ' Build data query
            strSql = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [Access]"
            For Each spParam As SqlParameter In aspParams
               If Not spParam.ParameterName.StartsWith("@") Then
                  Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
               End If
               ' Example: a single parameter '@fldAccessID' = 5L gives SELECT ... FROM [Access]
               ' WHERE [fldAccessID] = @fldAccessID, the same statement that GetRecord by ID
               ' builds.
               asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
            Next
            If asWhere.Count > 0 Then
               strSql = strSql + " WHERE " & Join(asWhere.ToArray, " AND ")
            End If

            ' Execute data query
            Using cmData As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
               cmData.CommandTimeout = 60
               cmData.Parameters.AddRange(aspParams)
               Using adData As New SqlClient.SqlDataAdapter(cmData)
                     Dim dsReturn As New clsDsAccess()

                     ' Fill and return result set
                     adData.Fill(dsReturn, "Access")
                     Return dsReturn

               End Using
            End Using
         Catch tae As System.Threading.ThreadAbortException
            ToTRACE.Exception(tae)
            Throw
         Catch tex As Exception
            ToTRACE.Exception(tex)
            Throw New ApplicationException("clsDbAccess.GetRecord: Error retrieving data from table ""Access"": " & tex.Message, tex)
         End Try
      End Using
   End Function

   ''' <summary>
   ''' Uses LIKE for String values and '=' otherwise, as GetDataSetLike does, with GetRecord in the
   ''' error label.
   ''' </summary>
   Friend Shared Function GetRecordLike(scConnection As SqlConnection, stTransaction As System.Data.SqlClient.SqlTransaction, ParamArray aspParams() As SqlParameter) As clsDsAccess
      Using ToTRACE As New modPerformance.TraceObject()
         Try
            Dim strSql As String
            Dim asWhere As New List(Of String)

            ' Build data query
            strSql = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [Access]"
            For Each spParam As SqlParameter In aspParams
               If Not spParam.ParameterName.StartsWith("@") Then
                  Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
               End If
               ' Example: '@fldAccessDescription' = 'A%' matches descriptions that start with A,
               ' while the same value passed to GetRecord matches only the literal text 'A%'.
               If TypeOf spParam.Value Is String Then
                  asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
               Else
                  asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
               End If
            Next
            If asWhere.Count > 0 Then
               strSql = strSql + " WHERE " & Join(asWhere.ToArray, " AND ")
            End If

            ' Execute data query
            Using cmData As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
               cmData.CommandTimeout = 60
               cmData.Parameters.AddRange(aspParams)
               Using adData As New SqlClient.SqlDataAdapter(cmData)
                     Dim dsReturn As New clsDsAccess()

                     ' Fill and return result set
                     adData.Fill(dsReturn, "Access")
                     Return dsReturn

               End Using
            End Using
         Catch tae As System.Threading.ThreadAbortException
            ToTRACE.Exception(tae)
            Throw
         Catch tex As Exception
            ToTRACE.Exception(tex)
            Throw New ApplicationException("clsDbAccess.GetRecord: Error retrieving data from table ""Access"": " & tex.Message, tex)
         End Try
      End Using
   End Function

   ''' <summary>
   ''' Fills a DataSet the caller owns with every Access row. It uses a connection of its own rather
   ''' than a caller's transaction, so the read runs apart from any transaction the caller may hold.
   ''' </summary>
   Friend Shared Sub Fill(ByVal dsDataSet As DataSet)
      Using ToTRACE As New modPerformance.TraceObject()
         Try
            Dim strSql As String

            ' Build data query
            strSql = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [Access]"

            ' Execute data query
            Using cnConnection As New SqlConnection(g_strConnectionString)
               cnConnection.Open()
               Using cmData As New SqlClient.SqlCommand(strSql, cnConnection)
                     cmData.CommandTimeout = 60
                     ' Rows go into the DataSet's 'Access' table, which is created if absent. Rows
                     ' already there are kept, so repeated calls add to them, unless that table
                     ' has a primary key, in which case rows with matching keys are updated.
                     Using adData As New SqlClient.SqlDataAdapter(cmData)
                         ' Fill result set
                         adData.Fill(dsDataSet, "Access")
                     End Using
               End Using
               ' This Close runs only on success; when an error occurs, End Using closes the
               ' connection through Dispose.
               cnConnection.Close()
            End Using
         Catch tae As System.Threading.ThreadAbortException
            ToTRACE.Exception(tae)
            Throw
         Catch tex As Exception
            ToTRACE.Exception(tex)
            ' Errors are wrapped with the Fill label and the original as InnerException; as a Sub,
            ' it gives the caller no result beyond the filled DataSet.
            Throw New ApplicationException("clsDbAccess.Fill: Error retrieving data from table ""Access"": " & tex.Message, tex)
         End Try
      End Using
   End Sub
End Class
