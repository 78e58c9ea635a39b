Option Strict On
Option Explicit On

Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPOSKitItemExclude

#Region "Select"

    ' get a data set for the whole table
    Friend Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection, _
                                    ByVal stTransaction As SqlClient.SqlTransaction, _
                                    ByVal ParamArray aspParams As SqlParameter()) As clsDsPOSKitItemExclude

        ' Reads rows whose columns equal every given parameter value. Calling
        ' GetDataSet(connection, transaction) with no more arguments resolves to this overload and
        ' returns the whole table; a Guid third argument selects the overload by ID below.
        ' stTransaction must be the transaction pending on scConnection, if any, because
        ' SqlCommand will not run on a connection whose transaction it is not enlisted in. Nothing
        ' is accepted when none is pending.
        Using objPerformanceTrace As New TraceObject

#Region "Declare Variables"

            Dim dsDataSet As clsDsPOSKitItemExclude
            Dim strPart As String
            Dim strSQL As String
            Dim aspParam As SqlParameter
            Dim aslParams As New List(Of String)

#End Region

            ' Building the SQL also runs inside Try, so a bad parameter name or order by clause is
            ' reported and wrapped like a database error.
            Try

                ' add the select statement
                strSQL = "SELECT [POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified] FROM [POSKitItemExclude]"

                ' loop through the parameters constructing the WHERE clause
                For Each aspParam In aspParams
                    ' The parameter name doubles as the column name, so each name must be "@"
                    ' followed by a column of POSKitItemExclude. A name without "@" is rejected
                    ' before any SQL runs.
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    ' For a parameter "@ProductCode" this gives "[ProductCode] = @ProductCode".
                    ' Trim strips "@" from both ends of the name.
                    strPart = "[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName
                    aslParams.Add(strPart)
                Next aspParam

                ' check if any where clause has been implemented
                If aslParams.Count > 0 Then
                    ' For two parameters this gives " WHERE [POSKitItemID] = @POSKitItemID AND
                    ' [POSKitItemExcludeIsActive] = @POSKitItemExcludeIsActive", so a row must
                    ' match every value. With no parameters the whole table is read.
                    strSQL &= " WHERE " & Join(aslParams.ToArray, " AND ")
                End If

                ' create the command and add the parameters
                Using scCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                    ' The timeout is in seconds. A query running longer than 5 seconds fails with
                    ' a SqlException, which reaches the caller wrapped in an ApplicationException.
                    scCommand.CommandTimeout = 5
                    ' A SqlParameter can belong to only one parameter collection, so callers pass
                    ' new parameter objects on each call rather than ones already added to another
                    ' command.
                    scCommand.Parameters.AddRange(aspParams)

                    ' create a data adapter using the command and fill a dataset
                    Using sdaDataAdapter = New SqlDataAdapter(scCommand)
                        ' A new data set is made on every call, so results from earlier calls are
                        ' never merged into it.
                        dsDataSet = New clsDsPOSKitItemExclude
                        ' Fill opens the connection if it is closed and closes it again
                        ' afterwards; an open connection is left open. Rows go into the table
                        ' named "POSKitItemExclude", which Fill creates if the data set lacks it.
                        sdaDataAdapter.Fill(dsDataSet, "POSKitItemExclude")
                    End Using
                End Using

            Catch expError As System.Threading.ThreadAbortException

#Region "Rethrow ThreadAbortException"

                ' report the exception
                objPerformanceTrace.Exception(expError)

                ' rethrow the exception
                Throw

#End Region

            Catch exp As Exception

#Region "Handle Exceptions"

                ' report the exception
                objPerformanceTrace.Exception(exp)

                ' throw an application exception
                Throw New ApplicationException("clsDbPOSKitItemExclude.GetDataSet: " & _
                    "Error retrieving data from table ""POSKitItemExclude"": " & exp.Message, exp)

