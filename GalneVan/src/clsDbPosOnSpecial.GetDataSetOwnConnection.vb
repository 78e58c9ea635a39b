' Reads rows of the PosOnSpecial table into typed ADO.NET containers, always selecting the same
' seven columns. Each method builds its SELECT text, optionally adds a WHERE clause made from the
' caller's SqlParameters (the column name is taken from each parameter name and compared with = or
' LIKE), optionally adds an ORDER BY that IsSafeOrderBy must accept, and runs it with a 60 second
' timeout. The GetDataSet and GetRecord methods open their own connection from
' g_strConnectionString and return a filled clsDsPosOnSpecial. The GetDataRow methods run on a
' connection the caller supplies and return only the first row, or Nothing when no row comes back.
' Every method runs inside a TraceObject and reports exceptions to it before rethrowing.
Option Strict On
Option Explicit On

Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbPosOnSpecial

#Region "Select..."

#Region "GetDataSet..."
	'''<summary>
	'''Retrieve all records in the table PosOnSpecial and return a reference 
	'''to the strongly typed local DataSet object clsDsPosOnSpecial
	'''</summary>
	''' <param name="aspParams">Optional filter SqlParameters to filter results </param>
	Friend Shared Function GetDataSet(ParamArray aspParams() As SqlParameter) As clsDsPosOnSpecial
		
		' The trace object spans the whole query and is disposed on every exit path, whether the
		' method returns or throws, because the Try sits inside its Using block.
		Using otrace As New modPerformance.TraceObject()
			Try
				Dim lstrSql As String
                ' Holds one "[Column] = @Column" condition per caller parameter. The conditions
                ' are joined with AND below, so every filter must match for a row to be returned.
                Dim liParams As New List(Of String)

				'Get records from PosOnSpecial DB
				lstrSql = "SELECT [ID], [ProductCode], [DateStart], [DateEnd], [PriceIncTax], [Enabled], [IsDeleted] " & _
				          "FROM [PosOnSpecial]"

				'Optional query
				For Each lParam As System.Data.SqlClient.SqlParameter In aspParams
					' This check runs inside the Try, so a bad name is reported to the trace
					' object and reaches the caller wrapped in the generic ApplicationException
					' below, not as this exception by itself.
					If Not lParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & lParam.ParameterName)
					' The column name comes from the parameter name with '@' stripped from both
					' ends. For example, "@ProductCode" becomes "[ProductCode] = @ProductCode", so
					' each parameter must be named exactly after a column of PosOnSpecial, or SQL
					' Server rejects the query when it runs.
					liParams.Add("[" & lParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & lParam.ParameterName)
				Next
				' With no parameters the list stays empty and no WHERE is added, so the call
				' returns every row in the table. Two parameters give, for example, " WHERE
				' [ProductCode] = @ProductCode AND [Enabled] = @Enabled".
				If liParams.Count > 0 Then
					lstrSql &= " WHERE " & Join(liParams.ToArray, " AND ")
				End If

				'Execute query
				Using mscConnection As New SqlConnection(g_strConnectionString)
                    mscConnection.Open()
                    Using mscmdSelect As New SqlCommand(lstrSql, mscConnection)
                        ' CommandTimeout is measured in seconds. A query running longer than 60
                        ' seconds raises a SqlException, which is caught below and wrapped.
                        mscmdSelect.CommandTimeout = 60
                        ' The caller's own SqlParameter objects are attached to this command, and
                        ' their names must match the placeholders written into the WHERE text
                        ' above. A SqlParameter can belong to only one parameter collection, so
                        ' callers should create new parameter objects for each call.
                        mscmdSelect.Parameters.AddRange(aspParams)
                        Using mdaSelect As New SqlDataAdapter(mscmdSelect)
                            ' The result is held in the function-name variable. It is returned
                            ' only if Fill completes, because every failure path below throws
                            ' instead of returning.
                            GetDataSet = New clsDsPosOnSpecial()

                            'Fill records
                            mdaSelect.Fill(GetDataSet, "PosOnSpecial")
                        End Using
                    End Using
                    ' Close is called explicitly before the Using block disposes the connection.
                    ' The connection is owned by this method and never outlives the call.
                    mscConnection.Close()
                End Using

            Catch paEx As System.Threading.ThreadAbortException
                ' A thread abort is reported to the trace object and rethrown as it is, not
                ' wrapped, so callers still see a ThreadAbortException.
                Call otrace.Exception(paEx)
                Throw

            Catch pEx As Exception
                Call otrace.Exception(pEx)
                ' Every other failure, including the parameter-name check above, is rethrown as an
                ' ApplicationException. The message carries the original text, and the original
                ' exception is kept as InnerException for the full detail.
                Throw New ApplicationException("clsDbPosOnSpecial.GetDataSet: Error retrieving data from table ""PosOnSpecial"": " & pEx.Message, pEx)
            End Try
        End Using
	End Function
	
#End Region
	
#Region "GetDataSetSort..."
	'''<summary>
	'''Retrieve all records in the table PosOnSpecial and return a reference 
	'''to the strongly typed local DataSet object clsDsPosOnSpecial, ordered by OrderBy
	'''</summary>
	Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ParamArray aspParams() As SqlParameter) As clsDsPosOnSpecial
		
		' This method builds the same filtered query as GetDataSet with parameters, then adds an
		' ORDER BY taken from strOrderBy. The ORDER BY is checked only after the WHERE text has
		' been built.
		Using otrace As New modPerformance.TraceObject()
			Try
				Dim lstrSql As String
                Dim liParams As New List(Of String)

				'Get records from PosOnSpecial DB
				lstrSql = "SELECT [ID], [ProductCode], [DateStart], [DateEnd], [PriceIncTax], [Enabled], [IsDeleted] " & _
				          "FROM [PosOnSpecial]"

				'Optional query
				For Each lParam As System.Data.SqlClient.SqlParameter In aspParams
					If Not lParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & lParam.ParameterName)
					liParams.Add("[" & lParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & lParam.ParameterName)
				Next
				If liParams.Count > 0 Then
					lstrSql &= " WHERE " & Join(liParams.ToArray, " AND ")
				End If

				'order
				If Not IsSafeOrderBy(strOrderBy) Then Throw New ApplicationException("Invalid sort order: " & strOrderBy)
				' strOrderBy is pasted into the SQL text as it stands, since an ORDER BY cannot be
				' passed as a parameter. The IsSafeOrderBy check just above must therefore pass
				' first. A Nothing or empty value fails that check and throws, which makes a sort
				' order mandatory here.
				lstrSql &= " ORDER BY " & strOrderBy

				'Execute query
				Using mscConnection As New SqlConnection(g_strConnectionString)
                    mscConnection.Open()
                    Using mscmdSelect As New SqlCommand(lstrSql, mscConnection)
                        mscmdSelect.CommandTimeout = 60
                        mscmdSelect.Parameters.AddRange(aspParams)
                        Using mdaSelect As New SqlDataAdapter(mscmdSelect)
                            GetDataSetSort = New clsDsPosOnSpecial()

                            'Fill records
                            mdaSelect.Fill(GetDataSetSort, "PosOnSpecial")
                        End Using
                    End Using
                    mscConnection.Close()
                End Using

            Catch paEx As System.Threading.ThreadAbortException
                Call otrace.Exception(paEx)
                Throw

            Catch pEx As Exception
                Call otrace.Exception(pEx)
                Throw New ApplicationException("clsDbPosOnSpecial.GetDataSet: Error retrieving data from table ""PosOnSpecial"": " & pEx.Message, pEx)
            End Try
        End Using
	End Function
	
#End Region

#Region "GetDataSetLike..."
	'''<summary>
	'''Retrieve the records using LIKE in the table PosOnSpecial using the provided paramaters. Returns a reference 
	'''to the strongly typed local DataSet object clsDsPosOnSpecial
	'''</summary>
	''' <param name="aspParams">Optional filter SqlParameters to filter results </param>
	Friend Shared Function GetDataSetLike(ParamArray aspParams() As SqlParameter) As clsDsPosOnSpecial
		
		Using otrace As New modPerformance.TraceObject()
			Try
				Dim lstrSql As String
                Dim liParams As New List(Of String)

				'Get records from PosOnSpecial DB
				lstrSql = "SELECT [ID], [ProductCode], [DateStart], [DateEnd], [PriceIncTax], [Enabled], [IsDeleted] " & _
				          "FROM [PosOnSpecial]"

				'Optional query ("=" comparison for non-strings; "LIKE" comparison for strings)
				For Each lParam As System.Data.SqlClient.SqlParameter In aspParams
					If Not lParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & lParam.ParameterName)
					' Only parameters whose Value is a String get LIKE. Numbers, dates, booleans,
					' DBNull and Nothing all fall through to the = branch.
					If TypeOf lParam.Value Is String Then
						' No wildcards are added, so the caller puts % or _ into the value itself.
						' For example, a value of "AB%" on "@ProductCode" matches every code that
						' starts with "AB", while "AB" with no wildcard matches only the exact
						' code "AB".
						liParams.Add("[" & lParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & lParam.ParameterName)
					Else
						liParams.Add("[" & lParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & lParam.ParameterName)
					End If
				Next
				If liParams.Count > 0 Then
					lstrSql &= " WHERE " & Join(liParams.ToArray, " AND ")
				End If

				'Execute query
				Using mscConnection As New SqlConnection(g_strConnectionString)
                    mscConnection.Open()
                    Using mscmdSelect As New SqlCommand(lstrSql, mscConnection)
                        mscmdSelect.CommandTimeout = 60
                        mscmdSelect.Parameters.AddRange(aspParams)
                        Using mdaSelect As New SqlDataAdapter(mscmdSelect)
                            ' The typed dataset is filled into its table named "PosOnSpecial". The
                            ' source-table argument to Fill selects the table of that name in the
                            ' dataset.
                            GetDataSetLike = New clsDsPosOnSpecial()

                            'Fill records
                            mdaSelect.Fill(GetDataSetLike, "PosOnSpecial")
                        End Using
                    End Using
                    mscConnection.Close()
                End Using

            Catch paEx As System.Threading.ThreadAbortException
                Call otrace.Exception(paEx)
                Throw

            Catch pEx As Exception
                Call otrace.Exception(pEx)
                Throw New ApplicationException("clsDbPosOnSpecial.GetDataSet: Error retrieving data from table ""PosOnSpecial"": " & pEx.Message, pEx)
            End Try
        End Using
	End Function
	
