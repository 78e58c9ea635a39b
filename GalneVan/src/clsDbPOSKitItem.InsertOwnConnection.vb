' Inserts single rows into the POSKitItem table. Each call opens its own SqlConnection from
' g_strConnectionString, runs one parameterized INSERT over all thirteen columns with a
' five-second command timeout, and closes the connection before returning. The two Insert
' overloads take every column as a separate argument and turn Nothing into DBNull. InsertAutoKeys
' and InsertManualKeys read the columns from a clsDrPOSKitItem by field name. The Insert function
' and InsertAutoKeys generate the POSKitItemID Guid themselves, while the Insert Sub and
' InsertManualKeys take it from the caller. All four wrap their work in a
' modPerformance.TraceObject and report any exception to it before rethrowing.
Imports System.Data.SqlClient
Imports System.Threading

Partial Public NotInheritable Class clsDbPOSKitItem

    ''' <summary>
    ''' Column name of the Guid key. InsertAutoKeys uses it to write the new key back into the row,
    ''' and InsertManualKeys uses it to read the caller's key from the row.
    ''' </summary>
    Public Const FieldNamePOSKitItemID As String = "POSKitItemID"

    ''' <summary>
    ''' Each Parameters.Add call below repeats the SqlDbType literally instead of using these
    ''' FieldType constants, so a type change here has to be made in all four methods as well.
    ''' </summary>
    Public Const FieldTypePOSKitItemID As System.Data.SqlDbType = System.Data.SqlDbType.UniqueIdentifier

    ''' <summary>
    ''' Row key for the parent kit Guid. It is read from clsDrPOSKitItem in both row-based inserts.
    ''' </summary>
    Public Const FieldNamePOSKitID As String = "POSKitID"

    Public Const FieldTypePOSKitID As System.Data.SqlDbType = System.Data.SqlDbType.UniqueIdentifier

    ''' <summary>
    ''' NVarChar type of ProductCode and ProductGrade. No length is declared here or on the
    ''' parameters, so the provider sizes each parameter from the string it is given.
    ''' </summary>
    Public Const FieldTypeProductCode As System.Data.SqlDbType = System.Data.SqlDbType.NVarChar

    ''' <summary>
    ''' The three product foreign-key style columns are Int. A Nullable(Of Integer) with no value is
    ''' stored as NULL by the Insert overloads.
    ''' </summary>
    Public Const FieldTypeProductCategoryID As System.Data.SqlDbType = System.Data.SqlDbType.Int

    Public Const FieldTypeProductTypeID As System.Data.SqlDbType = System.Data.SqlDbType.Int

    Public Const FieldTypeProductLocationID As System.Data.SqlDbType = System.Data.SqlDbType.Int

    Public Const FieldTypeProductGrade As System.Data.SqlDbType = System.Data.SqlDbType.NVarChar

    ''' <summary>
    ''' Row key for the quantity read by InsertAutoKeys and InsertManualKeys.
    ''' </summary>
    Public Const FieldNamePOSKitItemQty As String = "POSKitItemQty"

    ''' <summary>
    ''' Decimal type for quantity and tolerance. Neither parameter sets Precision or Scale, so the
    ''' provider derives them from the value sent.
    ''' </summary>
    Public Const FieldTypePOSKitItemQty As System.Data.SqlDbType = System.Data.SqlDbType.Decimal

    Public Const FieldNamePOSKitItemTolerance As String = "POSKitItemTolerance"

    Public Const FieldTypePOSKitItemTolerance As System.Data.SqlDbType = System.Data.SqlDbType.Decimal

    ''' <summary>
    ''' The spelling POSKitItmeAllowInterchange is shared by this constant, the column list in
    ''' CommandText and the @ parameter name. All three must keep matching, or the insert fails on
    ''' an unknown column or parameter.
    ''' </summary>
    Public Const FieldNamePOSKitItmeAllowInterchange As String = "POSKitItmeAllowInterchange"

    ''' <summary>
    ''' Bit columns receive the boxed Boolean. True is stored as 1 and False as 0.
    ''' </summary>
    Public Const FieldTypePOSKitItmeAllowInterchange As System.Data.SqlDbType = System.Data.SqlDbType.Bit

    Public Const FieldNamePOSKitItemIsActive As String = "POSKitItemIsActive"

    Public Const FieldTypePOSKitItemIsActive As System.Data.SqlDbType = System.Data.SqlDbType.Bit

    Public Const FieldNamePOSKitItemCreated As String = "POSKitItemCreated"

    ''' <summary>
    ''' SqlDbType.DateTime accepts dates from 1753 onward. An earlier Date, such as an unset
    ''' Date.MinValue, fails when the command executes and surfaces as the wrapped
    ''' ApplicationException.
    ''' </summary>
    Public Const FieldTypePOSKitItemCreated As System.Data.SqlDbType = System.Data.SqlDbType.DateTime

    Public Const FieldNamePOSKitItemModified As String = "POSKitItemModified"

    ''' <summary>
    ''' Created and Modified are inserted exactly as passed in. No method in this class stamps the
    ''' current time into them.
    ''' </summary>
    Public Const FieldTypePOSKitItemModified As System.Data.SqlDbType = System.Data.SqlDbType.DateTime

    ''' <summary>
    ''' Inserts one row and returns the new key. The key is generated here, and the other twelve
    ''' columns come from the arguments. A Nullable without a value, or a Nothing string, is stored
    ''' as SQL NULL.
    ''' </summary>
    Friend Shared Function Insert( _
                    ByVal guidPOSKitID As System.Nullable(Of System.Guid), _
                    ByVal strProductCode As String, _
                    ByVal intProductCategoryID As System.Nullable(Of Integer), _
                    ByVal intProductTypeID As System.Nullable(Of Integer), _
                    ByVal intProductLocationID As System.Nullable(Of Integer), _
                    ByVal strProductGrade As String, _
                    ByVal decPOSKitItemQty As System.Nullable(Of Decimal), _
                    ByVal decPOSKitItemTolerance As System.Nullable(Of Decimal), _
                    ByVal blnPOSKitItmeAllowInterchange As System.Nullable(Of Boolean), _
                    ByVal blnPOSKitItemIsActive As System.Nullable(Of Boolean), _
                    ByVal dtPOSKitItemCreated As System.Nullable(Of Date), _
                    ByVal dtPOSKitItemModified As System.Nullable(Of Date) _
                ) As System.Guid
        'The performace tracing
        Using objPerformanceTrace As New modPerformance.TraceObject

            ' Declared outside the Try so it is still in scope at the Return after End Try. That
            ' Return is reached only when no exception escaped.
            Dim guidPOSKitItemID As System.Guid

            ' The Using blocks sit inside this Try, so the command and connection are already
            ' disposed by the time a Catch runs.
            Try
                'The command text
                Const CommandText As String = "INSERT INTO [POSKitItem] ([POSKitItemID], [POSKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [POSKitItemQty], [POSKitItemTolerance], [POSKitItmeAllowInterchange], [POSKitItemIsActive], [POSKitItemCreated], [POSKitItemModified]) VALUES (@POSKitItemID, @POSKitID, @ProductCode, @ProductCategoryID, @ProductTypeID, @ProductLocationID, @ProductGrade, @POSKitItemQty, @POSKitItemTolerance, @POSKitItmeAllowInterchange, @POSKitItemIsActive, @POSKitItemCreated, @POSKitItemModified)"
                ' The key is created on the client before the connection opens, so the caller
                ' learns the ID without reading it back from the server. If the insert fails, the
                ' Guid is simply discarded because the method throws.
                guidPOSKitItemID = System.Guid.NewGuid()

                'Get the connection
                Using cnInsert As New System.Data.SqlClient.SqlConnection(g_strConnectionString)

                    'Open the connection
                    cnInsert.Open()

                    'Create the command
                    Using cmdInsert As New SqlClient.SqlCommand(CommandText, cnInsert)

                        'The time out
                        cmdInsert.CommandTimeout = 5

                        'Add the parameters
                        cmdInsert.Parameters.Add("@POSKitItemID", System.Data.SqlDbType.UniqueIdentifier).Value = guidPOSKitItemID
                        ' A parameter whose Value is Nothing counts as not supplied and makes
                        ' SqlClient reject the command. Each optional value is therefore mapped to
                        ' DBNull.Value, which stores an explicit NULL.
                        If guidPOSKitID Is Nothing Then
                            cmdInsert.Parameters.Add("@POSKitID", System.Data.SqlDbType.UniqueIdentifier).Value = System.DBNull.Value
                        Else
                            ' Assigning the Nullable to the Object-typed Value boxes the
                            ' underlying Guid, so the parameter receives a plain Guid.
                            cmdInsert.Parameters.Add("@POSKitID", System.Data.SqlDbType.UniqueIdentifier).Value = guidPOSKitID
                        End If
                        ' Only Nothing becomes NULL. An empty string is sent as an empty NVarChar
                        ' value, so "" and Nothing end up different in the table.
                        If strProductCode Is Nothing Then
                            cmdInsert.Parameters.Add("@ProductCode", System.Data.SqlDbType.NVarChar).Value = System.DBNull.Value
                        Else
                            cmdInsert.Parameters.Add("@ProductCode", System.Data.SqlDbType.NVarChar).Value = strProductCode
                        End If
                        ' For example, intProductCategoryID = Nothing sends DBNull, while
                        ' intProductCategoryID = 0 sends the integer 0.
                        If intProductCategoryID Is Nothing Then
                            cmdInsert.Parameters.Add("@ProductCategoryID", System.Data.SqlDbType.Int).Value = System.DBNull.Value
                        Else
                            cmdInsert.Parameters.Add("@ProductCategoryID", System.Data.SqlDbType.Int).Value = intProductCategoryID
                        End If
                        If intProductTypeID Is Nothing Then
                            cmdInsert.Parameters.Add("@ProductTypeID", System.Data.SqlDbType.Int).Value = System.DBNull.Value
                        Else
                            cmdInsert.Parameters.Add("@ProductTypeID", System.Data.SqlDbType.Int).Value = intProductTypeID
                        End If
                        If intProductLocationID Is Nothing Then
                            cmdInsert.Parameters.Add("@ProductLocationID", System.Data.SqlDbType.Int).Value = System.DBNull.Value
                        Else
                            cmdInsert.Parameters.Add("@ProductLocationID", System.Data.SqlDbType.Int).Value = intProductLocationID
                        End If
                        If strProductGrade Is Nothing Then
                            cmdInsert.Parameters.Add("@ProductGrade", System.Data.SqlDbType.NVarChar).Value = System.DBNull.Value
                        Else
                            cmdInsert.Parameters.Add("@ProductGrade", System.Data.SqlDbType.NVarChar).Value = strProductGrade
                        End If
                        ' A quantity with more digits than the column allows is rejected or
                        ' rounded by the server when the command executes, not here.
                        If decPOSKitItemQty Is Nothing Then
                            cmdInsert.Parameters.Add("@POSKitItemQty", System.Data.SqlDbType.Decimal).Value = System.DBNull.Value
                        Else
                            cmdInsert.Parameters.Add("@POSKitItemQty", System.Data.SqlDbType.Decimal).Value = decPOSKitItemQty
                        End If
                        If decPOSKitItemTolerance Is Nothing Then
                            cmdInsert.Parameters.Add("@POSKitItemTolerance", System.Data.SqlDbType.Decimal).Value = System.DBNull.Value
                        Else
                            cmdInsert.Parameters.Add("@POSKitItemTolerance", System.Data.SqlDbType.Decimal).Value = decPOSKitItemTolerance
                        End If
                        ' Nothing stores NULL rather than False, so readers of this column may see
                        ' three states.
                        If blnPOSKitItmeAllowInterchange Is Nothing Then
                            cmdInsert.Parameters.Add("@POSKitItmeAllowInterchange", System.Data.SqlDbType.Bit).Value = System.DBNull.Value
                        Else
                            cmdInsert.Parameters.Add("@POSKitItmeAllowInterchange", System.Data.SqlDbType.Bit).Value = blnPOSKitItmeAllowInterchange
                        End If
                        If blnPOSKitItemIsActive Is Nothing Then
                            cmdInsert.Parameters.Add("@POSKitItemIsActive", System.Data.SqlDbType.Bit).Value = System.DBNull.Value
                        Else
                            cmdInsert.Parameters.Add("@POSKitItemIsActive", System.Data.SqlDbType.Bit).Value = blnPOSKitItemIsActive
                        End If
                        ' Because the column is named in the INSERT list, an explicit NULL is
                        ' stored and any column default is not applied.
                        If dtPOSKitItemCreated Is Nothing Then
                            cmdInsert.Parameters.Add("@POSKitItemCreated", System.Data.SqlDbType.DateTime).Value = System.DBNull.Value
                        Else
                            cmdInsert.Parameters.Add("@POSKitItemCreated", System.Data.SqlDbType.DateTime).Value = dtPOSKitItemCreated
                        End If
                        If dtPOSKitItemModified Is Nothing Then
                            cmdInsert.Parameters.Add("@POSKitItemModified", System.Data.SqlDbType.DateTime).Value = System.DBNull.Value
                        Else
                            cmdInsert.Parameters.Add("@POSKitItemModified", System.Data.SqlDbType.DateTime).Value = dtPOSKitItemModified
                        End If

                        'Execute the command
                        cmdInsert.ExecuteNonQuery()

                    End Using

                    'Close the connection
                    cnInsert.Close()

                End Using


            Catch ex As ThreadAbortException
                ' ThreadAbortException is rethrown as is so it keeps its type. The runtime would
                ' re-raise it at the end of the Catch anyway, and wrapping it would hide the
                ' abort.
                objPerformanceTrace.Exception(ex)
                Throw

            Catch ex As Exception
                objPerformanceTrace.Exception(ex)
                ' All other failures, including connection, timeout and constraint errors, become
                ' an ApplicationException. Its message names the method and table and appends the
                ' original message, and the original is kept as InnerException.
                Throw New System.ApplicationException("clsDbPOSKitItem.Insert: Error inserting record to table ""POSKitItem"": " & ex.Message, ex)

            End Try


            'The caller's primary key
            Return guidPOSKitItemID

        End Using
    End Function

    ''' <summary>
    ''' Same insert as the function above, but the caller supplies POSKitItemID and nothing is
    ''' returned. A key the table refuses, for example a duplicate, shows up as the wrapped
    ''' exception.
    ''' </summary>
    Friend Shared Sub Insert( _
                    ByVal guidPOSKitItemID As System.Guid, _
                    ByVal guidPOSKitID As System.Nullable(Of System.Guid), _
                    ByVal strProductCode As String, _
                    ByVal intProductCategoryID As System.Nullable(Of Integer), _
                    ByVal intProductTypeID As System.Nullable(Of Integer), _
                    ByVal intProductLocationID As System.Nullable(Of Integer), _
                    ByVal strProductGrade As String, _
                    ByVal decPOSKitItemQty As System.Nullable(Of Decimal), _
                    ByVal decPOSKitItemTolerance As System.Nullable(Of Decimal), _
                    ByVal blnPOSKitItmeAllowInterchange As System.Nullable(Of Boolean), _
                    ByVal blnPOSKitItemIsActive As System.Nullable(Of Boolean), _
                    ByVal dtPOSKitItemCreated As System.Nullable(Of Date), _
                    ByVal dtPOSKitItemModified As System.Nullable(Of Date) _
                )
        'The performace tracing
        Using objPerformanceTrace As New modPerformance.TraceObject

            ' Same flow as the function: open, add the thirteen parameters, execute, close. Any
            ' exception is reported to the trace object and rethrown.
            Try
                'The command text
                Const CommandText As String = "INSERT INTO [POSKitItem] ([POSKitItemID], [POSKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [POSKitItemQty], [POSKitItemTolerance], [POSKitItmeAllowInterchange], [POSKitItemIsActive], [POSKitItemCreated], [POSKitItemModified]) VALUES (@POSKitItemID, @POSKitID, @ProductCode, @ProductCategoryID, @ProductTypeID, @ProductLocationID, @ProductGrade, @POSKitItemQty, @POSKitItemTolerance, @POSKitItmeAllowInterchange, @POSKitItemIsActive, @POSKitItemCreated, @POSKitItemModified)"

                'Get the connection
                Using cnInsert As New System.Data.SqlClient.SqlConnection(g_strConnectionString)

                    'Open the connection
                    cnInsert.Open()

                    'Create the command
                    Using cmdInsert As New SqlClient.SqlCommand(CommandText, cnInsert)

                        'The time out
                        cmdInsert.CommandTimeout = 5

                        'Add the parameters
                        cmdInsert.Parameters.Add("@POSKitItemID", System.Data.SqlDbType.UniqueIdentifier).Value = guidPOSKitItemID
                        ' The Nothing-to-DBNull mapping repeats the function's rule for every
                        ' optional column. The key itself is a non-Nullable Guid, so it is always
                        ' sent as a value.
                        If guidPOSKitID Is Nothing Then
                            cmdInsert.Parameters.Add("@POSKitID", System.Data.SqlDbType.UniqueIdentifier).Value = System.DBNull.Value
                        Else
                            cmdInsert.Parameters.Add("@POSKitID", System.Data.SqlDbType.UniqueIdentifier).Value = guidPOSKitID
                        End If
                        ' As in the function, an empty string is stored as empty text and only
                        ' Nothing becomes NULL.
                        If strProductCode Is Nothing Then
                            cmdInsert.Parameters.Add("@ProductCode", System.Data.SqlDbType.NVarChar).Value = System.DBNull.Value
                        Else
                            cmdInsert.Parameters.Add("@ProductCode", System.Data.SqlDbType.NVarChar).Value = strProductCode
                        End If
                        If intProductCategoryID Is Nothing Then
                            cmdInsert.Parameters.Add("@ProductCategoryID", System.Data.SqlDbType.Int).Value = System.DBNull.Value
                        Else
                            cmdInsert.Parameters.Add("@ProductCategoryID", System.Data.SqlDbType.Int).Value = intProductCategoryID
                        End If
                        If intProductTypeID Is Nothing Then
                            cmdInsert.Parameters.Add("@ProductTypeID", System.Data.SqlDbType.Int).Value = System.DBNull.Value
                        Else
                            cmdInsert.Parameters.Add("@ProductTypeID", System.Data.SqlDbType.Int).Value = intProductTypeID
                        End If
                        If intProductLocationID Is Nothing Then
                            cmdInsert.Parameters.Add("@ProductLocationID", System.Data.SqlDbType.Int).Value = System.DBNull.Value
                        Else
                            cmdInsert.Parameters.Add("@ProductLocationID", System.Data.SqlDbType.Int).Value = intProductLocationID
                        End If
                        If strProductGrade Is Nothing Then
                            cmdInsert.Parameters.Add("@ProductGrade", System.Data.SqlDbType.NVarChar).Value = System.DBNull.Value
                        Else
                            cmdInsert.Parameters.Add("@ProductGrade", System.Data.SqlDbType.NVarChar).Value = strProductGrade
                        End If
                        If decPOSKitItemQty Is Nothing Then
                            cmdInsert.Parameters.Add("@POSKitItemQty", System.Data.SqlDbType.Decimal).Value = System.DBNull.Value
                        Else
                            cmdInsert.Parameters.Add("@POSKitItemQty", System.Data.SqlDbType.Decimal).Value = decPOSKitItemQty
                        End If
                        If decPOSKitItemTolerance Is Nothing Then
                            cmdInsert.Parameters.Add("@POSKitItemTolerance", System.Data.SqlDbType.Decimal).Value = System.DBNull.Value
                        Else
                            cmdInsert.Parameters.Add("@POSKitItemTolerance", System.Data.SqlDbType.Decimal).Value = decPOSKitItemTolerance
                        End If
                        If blnPOSKitItmeAllowInterchange Is Nothing Then
                            cmdInsert.Parameters.Add("@POSKitItmeAllowInterchange", System.Data.SqlDbType.Bit).Value = System.DBNull.Value
                        Else
                            cmdInsert.Parameters.Add("@POSKitItmeAllowInterchange", System.Data.SqlDbType.Bit).Value = blnPOSKitItmeAllowInterchange
                        End If
                        If blnPOSKitItemIsActive Is Nothing Then
                            cmdInsert.Parameters.Add("@POSKitItemIsActive", System.Data.SqlDbType.Bit).Value = System.DBNull.Value
                        Else
                            cmdInsert.Parameters.Add("@POSKitItemIsActive", System.Data.SqlDbType.Bit).Value = blnPOSKitItemIsActive
                        End If
                        ' Dates are stored as given. Nothing inserts NULL even if the column has a
                        ' default.
                        If dtPOSKitItemCreated Is Nothing Then
                            cmdInsert.Parameters.Add("@POSKitItemCreated", System.Data.SqlDbType.DateTime).Value = System.DBNull.Value
                        Else
                            cmdInsert.Parameters.Add("@POSKitItemCreated", System.Data.SqlDbType.DateTime).Value = dtPOSKitItemCreated
                        End If
                        If dtPOSKitItemModified Is Nothing Then
                            cmdInsert.Parameters.Add("@POSKitItemModified", System.Data.SqlDbType.DateTime).Value = System.DBNull.Value
                        Else
                            cmdInsert.Parameters.Add("@POSKitItemModified", System.Data.SqlDbType.DateTime).Value = dtPOSKitItemModified
                        End If

                        'Execute the command
                        cmdInsert.ExecuteNonQuery()

                    End Using

                    'Close the connection
                    cnInsert.Close()

                End Using


            Catch ex As ThreadAbortException
                ' Thread aborts bypass the wrapping below and propagate with their original type.
                objPerformanceTrace.Exception(ex)
                Throw

            Catch ex As Exception
                objPerformanceTrace.Exception(ex)
                ' The message prefix is the same text as the function overload's, so a log entry
                ' does not show which Insert overload failed.
                Throw New System.ApplicationException("clsDbPOSKitItem.Insert: Error inserting record to table ""POSKitItem"": " & ex.Message, ex)

            End Try

        End Using
    End Sub

    ''' <summary>
    ''' Inserts a row taken from clsDrPOSKitItem under a newly generated key. After a successful
    ''' execute, the key is written back into the row's POSKitItemID field. On failure the row's key
    ''' is left as it was, because the write-back comes after ExecuteNonQuery.
    ''' </summary>
    Friend Shared Sub InsertAutoKeys(ByVal drRow As clsDrPOSKitItem)
        'The performace tracing
        Using objPerformanceTrace As New modPerformance.TraceObject

            ' Exceptions from reading the row's fields are also inside this Try, so they too
            ' arrive as the wrapped ApplicationException.
            Try
                'The command text
                Const CommandText As String = "INSERT INTO [POSKitItem] ([POSKitItemID], [POSKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [POSKitItemQty], [POSKitItemTolerance], [POSKitItmeAllowInterchange], [POSKitItemIsActive], [POSKitItemCreated], [POSKitItemModified]) VALUES (@POSKitItemID, @POSKitID, @ProductCode, @ProductCategoryID, @ProductTypeID, @ProductLocationID, @ProductGrade, @POSKitItemQty, @POSKitItemTolerance, @POSKitItmeAllowInterchange, @POSKitItemIsActive, @POSKitItemCreated, @POSKitItemModified)"
                ' Generated before the connection opens but stored into drRow only after the
                ' insert succeeds, so a failed insert never leaves an unsaved key in the row.
                Dim guidPOSKitItemID As System.Guid = System.Guid.NewGuid()

                'Get the connection
                Using cnInsert As New System.Data.SqlClient.SqlConnection(g_strConnectionString)

                    'Open the connection
                    cnInsert.Open()

                    'Create the command
                    Using cmdInsert As New SqlClient.SqlCommand(CommandText, cnInsert)

                        'The time out
                        cmdInsert.CommandTimeout = 5

                        'Add the parameters
                        cmdInsert.Parameters.Add("@POSKitItemID", System.Data.SqlDbType.UniqueIdentifier).Value = guidPOSKitItemID
                        ' Row values are passed as the row returns them, with no Nothing-to-DBNull
                        ' step. A missing value must already read back as DBNull.Value, or
                        ' SqlClient treats the parameter as not supplied.
                        cmdInsert.Parameters.Add("@POSKitID", System.Data.SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePOSKitID)
                        cmdInsert.Parameters.Add("@ProductCode", System.Data.SqlDbType.NVarChar).Value = drRow(FieldNameProductCode)
                        cmdInsert.Parameters.Add("@ProductCategoryID", System.Data.SqlDbType.Int).Value = drRow(FieldNameProductCategoryID)
                        cmdInsert.Parameters.Add("@ProductTypeID", System.Data.SqlDbType.Int).Value = drRow(FieldNameProductTypeID)
                        cmdInsert.Parameters.Add("@ProductLocationID", System.Data.SqlDbType.Int).Value = drRow(FieldNameProductLocationID)
                        ' Read by its FieldName key. A key that does not name a field of the row
                        ' fails before the command is executed.
                        cmdInsert.Parameters.Add("@ProductGrade", System.Data.SqlDbType.NVarChar).Value = drRow(FieldNameProductGrade)
                        cmdInsert.Parameters.Add("@POSKitItemQty", System.Data.SqlDbType.Decimal).Value = drRow(FieldNamePOSKitItemQty)
                        cmdInsert.Parameters.Add("@POSKitItemTolerance", System.Data.SqlDbType.Decimal).Value = drRow(FieldNamePOSKitItemTolerance)
                        cmdInsert.Parameters.Add("@POSKitItmeAllowInterchange", System.Data.SqlDbType.Bit).Value = drRow(FieldNamePOSKitItmeAllowInterchange)
                        cmdInsert.Parameters.Add("@POSKitItemIsActive", System.Data.SqlDbType.Bit).Value = drRow(FieldNamePOSKitItemIsActive)
                        cmdInsert.Parameters.Add("@POSKitItemCreated", System.Data.SqlDbType.DateTime).Value = drRow(FieldNamePOSKitItemCreated)
                        ' The Modified value is taken unchanged from the row, so updating it
                        ' before the insert is the caller's job.
                        cmdInsert.Parameters.Add("@POSKitItemModified", System.Data.SqlDbType.DateTime).Value = drRow(FieldNamePOSKitItemModified)

                        'Execute the command
                        cmdInsert.ExecuteNonQuery()

                        'Save the primary key
                        drRow(FieldNamePOSKitItemID) = guidPOSKitItemID

                    End Using

                    'Close the connection
                    cnInsert.Close()

                End Using


            Catch ex As ThreadAbortException
                ' Report and rethrow unchanged, matching the other methods.
                objPerformanceTrace.Exception(ex)
                Throw

            Catch ex As Exception
                objPerformanceTrace.Exception(ex)
                ' The prefix names InsertAutoKeys, which separates these failures in logs from
                ' those of the Insert overloads.
                Throw New System.ApplicationException("clsDbPOSKitItem.InsertAutoKeys: Error inserting record to table ""POSKitItem"": " & ex.Message, ex)

            End Try

        End Using
    End Sub

    ''' <summary>
    ''' Inserts a row from clsDrPOSKitItem using the POSKitItemID already stored in the row. Nothing
    ''' is written back to the row, and no key is generated.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(ByVal drRow As clsDrPOSKitItem)
        'The performace tracing
        Using objPerformanceTrace As New modPerformance.TraceObject

            ' Same structure as the other three methods: the connection and command are scoped
            ' inside the Try, and exceptions are reported and then rethrown.
            Try
                'The command text
                Const CommandText As String = "INSERT INTO [POSKitItem] ([POSKitItemID], [POSKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [POSKitItemQty], [POSKitItemTolerance], [POSKitItmeAllowInterchange], [POSKitItemIsActive], [POSKitItemCreated], [POSKitItemModified]) VALUES (@POSKitItemID, @POSKitID, @ProductCode, @ProductCategoryID, @ProductTypeID, @ProductLocationID, @ProductGrade, @POSKitItemQty, @POSKitItemTolerance, @POSKitItmeAllowInterchange, @POSKitItemIsActive, @POSKitItemCreated, @POSKitItemModified)"

                'Get the connection
                Using cnInsert As New System.Data.SqlClient.SqlConnection(g_strConnectionString)

                    'Open the connection
                    cnInsert.Open()

                    'Create the command
                    Using cmdInsert As New SqlClient.SqlCommand(CommandText, cnInsert)

                        'The time out
                        cmdInsert.CommandTimeout = 5

                        'Add the parameters
                        cmdInsert.Parameters.Add("@POSKitItemID", System.Data.SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePOSKitItemID)
                        ' As in InsertAutoKeys, each value goes straight from the row into the
                        ' parameter, so NULLs must already be DBNull.Value in the row.
                        cmdInsert.Parameters.Add("@POSKitID", System.Data.SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePOSKitID)
                        cmdInsert.Parameters.Add("@ProductCode", System.Data.SqlDbType.NVarChar).Value = drRow(FieldNameProductCode)
                        cmdInsert.Parameters.Add("@ProductCategoryID", System.Data.SqlDbType.Int).Value = drRow(FieldNameProductCategoryID)
                        cmdInsert.Parameters.Add("@ProductTypeID", System.Data.SqlDbType.Int).Value = drRow(FieldNameProductTypeID)
                        cmdInsert.Parameters.Add("@ProductLocationID", System.Data.SqlDbType.Int).Value = drRow(FieldNameProductLocationID)
                        cmdInsert.Parameters.Add("@ProductGrade", System.Data.SqlDbType.NVarChar).Value = drRow(FieldNameProductGrade)
                        cmdInsert.Parameters.Add("@POSKitItemQty", System.Data.SqlDbType.Decimal).Value = drRow(FieldNamePOSKitItemQty)
                        cmdInsert.Parameters.Add("@POSKitItemTolerance", System.Data.SqlDbType.Decimal).Value = drRow(FieldNamePOSKitItemTolerance)
                        cmdInsert.Parameters.Add("@POSKitItmeAllowInterchange", System.Data.SqlDbType.Bit).Value = drRow(FieldNamePOSKitItmeAllowInterchange)
                        cmdInsert.Parameters.Add("@POSKitItemIsActive", System.Data.SqlDbType.Bit).Value = drRow(FieldNamePOSKitItemIsActive)
                        cmdInsert.Parameters.Add("@POSKitItemCreated", System.Data.SqlDbType.DateTime).Value = drRow(FieldNamePOSKitItemCreated)
                        ' The last parameter matches the last placeholder in CommandText.
                        ' Parameters bind by name, so their order here does not affect the insert.
                        cmdInsert.Parameters.Add("@POSKitItemModified", System.Data.SqlDbType.DateTime).Value = drRow(FieldNamePOSKitItemModified)

                        'Execute the command
                        cmdInsert.ExecuteNonQuery()

                    End Using

                    'Close the connection
                    cnInsert.Close()

                End Using


            Catch ex As ThreadAbortException
                ' A thread abort is rethrown with its original type.
                objPerformanceTrace.Exception(ex)
                Throw

            Catch ex As Exception
                objPerformanceTrace.Exception(ex)
                ' This message says clsDbPOSKitItem.Insert rather than InsertManualKeys, so in
                ' logs these failures read like failures of the Insert overloads.
                Throw New System.ApplicationException("clsDbPOSKitItem.Insert: Error inserting record to table ""POSKitItem"": " & ex.Message, ex)

            End Try

        End Using
    End Sub

End Class