#End Region

            End Try

            ' return the dataset
            Return dsDataSet

        End Using

    End Function

    ' get a data set for the whole table sorted
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, _
                                    ByVal scConnection As SqlClient.SqlConnection, _
                                    ByVal stTransaction As SqlClient.SqlTransaction, _
                                    ByVal ParamArray aspParams As SqlParameter()) As clsDsPOSKitItemExclude

        ' Same filtering as GetDataSet, with the rows sorted by strOrderBy. The clause is checked
        ' against the table's column names by CheckOrderBy before it goes into the SQL.
        Using objPerformanceTrace As New TraceObject

#Region "Declare Variables"

            Dim dsDataSet As clsDsPOSKitItemExclude
            Dim strPart As String
            Dim strSQL As String
            Dim aspParam As SqlParameter
            Dim aslParams As New List(Of String)

#End Region

            Try

                ' add the select statement
                strSQL = "SELECT [POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified] FROM [POSKitItemExclude]"

                ' loop through the parameters constructing the WHERE clause
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    strPart = "[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName
                    aslParams.Add(strPart)
                Next aspParam

                ' check if any where clause has been implemented
                If aslParams.Count > 0 Then
                    ' The WHERE clause must be appended before the ORDER BY that follows, or the
                    ' statement is not valid SQL.
                    strSQL &= " WHERE " & Join(aslParams.ToArray, " AND ")
                End If

                ' add the order by clause
                strSQL &= " ORDER BY " & CheckOrderBy(strOrderBy)

                ' create the command and add the parameters
                Using scCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 5
                    scCommand.Parameters.AddRange(aspParams)

                    ' create a data adapter using the command and fill a dataset
                    Using sdaDataAdapter = New SqlDataAdapter(scCommand)
                        dsDataSet = New clsDsPOSKitItemExclude
                        sdaDataAdapter.Fill(dsDataSet, "POSKitItemExclude")
                    End Using
                End Using

            Catch expError As System.Threading.ThreadAbortException

#Region "Rethrow ThreadAbortException"

                ' report the exception
                objPerformanceTrace.Exception(expError)

                ' rethrow the exception
                Throw

#End Region

            Catch exp As Exception

#Region "Handle Exceptions"

                ' report the exception
                objPerformanceTrace.Exception(exp)

                ' throw an application exception
                Throw New ApplicationException("clsDbPOSKitItemExclude.GetDataSet: " & _
                    "Error retrieving data from table ""POSKitItemExclude"": " & exp.Message, exp)

#End Region

            End Try

            ' return the dataset
            Return dsDataSet

        End Using

    End Function

    ' get a data set for the whole table using an SQL like statement
    Friend Shared Function GetDataSetLike(ByVal scConnection As SqlClient.SqlConnection, _
                                    ByVal stTransaction As SqlClient.SqlTransaction, _
                                    ByVal ParamArray aspParams As SqlParameter()) As clsDsPOSKitItemExclude

        ' String values are compared with LIKE, so "%" and "_" in them act as wildcards. Values of
        ' any other type, such as a Guid or Boolean, are compared with "=".
        Using objPerformanceTrace As New TraceObject

#Region "Declare Variables"

            Dim dsDataSet As clsDsPOSKitItemExclude
            Dim strPart As String
            Dim strSQL As String
            Dim aspParam As SqlParameter
            Dim aslParams As New List(Of String)

#End Region

            Try

                ' add the select statement
                strSQL = "SELECT [POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified] FROM [POSKitItemExclude]"

                ' loop through the parameters constructing the WHERE clause
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    ' The test is on the runtime type of Value, not on SqlDbType. A value of
                    ' "ABC%" matches every row whose column starts with ABC. A Nothing or DBNull
                    ' value is not a String and takes the "=" branch.
                    If TypeOf aspParam.Value Is String Then
                        strPart = "[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & aspParam.ParameterName
                    Else
                        strPart = "[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName
                    End If
                    aslParams.Add(strPart)
                Next aspParam

                ' check if any where clause has been implemented
                If aslParams.Count > 0 Then
                    strSQL &= " WHERE " & Join(aslParams.ToArray, " AND ")
                End If

                ' create the command and add the parameters
                Using scCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 5
                    scCommand.Parameters.AddRange(aspParams)

                    ' create a data adapter using the command and fill a dataset
                    Using sdaDataAdapter = New SqlDataAdapter(scCommand)
                        dsDataSet = New clsDsPOSKitItemExclude
                        sdaDataAdapter.Fill(dsDataSet, "POSKitItemExclude")
                    End Using
                End Using

            Catch expError As System.Threading.ThreadAbortException