#End Region

#Region "GetDataSetLikeSort..."
	'''<summary>
	'''Retrieve the records using LIKE in the table PosOnSpecial using the provided paramaters. Returns a reference 
	'''to the strongly typed local DataSet object clsDsPosOnSpecial
	'''</summary>
	''' <param name="aspParams">Optional filter SqlParameters to filter results </param>
	Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ParamArray aspParams() As SqlParameter) As clsDsPosOnSpecial
		
		Using otrace As New modPerformance.TraceObject()
			Try
				Dim lstrSql As String
                Dim liParams As New List(Of String)

				'Get records from PosOnSpecial DB
				lstrSql = "SELECT [ID], [ProductCode], [DateStart], [DateEnd], [PriceIncTax], [Enabled], [IsDeleted] " & _
				          "FROM [PosOnSpecial]"

				'Optional query ("=" comparison for non-strings; "LIKE" comparison for strings)
				For Each lParam As System.Data.SqlClient.SqlParameter In aspParams
					If Not lParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & lParam.ParameterName)
					' The comparison is chosen per parameter, so = and LIKE conditions can be
					' mixed in one WHERE clause. For example, a String "@ProductCode" with an
					' Integer "@ID" gives "[ProductCode] LIKE @ProductCode AND [ID] = @ID".
					If TypeOf lParam.Value Is String Then
						liParams.Add("[" & lParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & lParam.ParameterName)
					Else
						liParams.Add("[" & lParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & lParam.ParameterName)
					End If
				Next
				If liParams.Count > 0 Then
					lstrSql &= " WHERE " & Join(liParams.ToArray, " AND ")
				End If

				'order
				If Not IsSafeOrderBy(strOrderBy) Then Throw New ApplicationException("Invalid sort order: " & strOrderBy)
				' The ORDER BY is added after the LIKE/= WHERE clause, and strOrderBy must have
				' passed IsSafeOrderBy first, just as in GetDataSetSort.
				lstrSql &= " ORDER BY " & strOrderBy

				'Execute query
				Using mscConnection As New SqlConnection(g_strConnectionString)
                    mscConnection.Open()
                    Using mscmdSelect As New SqlCommand(lstrSql, mscConnection)
                        mscmdSelect.CommandTimeout = 60
                        mscmdSelect.Parameters.AddRange(aspParams)
                        Using mdaSelect As New SqlDataAdapter(mscmdSelect)
                            GetDataSetLikeSort = New clsDsPosOnSpecial()

                            'Fill records
                            mdaSelect.Fill(GetDataSetLikeSort, "PosOnSpecial")
                        End Using
                    End Using
                    mscConnection.Close()
                End Using

            Catch paEx As System.Threading.ThreadAbortException
                Call otrace.Exception(paEx)
                Throw

            Catch pEx As Exception
                Call otrace.Exception(pEx)
                Throw New ApplicationException("clsDbPosOnSpecial.GetDataSet: Error retrieving data from table ""PosOnSpecial"": " & pEx.Message, pEx)
            End Try
        End Using
	End Function
	
#End Region

#Region "GetDataSet... OF ID"
	'''<summary>
	'''Retrieve all records in the table PosOnSpecial OF A PARTICULAR ID 
	'''and return a reference to the strongly typed local DataSet object clsDsPosOnSpecial
	'''</summary>
	Friend Shared Function GetDataSet(ByVal intID As Integer) As clsDsPosOnSpecial
		
		' The ID overload uses a fixed WHERE on [ID] instead of caller-built conditions, so the
		' parameter-name checks are not needed here.
		Using otrace As New modPerformance.TraceObject()
			Try
				Dim lstrSql As String

				'Get records from PosOnSpecial DB
				lstrSql = "SELECT [ID], [ProductCode], [DateStart], [DateEnd], [PriceIncTax], [Enabled], [IsDeleted] " & _
				          "FROM [PosOnSpecial] WHERE [ID] = @ID"

				'Execute query
				Using mscConnection As New SqlConnection(g_strConnectionString)
                    mscConnection.Open()
                    Using mscmdSelect As New SqlCommand(lstrSql, mscConnection)
                        mscmdSelect.CommandTimeout = 60
                        ' AddWithValue infers the SQL type from the Integer argument. The name
                        ' "@ID" must match the placeholder in the SQL text above.
                        mscmdSelect.Parameters.AddWithValue("@ID", intID)
                        Using mdaSelect As New SqlDataAdapter(mscmdSelect)
                            GetDataSet = New clsDsPosOnSpecial()

                            'Fill records
                            mdaSelect.Fill(GetDataSet, "PosOnSpecial")
                        End Using
                    End Using
                    mscConnection.Close()
                End Using

            Catch paEx As System.Threading.ThreadAbortException
                Call otrace.Exception(paEx)
                Throw

            Catch pEx As Exception
                Call otrace.Exception(pEx)
                Throw New ApplicationException("clsDbPosOnSpecial.GetDataSet: Error retrieving data from table ""PosOnSpecial"": " & pEx.Message, pEx)
            End Try
        End Using
	End Function
	
#End Region
	
#Region "GetDataSetSort... OF ID"
	'''<summary>
	'''Retrieve all records in the table PosOnSpecial OF A PARTICULAR ID 
	'''and return a reference to the strongly typed local DataSet object clsDsPosOnSpecial, ordered by OrderBy
	'''</summary>
	Friend Shared Function GetDataSetSort(ByVal strOrderBy As String , ByVal intID As Integer) As clsDsPosOnSpecial
		
		Using otrace As New modPerformance.TraceObject()
			Try
				Dim lstrSql As String

				'Get records from PosOnSpecial DB
				If Not IsSafeOrderBy(strOrderBy) Then Throw New ApplicationException("Invalid sort order: " & strOrderBy)
                ' The sort order is validated before the SQL text is built. An invalid value
                ' therefore throws before any connection is opened, and the resulting exception is
                ' wrapped like any other failure.
                lstrSql = "SELECT [ID], [ProductCode], [DateStart], [DateEnd], [PriceIncTax], [Enabled], [IsDeleted] " & _
				          "FROM [PosOnSpecial] WHERE [ID] = @ID ORDER BY " & strOrderBy

				'Execute query
				Using mscConnection As New SqlConnection(g_strConnectionString)
                    mscConnection.Open()
                    Using mscmdSelect As New SqlCommand(lstrSql, mscConnection)
                        mscmdSelect.CommandTimeout = 60
                        mscmdSelect.Parameters.AddWithValue("@ID", intID)
                        Using mdaSelect As New SqlDataAdapter(mscmdSelect)
                            GetDataSetSort = New clsDsPosOnSpecial()

                            'Fill records
                            mdaSelect.Fill(GetDataSetSort, "PosOnSpecial")
                        End Using
                    End Using
                    mscConnection.Close()
                End Using

            Catch paEx As System.Threading.ThreadAbortException
                Call otrace.Exception(paEx)
                Throw

            Catch pEx As Exception
                Call otrace.Exception(pEx)
                Throw New ApplicationException("clsDbPosOnSpecial.GetDataSet: Error retrieving data from table ""PosOnSpecial"": " & pEx.Message, pEx)
            End Try
        End Using
	End Function
#End Region
	
#End Region

#Region "GetRecord..."

#Region "GetRecord... OF ID"
	'''<summary>
	'''Retrieve the record in the table PosOnSpecial OF A PARTICULAR ID 
	'''and return a reference to the strongly typed local DataSet object clsDsPosOnSpecial
	'''</summary>
	Friend Shared Function GetRecord(ByVal intID As Integer) As clsDsPosOnSpecial
		
		' The query and result are the same as in the Integer GetDataSet overload. The only
		' difference is that an error message reports the method as GetRecord.
		Using otrace As New modPerformance.TraceObject()
			Try
				Dim lstrSql As String

				'Get records from PosOnSpecial DB
				lstrSql = "SELECT [ID], [ProductCode], [DateStart], [DateEnd], [PriceIncTax], [Enabled], [IsDeleted] " & _
				          "FROM [PosOnSpecial] WHERE [ID] = @ID"

				'Execute query
				Using mscConnection As New SqlConnection(g_strConnectionString)
                    mscConnection.Open()
                    Using mscmdSelect As New SqlCommand(lstrSql, mscConnection)
                        mscmdSelect.CommandTimeout = 60
                        ' If no row has this ID, Fill adds no rows, and the method returns an
                        ' empty dataset instead of Nothing.
                        mscmdSelect.Parameters.AddWithValue("@ID", intID)
                        Using mdaSelect As New SqlDataAdapter(mscmdSelect)
                            GetRecord = New clsDsPosOnSpecial()

                            'Fill records
                            mdaSelect.Fill(GetRecord, "PosOnSpecial")
                        End Using
                    End Using
                    mscConnection.Close()
                End Using

            Catch paEx As System.Threading.ThreadAbortException
                Call otrace.Exception(paEx)
                Throw

            Catch pEx As Exception
                Call otrace.Exception(pEx)
                ' The wrapped message names GetRecord, so traces can tell this path apart from the
                ' GetDataSet methods that run the same query.
                Throw New ApplicationException("clsDbPosOnSpecial.GetRecord: Error retrieving data from table ""PosOnSpecial"": " & pEx.Message, pEx)
            End Try
        End Using
	End Function
#End Region
	
#Region "GetRecord..."
	'''<summary>
	'''Retrieve the single record in the table PosOnSpecial using the provided paramaters. Returns a reference 
	'''to the strongly typed local DataSet object clsDsPosOnSpecial
	'''</summary>
	''' <param name="aspParams">Filter SqlParameters to filter results </param>
	Friend Shared Function GetRecord(ParamArray aspParams() As SqlParameter) As clsDsPosOnSpecial
		
		' The WHERE clause is built with = exactly as in GetDataSet with parameters. Every row
		' that matches goes into the dataset, and nothing in this method limits the result to one
		' row.
		Using otrace As New modPerformance.TraceObject()
			Try
				Dim lstrSql As String
                Dim liParams As New List(Of String)

				'Get records from PosOnSpecial DB
				lstrSql = "SELECT [ID], [ProductCode], [DateStart], [DateEnd], [PriceIncTax], [Enabled], [IsDeleted] " & _
				          "FROM [PosOnSpecial]"

				'Optional query
				For Each lParam As System.Data.SqlClient.SqlParameter In aspParams
					If Not lParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & lParam.ParameterName)
					' With no parameters, no WHERE clause is added, so every row of the table is
					' loaded.
					liParams.Add("[" & lParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & lParam.ParameterName)
				Next
				If liParams.Count > 0 Then
					lstrSql &= " WHERE " & Join(liParams.ToArray, " AND ")
				End If

				'Execute query
				Using mscConnection As New SqlConnection(g_strConnectionString)
                    mscConnection.Open()
                    Using mscmdSelect As New SqlCommand(lstrSql, mscConnection)
                        mscmdSelect.CommandTimeout = 60
                        ' The same parameter objects that produced the WHERE text are attached
                        ' here, so names and values stay matched one to one.
                        mscmdSelect.Parameters.AddRange(aspParams)
                        Using mdaSelect As New SqlDataAdapter(mscmdSelect)
                            GetRecord = New clsDsPosOnSpecial()

                            'Fill records
                            mdaSelect.Fill(GetRecord, "PosOnSpecial")
                        End Using
                    End Using
                    mscConnection.Close()
                End Using

            Catch paEx As System.Threading.ThreadAbortException
                Call otrace.Exception(paEx)
                Throw

            Catch pEx As Exception
                Call otrace.Exception(pEx)
                Throw New ApplicationException("clsDbPosOnSpecial.GetRecord: Error retrieving data from table ""PosOnSpecial"": " & pEx.Message, pEx)
            End Try
        End Using
	End Function
	