#Region "Rethrow ThreadAbortException"

                ' report the exception
                objPerformanceTrace.Exception(expError)

                ' rethrow the exception
                Throw

#End Region

            Catch exp As Exception

#Region "Handle Exceptions"

                ' report the exception
                objPerformanceTrace.Exception(exp)

                ' throw an application exception
                Throw New ApplicationException("clsDbPOSKitItemExclude.GetDataSet: " & _
                    "Error retrieving data from table ""POSKitItemExclude"": " & exp.Message, exp)

#End Region

            End Try

            ' return the dataset
            Return dsDataSet

        End Using

    End Function

    ' get a data set for the whole table using an SQL like statement and sorted
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, _
                                    ByVal scConnection As SqlClient.SqlConnection, _
                                    ByVal stTransaction As SqlClient.SqlTransaction, _
                                    ByVal ParamArray aspParams As SqlParameter()) As clsDsPOSKitItemExclude

        ' Combines the LIKE rule of GetDataSetLike with the sorting of GetDataSetSort. The ORDER
        ' BY is appended after the WHERE clause.
        Using objPerformanceTrace As New TraceObject

#Region "Declare Variables"

            Dim dsDataSet As clsDsPOSKitItemExclude
            Dim strPart As String
            Dim strSQL As String
            Dim aspParam As SqlParameter
            Dim aslParams As New List(Of String)

#End Region

            Try

                ' add the select statement
                strSQL = "SELECT [POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified] FROM [POSKitItemExclude]"

                ' loop through the parameters constructing the WHERE clause
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    If TypeOf aspParam.Value Is String Then
                        strPart = "[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & aspParam.ParameterName
                    Else
                        strPart = "[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName
                    End If
                    aslParams.Add(strPart)
                Next aspParam

                ' check if any where clause has been implemented
                If aslParams.Count > 0 Then
                    strSQL &= " WHERE " & Join(aslParams.ToArray, " AND ")
                End If

                ' add the order by clause
                strSQL &= " ORDER BY " & CheckOrderBy(strOrderBy)

                ' create the command and add the parameters
                Using scCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 5
                    scCommand.Parameters.AddRange(aspParams)

                    ' create a data adapter using the command and fill a dataset
                    Using sdaDataAdapter = New SqlDataAdapter(scCommand)
                        dsDataSet = New clsDsPOSKitItemExclude
                        sdaDataAdapter.Fill(dsDataSet, "POSKitItemExclude")
                    End Using
                End Using

            Catch expError As System.Threading.ThreadAbortException

#Region "Rethrow ThreadAbortException"

                ' report the exception
                objPerformanceTrace.Exception(expError)

                ' rethrow the exception
                Throw

#End Region

            Catch exp As Exception

#Region "Handle Exceptions"

                ' report the exception
                objPerformanceTrace.Exception(exp)

                ' throw an application exception
                Throw New ApplicationException("clsDbPOSKitItemExclude.GetDataSet: " & _
                    "Error retrieving data from table ""POSKitItemExclude"": " & exp.Message, exp)

#End Region

            End Try

            ' return the dataset
            Return dsDataSet

        End Using

    End Function

    ' get a data set based on POSKitItemExcludeIDidentity field for a transaction
    Friend Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection, _
                                            ByVal stTransaction As SqlClient.SqlTransaction, _
                                            ByVal guidPOSKitItemExcludeID As System.Guid) As clsDsPOSKitItemExclude

        ' Returns a data set with no rows, rather than throwing, when no row has the given ID.
        Using objPerformanceTrace As New TraceObject

#Region "Declare Variables"

            Dim strSQL As String
            Dim dsDataSet As clsDsPOSKitItemExclude

#End Region

            Try

                ' construct the command strings
                strSQL = "SELECT [POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified] FROM [POSKitItemExclude] WHERE [POSKitItemExcludeID] = @POSKitItemExcludeID"

                ' create the command object and assign the query
                Using scCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 5

                    ' add the parameters for the SELECT statement to the collection
                    scCommand.Parameters.AddWithValue("@POSKitItemExcludeID", guidPOSKitItemExcludeID)

                    ' create a data adapter using the command and fill a dataset
                    Using sdaDataAdapter = New SqlDataAdapter(scCommand)
                        dsDataSet = New clsDsPOSKitItemExclude
                        sdaDataAdapter.Fill(dsDataSet, "POSKitItemExclude")
                    End Using
                End Using

            Catch expError As System.Threading.ThreadAbortException

#Region "Rethrow ThreadAbortException"

                ' report the exception
                objPerformanceTrace.Exception(expError)

                ' rethrow the exception
                Throw

#End Region

            Catch exp As Exception

#Region "Handle Exceptions"

                ' report the exception
                objPerformanceTrace.Exception(exp)

                ' throw an application exception
                Throw New ApplicationException("clsDbPOSKitItemExclude.GetDataSet: " & _
                    "Error retrieving data from table ""POSKitItemExclude"": " & exp.Message, exp)

#End Region

            End Try

            ' return the dataset
            Return dsDataSet

        End Using

    End Function

    ' get a data as record based on POSKitItemExcludeIDidentity field for a transaction
    Friend Shared Function GetRecord(ByVal scConnection As SqlClient.SqlConnection, _
                                            ByVal stTransaction As SqlClient.SqlTransaction, _
                                            ByVal guidPOSKitItemExcludeID As System.Guid) As clsDsPOSKitItemExclude

        ' Runs the same query as GetDataSet with a Guid. The two differ only in the method name
        ' used in the error message.
        Using objPerformanceTrace As New TraceObject

#Region "Declare Variables"

            Dim strSQL As String
            Dim dsDataSet As clsDsPOSKitItemExclude

#End Region

            Try

                ' construct the command strings
                strSQL = "SELECT [POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified] FROM [POSKitItemExclude] WHERE [POSKitItemExcludeID] = @POSKitItemExcludeID"

                ' create the command object and assign the query
                Using scCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 5

                    ' add the parameters for the SELECT statement to the collection
                    scCommand.Parameters.AddWithValue("@POSKitItemExcludeID", guidPOSKitItemExcludeID)

                    ' create a data adapter using the command and fill a dataset
                    Using sdaDataAdapter = New SqlDataAdapter(scCommand)
                        dsDataSet = New clsDsPOSKitItemExclude
                        sdaDataAdapter.Fill(dsDataSet, "POSKitItemExclude")
                    End Using
                End Using

            Catch expError As System.Threading.ThreadAbortException

#Region "Rethrow ThreadAbortException"

                ' report the exception
                objPerformanceTrace.Exception(expError)

                ' rethrow the exception
                Throw

#End Region

            Catch exp As Exception

#Region "Handle Exceptions"

                ' report the exception
                objPerformanceTrace.Exception(exp)

                ' throw an application exception
                Throw New ApplicationException("clsDbPOSKitItemExclude.GetRecord: " & _
                    "Error retrieving data from table ""POSKitItemExclude"": " & exp.Message, exp)

#End Region

            End Try

            ' return the dataset
            Return dsDataSet

        End Using

    End Function

    ' get a data as record for the specified where paramters
    Friend Shared Function GetRecord(ByVal scConnection As SqlClient.SqlConnection, _
                                            ByVal stTransaction As SqlClient.SqlTransaction, _
                                            ByVal ParamArray aspParams As SqlParameter()) As clsDsPOSKitItemExclude

        ' The row count is not checked. Values that do not identify a single row give zero or
        ' several rows.
        Using objPerformanceTrace As New TraceObject

#Region "Declare Variables"

            Dim dsDataSet As clsDsPOSKitItemExclude
            Dim strPart As String
            Dim strSQL As String
            Dim aspParam As SqlParameter
            Dim aslParams As New List(Of String)