#End Region
	
#Region "GetRecordLike..."
	'''<summary>
	'''Retrieve a single record using LIKE in the table PosOnSpecial using the provided paramaters. Returns a reference 
	'''to the strongly typed local DataSet object clsDsPosOnSpecial
	'''</summary>
	''' <param name="aspParams">Optional filter SqlParameters to filter results </param>
	Friend Shared Function GetRecordLike(ParamArray aspParams() As SqlParameter) As clsDsPosOnSpecial
		
		Using otrace As New modPerformance.TraceObject()
			Try
				Dim lstrSql As String
                Dim liParams As New List(Of String)

				'Get records from PosOnSpecial DB
				lstrSql = "SELECT [ID], [ProductCode], [DateStart], [DateEnd], [PriceIncTax], [Enabled], [IsDeleted] " & _
				          "FROM [PosOnSpecial]"

				'Optional query ("=" comparison for non-strings; "LIKE" comparison for strings)
				For Each lParam As System.Data.SqlClient.SqlParameter In aspParams
					If Not lParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & lParam.ParameterName)
					' The choice between LIKE and = follows the same rule as GetDataSetLike, based
					' on whether Value is a String.
					If TypeOf lParam.Value Is String Then
						liParams.Add("[" & lParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & lParam.ParameterName)
					Else
						liParams.Add("[" & lParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & lParam.ParameterName)
					End If
				Next
				If liParams.Count > 0 Then
					lstrSql &= " WHERE " & Join(liParams.ToArray, " AND ")
				End If

				'Execute query
				Using mscConnection As New SqlConnection(g_strConnectionString)
                    mscConnection.Open()
                    Using mscmdSelect As New SqlCommand(lstrSql, mscConnection)
                        mscmdSelect.CommandTimeout = 60
                        mscmdSelect.Parameters.AddRange(aspParams)
                        Using mdaSelect As New SqlDataAdapter(mscmdSelect)
                            GetRecordLike = New clsDsPosOnSpecial()

                            'Fill records
                            mdaSelect.Fill(GetRecordLike, "PosOnSpecial")
                        End Using
                    End Using
                    mscConnection.Close()
                End Using

            Catch paEx As System.Threading.ThreadAbortException
                Call otrace.Exception(paEx)
                Throw

            Catch pEx As Exception
                Call otrace.Exception(pEx)
                ' Failures are reported under the GetRecord name, the same as the other GetRecord
                ' methods.
                Throw New ApplicationException("clsDbPosOnSpecial.GetRecord: Error retrieving data from table ""PosOnSpecial"": " & pEx.Message, pEx)
            End Try
        End Using
	End Function
	
#End Region
	
#End Region

#Region "GetDataRow...   (returns a data row from the DB)"

#Region "GetDataRow..."

    '''<summary>
    '''Returns the First data row from the PosOnSpecial table, or Nothing if error or no row
    '''</summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection) As clsDbPosOnSpecial.clsDrPosOnSpecial

        ' The GetDataRow methods work on a connection supplied by the caller and never open, close
        ' or dispose it themselves. The caller keeps ownership of that connection and of any
        ' transaction on it.
        Using otrace As New modPerformance.TraceObject()

            ' Nothing is set up front and stays the result when the query returns no rows.
            ' Exceptions do not return Nothing, because the Catch blocks rethrow them.
            GetDataRow = Nothing

            Try
                Dim lstrSql As String

                'Get records from PosOnSpecial DB
                lstrSql = "SELECT [ID], [ProductCode], [DateStart], [DateEnd], [PriceIncTax], [Enabled], [IsDeleted] " & _
                          "FROM [PosOnSpecial]"

                'Execute query
                Using mscmdSelect As New SqlCommand(lstrSql, scConnection)
                    ' The caller's connection is used as it stands. If it is closed,
                    ' SqlDataAdapter.Fill opens it for this query and closes it again afterwards.
                    ' If it is open, it is left open.
                    mscmdSelect.CommandTimeout = 60

                    ' Rows go into a new typed table, not a dataset, and the Using block disposes
                    ' the adapter and the table when the method ends.
                    Using mdaSelect As New SqlDataAdapter(mscmdSelect)
                        Using lDt As New clsDbPosOnSpecial.clsDtPosOnSpecial()

                            'Fill records
                            mdaSelect.Fill(lDt)

                            ' There is no ORDER BY, so which row comes first depends on the order
                            ' SQL Server returns, and that order is not guaranteed to stay the
                            ' same between calls. Any rows after the first are discarded.
                            If lDt.Rows.Count > 0 Then
                                ' The cast to clsDrPosOnSpecial relies on clsDtPosOnSpecial
                                ' creating rows of that type.
                                GetDataRow = DirectCast(lDt.Rows(0), clsDbPosOnSpecial.clsDrPosOnSpecial)
                            End If

                        End Using
                    End Using
                End Using

			Catch paEx As System.Threading.ThreadAbortException
				Call otrace.Exception(paEx)
				Throw
				
			Catch pEx As Exception
				Call otrace.Exception(pEx)
                ' Every failure, including one from an unusable connection, is wrapped with the
                ' GetDataRow name and the original exception as InnerException.
                Throw New ApplicationException("clsDbPosOnSpecial.GetDataRow: Error retrieving data from table ""PosOnSpecial"": " & pEx.Message, pEx)

            End Try
        End Using
    End Function