#End Region

            Try

                ' add the select statement
                strSQL = "SELECT [POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified] FROM [POSKitItemExclude]"

                ' loop through the parameters constructing the WHERE clause
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    strPart = "[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName
                    aslParams.Add(strPart)
                Next aspParam

                ' check if any where clause has been implemented
                If aslParams.Count > 0 Then
                    strSQL &= " WHERE " & Join(aslParams.ToArray, " AND ")
                End If

                ' create the command and add the parameters
                Using scCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 5
                    scCommand.Parameters.AddRange(aspParams)

                    ' create a data adapter using the command and fill a dataset
                    Using sdaDataAdapter = New SqlDataAdapter(scCommand)
                        dsDataSet = New clsDsPOSKitItemExclude
                        sdaDataAdapter.Fill(dsDataSet, "POSKitItemExclude")
                    End Using
                End Using

            Catch expError As System.Threading.ThreadAbortException

#Region "Rethrow ThreadAbortException"

                ' report the exception
                objPerformanceTrace.Exception(expError)

                ' rethrow the exception
                Throw

#End Region

            Catch exp As Exception

#Region "Handle Exceptions"

                ' report the exception
                objPerformanceTrace.Exception(exp)

                ' throw an application exception
                Throw New ApplicationException("clsDbPOSKitItemExclude.GetRecord: " & _
                    "Error retrieving data from table ""POSKitItemExclude"": " & exp.Message, exp)

#End Region

            End Try

            ' return the dataset
            Return dsDataSet

        End Using

    End Function

    ' get a data as record for the specified where paramters
    Friend Shared Function GetRecordLike(ByVal scConnection As SqlClient.SqlConnection, _
                                            ByVal stTransaction As SqlClient.SqlTransaction, _
                                            ByVal ParamArray aspParams As SqlParameter()) As clsDsPOSKitItemExclude

        ' Applies the same LIKE rule as GetDataSetLike. A pattern can match several rows, and the
        ' count is not checked.
        Using objPerformanceTrace As New TraceObject

#Region "Declare Variables"

            Dim dsDataSet As clsDsPOSKitItemExclude
            Dim strPart As String
            Dim strSQL As String
            Dim aspParam As SqlParameter
            Dim aslParams As New List(Of String)

#End Region

            Try

                ' add the select statement
                strSQL = "SELECT [POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified] FROM [POSKitItemExclude]"

                ' loop through the parameters constructing the WHERE clause
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    If TypeOf aspParam.Value Is String Then
                        strPart = "[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & aspParam.ParameterName
                    Else
                        strPart = "[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName
                    End If
                    aslParams.Add(strPart)
                Next aspParam

                ' check if any where clause has been implemented
                If aslParams.Count > 0 Then
                    strSQL &= " WHERE " & Join(aslParams.ToArray, " AND ")
                End If

                ' create the command and add the parameters
                Using scCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 5
                    scCommand.Parameters.AddRange(aspParams)

                    ' create a data adapter using the command and fill a dataset
                    Using sdaDataAdapter = New SqlDataAdapter(scCommand)
                        dsDataSet = New clsDsPOSKitItemExclude
                        sdaDataAdapter.Fill(dsDataSet, "POSKitItemExclude")
                    End Using
                End Using

            Catch expError As System.Threading.ThreadAbortException

#Region "Rethrow ThreadAbortException"

                ' report the exception
                objPerformanceTrace.Exception(expError)

                ' rethrow the exception
                Throw

#End Region

            Catch exp As Exception

#Region "Handle Exceptions"

                ' report the exception
                objPerformanceTrace.Exception(exp)

                ' throw an application exception
                Throw New ApplicationException("clsDbPOSKitItemExclude.GetRecord: " & _
                    "Error retrieving data from table ""POSKitItemExclude"": " & exp.Message, exp)

#End Region

            End Try

            ' return the dataset
            Return dsDataSet

        End Using

    End Function

    ' get a data set for the whole table
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet)

        ' Opens its own connection from g_strConnectionString with no transaction, so it runs
        ' outside any transaction a caller holds. Rows are added to dsDataSet's existing
        ' POSKitItemExclude table. Where that table has a primary key, rows with a matching key
        ' are refreshed; without one, a repeated Fill appends duplicates.
        Using objPerformanceTrace As New TraceObject

#Region "Declare Variables"

            Dim strSQL As String

#End Region

            Try

                ' add the select statement
                strSQL = "SELECT [POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified] FROM [POSKitItemExclude]"

                ' create the connection and open it
                Using scConnection = New SqlConnection(g_strConnectionString)
                    ' The Using block closes this connection even when Fill throws.
                    scConnection.Open()

                    ' create the command
                    Using scCommand = New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 5

                        ' create a data adapter using the command and fill a dataset
                        Using sdaDataAdapter = New SqlDataAdapter(scCommand)
                            sdaDataAdapter.Fill(dsDataSet, "POSKitItemExclude")
                        End Using
                    End Using

                    ' close the connection
                    scConnection.Close()
                End Using

            Catch expError As System.Threading.ThreadAbortException

#Region "Rethrow ThreadAbortException"

                ' report the exception
                objPerformanceTrace.Exception(expError)

                ' rethrow the exception
                Throw

#End Region

            Catch exp As Exception

#Region "Handle Exceptions"

                ' report the exception
                objPerformanceTrace.Exception(exp)

                ' throw an application exception
                Throw New ApplicationException("clsDbPOSKitItemExclude.Fill: " & _
                    "Error retrieving data from table ""POSKitItemExclude"": " & exp.Message, exp)

#End Region

            End Try

        End Using

    End Sub

    ' get a data set for the whole table sorted
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String)

        ' Reads the whole table sorted by strOrderBy on a new connection outside any caller's
        ' transaction. It merges into dsDataSet the same way as Fill.
        Using objPerformanceTrace As New TraceObject

#Region "Declare Variables"

            Dim strSQL As String

#End Region

            Try

                ' add the select statement
                strSQL = "SELECT [POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified] FROM [POSKitItemExclude] ORDER BY " & CheckOrderBy(strOrderBy)

                ' create the connection and open it
                Using scConnection = New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    ' create the command
                    Using scCommand = New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 5

                        ' create a data adapter using the command and fill a dataset
                        Using sdaDataAdapter = New SqlDataAdapter(scCommand)
                            sdaDataAdapter.Fill(dsDataSet, "POSKitItemExclude")
                        End Using
                    End Using

                    ' close the connection
                    scConnection.Close()
                End Using

            Catch expError As System.Threading.ThreadAbortException

#Region "Rethrow ThreadAbortException"

                ' report the exception
                objPerformanceTrace.Exception(expError)

                ' rethrow the exception
                Throw

#End Region

            Catch exp As Exception

#Region "Handle Exceptions"

                ' report the exception
                objPerformanceTrace.Exception(exp)

                ' throw an application exception
                Throw New ApplicationException("clsDbPOSKitItemExclude.Fill: " & _
                    "Error retrieving data from table ""POSKitItemExclude"": " & exp.Message, exp)

#End Region

            End Try

        End Using

    End Sub

    ' get a data set specified by parameters
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams As SqlParameter())

        ' Applies the same equality filter as GetDataSet, but on a new connection outside any
        ' caller's transaction. Rows merge into dsDataSet the same way as Fill.
        Using objPerformanceTrace As New TraceObject

#Region "Declare Variables"

            Dim strSQL As String
            Dim strPart As String
            Dim aspParam As SqlParameter
            Dim aslParams As New List(Of String)

#End Region

            Try

                ' add the select statement
                strSQL = "SELECT [POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified] FROM [POSKitItemExclude]"

                ' loop through the parameters constructing the WHERE clause
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    strPart = "[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName
                    aslParams.Add(strPart)
                Next aspParam

                ' check if any where clause has been implemented
                If aslParams.Count > 0 Then
                    strSQL &= " WHERE " & Join(aslParams.ToArray, " AND ")
                End If

                ' create the connection and open it
                Using scConnection = New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    ' create the command and add the parameters
                    Using scCommand = New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 5
                        scCommand.Parameters.AddRange(aspParams)

                        ' create a data adapter using the command and fill a dataset
                        Using sdaDataAdapter = New SqlDataAdapter(scCommand)
                            sdaDataAdapter.Fill(dsDataSet, "POSKitItemExclude")
                        End Using
                    End Using

                    ' close the connection
                    scConnection.Close()
                End Using

            Catch expError As System.Threading.ThreadAbortException