#End Region

#Region "GetDataRow... WHERE..."

    '''<summary>
    '''Returns the First data row from the PosOnSpecial table using the bound parameters, or Nothing if error or no row
    '''</summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection , ParamArray aspParams As SqlParameter()) As clsDbPosOnSpecial.clsDrPosOnSpecial
        
        Using otrace As New modPerformance.TraceObject()

            ' Nothing is the result only when no row matches the filters. Errors still throw.
            GetDataRow = Nothing

            Try
                Dim lstrSql As String
                Dim liParams As New List(Of String)

                'Get records from PosOnSpecial DB
                lstrSql = "SELECT [ID], [ProductCode], [DateStart], [DateEnd], [PriceIncTax], [Enabled], [IsDeleted] " & _
                          "FROM [PosOnSpecial]"

                'Optional query
                For Each lParam As System.Data.SqlClient.SqlParameter In aspParams
                    ' The '@' rule and the column-name mapping are the same as in the dataset
                    ' methods, so, for example, "@ID" filters on [ID].
                    If Not lParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & lParam.ParameterName)
                    liParams.Add("[" & lParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & lParam.ParameterName)
                Next
                If liParams.Count > 0 Then
                    lstrSql &= " WHERE " & Join(liParams.ToArray, " AND ")
                End If

                'Execute query
                Using mscmdSelect As New SqlCommand(lstrSql, scConnection)
                    mscmdSelect.CommandTimeout = 60
                    ' These are the caller's parameter objects. They are attached to this command,
                    ' which runs on the caller's connection.
                    mscmdSelect.Parameters.AddRange(aspParams)

                    Using mdaSelect As New SqlDataAdapter(mscmdSelect)
                        Using lDt As New clsDbPosOnSpecial.clsDtPosOnSpecial()

                            'Fill records
                            mdaSelect.Fill(lDt)

                            If lDt.Rows.Count > 0 Then
                                ' When several rows match the filters, only the first one returned
                                ' by the server is kept.
                                GetDataRow = DirectCast(lDt.Rows(0), clsDbPosOnSpecial.clsDrPosOnSpecial)
                            End If

                        End Using
                    End Using
                End Using

			Catch paEx As System.Threading.ThreadAbortException
				Call otrace.Exception(paEx)
				Throw
				
			Catch pEx As Exception
				Call otrace.Exception(pEx)
                Throw New ApplicationException("clsDbPosOnSpecial.GetDataRow: Error retrieving data from table ""PosOnSpecial"": " & pEx.Message, pEx)

            End Try
        End Using
    End Function

#End Region

#Region "GetDataRowLike... WHERE..."

    '''<summary>
    '''Returns the First data row from the PosOnSpecial table using the bound parameters, or Nothing if error or no row
    '''</summary>
    Friend Shared Function GetDataRowLike(ByVal scConnection As SqlConnection , ParamArray aspParams As SqlParameter()) As clsDbPosOnSpecial.clsDrPosOnSpecial
        
        Using otrace As New modPerformance.TraceObject()

            ' The LIKE variant uses the same first-row and Nothing rules as GetDataRow with
            ' parameters.
            GetDataRowLike = Nothing

            Try
                Dim lstrSql As String
                Dim liParams As New List(Of String)

                'Get records from PosOnSpecial DB
                lstrSql = "SELECT [ID], [ProductCode], [DateStart], [DateEnd], [PriceIncTax], [Enabled], [IsDeleted] " & _
                          "FROM [PosOnSpecial]"

                'Optional query
                For Each lParam As System.Data.SqlClient.SqlParameter In aspParams
                    If Not lParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & lParam.ParameterName)
                    ' String values use LIKE with whatever wildcards the caller put in them. All
                    ' other values use =.
                    If TypeOf lParam.Value Is String Then
                        liParams.Add("[" & lParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & lParam.ParameterName)
                    Else
                        liParams.Add("[" & lParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & lParam.ParameterName)
                    End If
                Next
                If liParams.Count > 0 Then
                    lstrSql &= " WHERE " & Join(liParams.ToArray, " AND ")
                End If

                'Execute query
                Using mscmdSelect As New SqlCommand(lstrSql, scConnection)
                    mscmdSelect.CommandTimeout = 60
                    mscmdSelect.Parameters.AddRange(aspParams)

                    Using mdaSelect As New SqlDataAdapter(mscmdSelect)
                        Using lDt As New clsDbPosOnSpecial.clsDtPosOnSpecial()

                            'Fill records
                            mdaSelect.Fill(lDt)

                            ' A wildcard pattern may match many rows, but only the first one
                            ' returned is passed back.
                            If lDt.Rows.Count > 0 Then
                                GetDataRowLike = DirectCast(lDt.Rows(0), clsDbPosOnSpecial.clsDrPosOnSpecial)
                            End If

                        End Using
                    End Using
                End Using

			Catch paEx As System.Threading.ThreadAbortException
				Call otrace.Exception(paEx)
				Throw
				
			Catch pEx As Exception
				Call otrace.Exception(pEx)
                ' Failures here are reported under the GetDataRow name, the same as the equality
                ' version.
                Throw New ApplicationException("clsDbPosOnSpecial.GetDataRow: Error retrieving data from table ""PosOnSpecial"": " & pEx.Message, pEx)

            End Try
        End Using
    End Function