#Region "Rethrow ThreadAbortException"

                ' report the exception
                objPerformanceTrace.Exception(expError)

                ' rethrow the exception
                Throw

#End Region

            Catch exp As Exception

#Region "Handle Exceptions"

                ' report the exception
                objPerformanceTrace.Exception(exp)

                ' throw an application exception
                Throw New ApplicationException("clsDbPOSKitItemExclude.Fill: " & _
                    "Error retrieving data from table ""POSKitItemExclude"": " & exp.Message, exp)

#End Region

            End Try

        End Using

    End Sub

    ' get a data set specified by parameters
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams As SqlParameter())

        ' Applies the equality filter and sort of GetDataSetSort on a new connection, merging into
        ' dsDataSet the same way as Fill.
        Using objPerformanceTrace As New TraceObject

#Region "Declare Variables"

            Dim strSQL As String
            Dim strPart As String
            Dim aspParam As SqlParameter
            Dim aslParams As New List(Of String)

#End Region

            Try

                ' add the select statement
                strSQL = "SELECT [POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified] FROM [POSKitItemExclude]"

                ' loop through the parameters constructing the WHERE clause
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    strPart = "[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName
                    aslParams.Add(strPart)
                Next aspParam

                ' check if any where clause has been implemented
                If aslParams.Count > 0 Then
                    strSQL &= " WHERE " & Join(aslParams.ToArray, " AND ")
                End If

                ' add the order by clause
                strSQL &= " ORDER BY " & CheckOrderBy(strOrderBy)

                ' create the connection and open it
                Using scConnection = New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    ' create the command and add the parameters
                    Using scCommand = New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 5
                        scCommand.Parameters.AddRange(aspParams)

                        ' create a data adapter using the command and fill a dataset
                        Using sdaDataAdapter = New SqlDataAdapter(scCommand)
                            sdaDataAdapter.Fill(dsDataSet, "POSKitItemExclude")
                        End Using
                    End Using

                    ' close the connection
                    scConnection.Close()
                End Using

            Catch expError As System.Threading.ThreadAbortException

#Region "Rethrow ThreadAbortException"

                ' report the exception
                objPerformanceTrace.Exception(expError)

                ' rethrow the exception
                Throw

#End Region

            Catch exp As Exception

#Region "Handle Exceptions"

                ' report the exception
                objPerformanceTrace.Exception(exp)

                ' throw an application exception
                Throw New ApplicationException("clsDbPOSKitItemExclude.Fill: " & _
                    "Error retrieving data from table ""POSKitItemExclude"": " & exp.Message, exp)

#End Region

            End Try

        End Using

    End Sub

    ' get a data set specified by parameters
    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams As SqlParameter())

        ' Applies the LIKE rule of GetDataSetLike on a new connection, merging into dsDataSet the
        ' same way as Fill.
        Using objPerformanceTrace As New TraceObject

#Region "Declare Variables"

            Dim strSQL As String
            Dim strPart As String
            Dim aspParam As SqlParameter
            Dim aslParams As New List(Of String)

#End Region

            Try

                ' add the select statement
                strSQL = "SELECT [POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified] FROM [POSKitItemExclude]"

                ' loop through the parameters constructing the WHERE clause
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    If TypeOf aspParam.Value Is String Then
                        strPart = "[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & aspParam.ParameterName
                    Else
                        strPart = "[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName
                    End If
                    aslParams.Add(strPart)
                Next aspParam

                ' check if any where clause has been implemented
                If aslParams.Count > 0 Then
                    strSQL &= " WHERE " & Join(aslParams.ToArray, " AND ")
                End If

                ' create the connection and open it
                Using scConnection = New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    ' create the command and add the parameters
                    Using scCommand = New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 5
                        scCommand.Parameters.AddRange(aspParams)

                        ' create a data adapter using the command and fill a dataset
                        Using sdaDataAdapter = New SqlDataAdapter(scCommand)
                            sdaDataAdapter.Fill(dsDataSet, "POSKitItemExclude")
                        End Using
                    End Using

                    ' close the connection
                    scConnection.Close()
                End Using

            Catch expError As System.Threading.ThreadAbortException