#End Region

#Region "GetDataRow...(int Key)..."

    '''<summary>
    '''Returns the row matching the key, or Nothing if error or no row
    '''</summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal intID As Integer) As clsDbPosOnSpecial.clsDrPosOnSpecial

        ' This overload looks up a single ID on the caller's connection, using a fixed WHERE on
        ' [ID] with no parameter-name checks.
        Using otrace As New modPerformance.TraceObject()

            GetDataRow = Nothing

            Try
                Dim lstrSql As String

                'Get records from PosOnSpecial DB
                lstrSql = "SELECT [ID], [ProductCode], [DateStart], [DateEnd], [PriceIncTax], [Enabled], [IsDeleted] " & _
                          "FROM [PosOnSpecial] WHERE [ID] = @ID"

                'Execute query
                Using mscmdSelect As New SqlCommand(lstrSql, scConnection)
                    mscmdSelect.CommandTimeout = 60
                    ' The ID is sent as a parameter, never pasted into the SQL text, so any
                    ' Integer can be passed.
                    mscmdSelect.Parameters.AddWithValue("@ID", intID)

                    Using mdaSelect As New SqlDataAdapter(mscmdSelect)
                        Using lDt As New clsDbPosOnSpecial.clsDtPosOnSpecial()

                            'Fill records
                            mdaSelect.Fill(lDt)

                            If lDt.Rows.Count > 0 Then
                                ' The result is Nothing when no row has this ID, and otherwise the
                                ' first row returned.
                                GetDataRow = DirectCast(lDt.Rows(0), clsDbPosOnSpecial.clsDrPosOnSpecial)
                            End If

                        End Using
                    End Using
                End Using

            Catch paEx As System.Threading.ThreadAbortException
                Call otrace.Exception(paEx)
                Throw

            Catch pEx As Exception
                Call otrace.Exception(pEx)
                ' The wrapped message uses the same GetDataRow name as the other row methods.
                Throw New ApplicationException("clsDbPosOnSpecial.GetDataRow: Error retrieving data from table ""PosOnSpecial"": " & pEx.Message, pEx)

            End Try
        End Using
    End Function

#End Region

#End Region
	
#Region "Sort order validation"

    '''<summary>
    '''True if the sort order only lists column names, each optionally followed by ASC or DESC
    '''</summary>
    Private Shared Function IsSafeOrderBy(ByVal strOrderBy As String) As Boolean
        ' A Nothing sort order is rejected before Split, which would otherwise fail on a null
        ' reference. The Sort methods then throw "Invalid sort order".
        If strOrderBy Is Nothing Then Return False
        ' Each comma-separated item is checked by itself, and one failing item rejects the whole
        ' string. For example, "DateStart DESC, [ID]" splits into "DateStart DESC" and " [ID]",
        ' and both pass. "ID," leaves an empty last item, which fails.
        For Each lstrPart As String In strOrderBy.Split(","c)
            ' Each item may be surrounded by spaces, may have one optional qualifier such as
            ' "[PosOnSpecial].", must have a name made of word characters with optional brackets,
            ' and may end with ASC or DESC in any case. For example, "DateStart desc" passes,
            ' while "DateStart DESC NULLS" and "LEN(ProductCode)" fail.
            If Not Regex.IsMatch(lstrPart, "^\s*(\[?\w+\]?\.)?\[?\w+\]?(\s+(ASC|DESC))?\s*$", RegexOptions.IgnoreCase) Then Return False
        Next
        ' The result is True only when every item matched. An empty string still fails, because
        ' splitting it gives one empty item, and the pattern requires at least one word character.
        Return True
    End Function

#End Region

End Class