#Region "Rethrow ThreadAbortException"

                ' report the exception
                objPerformanceTrace.Exception(expError)

                ' rethrow the exception
                Throw

#End Region

            Catch exp As Exception

#Region "Handle Exceptions"

                ' report the exception
                objPerformanceTrace.Exception(exp)

                ' throw an application exception
                Throw New ApplicationException("clsDbPOSKitItemExclude.Fill: " & _
                    "Error retrieving data from table ""POSKitItemExclude"": " & exp.Message, exp)

#End Region

            End Try

        End Using

    End Sub

    ' check that an order by clause only names columns of the table with an optional direction
    Private Shared Function CheckOrderBy(ByVal strOrderBy As String) As String

        ' This list must name the same columns as the SELECT statements in this class; a column
        ' missing here can never be sorted on.
        Dim astrColumns As String() = {"POSKitItemExcludeID", "POSKitItemID", "ProductCode", "POSKitItemExcludeIsActive", "POSKitItemExcludeCreated", "POSKitItemExcludeModified"}
        Dim astrWords As String()
        Dim strColumn As String
        Dim blnValid As Boolean

        ' Nothing or an empty string gives "(SELECT NULL)", which the Sort methods append after
        ' " ORDER BY " so the rows come back in no set order.
        If String.IsNullOrEmpty(strOrderBy) Then
            Return "(SELECT NULL)"
        End If

        ' Each comma-separated item is checked on its own. A trailing comma, as in "ProductCode,",
        ' gives an empty item with no words, which is rejected.
        For Each strItem As String In strOrderBy.Split(","c)
            ' Only spaces and tabs separate words inside an item. Trim removes white space of any
            ' kind at the ends, but a line break between column and direction leaves one word that
            ' matches no column.
            astrWords = strItem.Trim.Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
            ' Each item must be one word (a column) or two words (a column and a direction).
            ' "ProductCode DESC, [POSKitItemID]" passes; "ProductCode DESC, Name" fails on Name,
            ' and three words fail outright.
            blnValid = astrWords.Length = 1 OrElse astrWords.Length = 2
            If blnValid Then
                strColumn = astrWords(0)
                ' Only one surrounding pair of brackets is stripped, so "[ProductCode]" is checked
                ' as "ProductCode". "[]" has length 2, keeps its brackets and fails the lookup, as
                ' does "[ProductCode" with only one bracket.
                If strColumn.StartsWith("[") AndAlso strColumn.EndsWith("]") AndAlso strColumn.Length > 2 Then
                    strColumn = strColumn.Substring(1, strColumn.Length - 2)
                End If
                ' Case is ignored, so "productcode" passes, but the text written by the caller is
                ' what goes into the SQL.
                blnValid = astrColumns.Contains(strColumn, StringComparer.OrdinalIgnoreCase)
                If blnValid AndAlso astrWords.Length = 2 Then
                    blnValid = String.Equals(astrWords(1), "ASC", StringComparison.OrdinalIgnoreCase) OrElse _
                        String.Equals(astrWords(1), "DESC", StringComparison.OrdinalIgnoreCase)
                End If
            End If
            If Not blnValid Then
                ' This is thrown inside the calling method's Try, so it reaches the caller wrapped
                ' in a second ApplicationException.
                Throw New ApplicationException("Invalid order by clause: " & strOrderBy)
            End If
        Next

        ' The input is returned as given, not rebuilt from the checked parts, so its original
        ' spacing, casing and brackets are what reach the SQL.
        Return strOrderBy

    End Function

#End Region


End Class
