' Writes supplier records to the Supplier table through parameterized SQL: one insert that runs
' inside a connection and transaction owned by the caller, and a set of Update overloads keyed on
' fldSupplierCode. The Update overloads differ on two axes. The first is whether they open their
' own connection from g_strConnectionString or run on a connection the caller passes. The second
' is whether values come from separate arguments, from a clsDrSupplier row, or from a ParamArray
' of SqlParameter objects whose names become the SET list. Every method wraps its work in a
' TraceObject and reports any exception to it before rethrowing: a ThreadAbortException passes
' through unchanged, and all others are wrapped in an ApplicationException that keeps the original
' as InnerException. The fixed-column updates write all fifteen non-key columns and never change
' fldSupplierCode itself.
Imports System.Data.SqlClient
Partial Public NotInheritable Class clsDbSupplier

    ''' <summary>
    ''' Inserts one supplier row with all sixteen columns, including fldSupplierCode, so the key
    ''' value is supplied from the row. It uses the caller's connection and transaction and neither
    ''' opens, commits nor closes them. The connection must already be open, and the caller decides
    ''' whether to commit or roll back after this returns or throws.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlConnection,
     ByVal stTransaction As SqlTransaction,
     ByVal drRow As clsDrSupplier)
        ' The Using disposes the trace object on every exit path, including the rethrows below.
        Using objPerfomance As New TraceObject()
            Dim strSQL As String
            Try
                ' The column list and placeholder list are positional pairs. Adding or removing a
                ' column means editing both lists and the parameter block below in step, or SQL
                ' Server rejects the statement.
                strSQL = "INSERT INTO [Supplier] (" &
                  "[fldSupplierCode], " &
                  "[fldSupplierName], " &
                  "[fldSupplierAddress], " &
                  "[fldSupplierCity], " &
                  "[fldSupplierPostCode], " &
                  "[fldSupplierTel], " &
                  "[fldSupplierFax], " &
                  "[fldSupplierEmail], " &
                  "[fldSupplierWeb], " &
                  "[fldSupplierABN], " &
                  "[fldSupplierContact1], " &
                  "[fldSupplierContact2], " &
                  "[fldSupplierActive], " &
                  "[fldSupplierState], " &
                  "[fldSupplierTerms], " &
                  "[fldSupplierExcludeExport]" &
                  ") VALUES (" &
                  "@fldSupplierCode, " &
                  "@fldSupplierName, " &
                  "@fldSupplierAddress, " &
                  "@fldSupplierCity, " &
                  "@fldSupplierPostCode, " &
                  "@fldSupplierTel, " &
                  "@fldSupplierFax, " &
                  "@fldSupplierEmail, " &
                  "@fldSupplierWeb, " &
                  "@fldSupplierABN, " &
                  "@fldSupplierContact1, " &
                  "@fldSupplierContact2, " &
                  "@fldSupplierActive, " &
                  "@fldSupplierState, " &
                  "@fldSupplierTerms, " &
                  "@fldSupplierExcludeExport)"

                ' Passing stTransaction binds the command to the caller's transaction. SqlClient
                ' refuses to run a command on a connection with a pending local transaction unless
                ' that transaction is set, so it cannot be dropped here.
                Using cmdToExecute As New SqlCommand(strSQL, scConnection, stTransaction)
                    ' Sixty seconds instead of the SqlCommand default of thirty; every method here
                    ' uses the same value.
                    cmdToExecute.CommandTimeout = 60

                    ' Each value is read from the row by a field-name constant and passed exactly
                    ' as returned, so a DBNull held in the row reaches the column as NULL. No size
                    ' is set, so SqlClient sizes each parameter from its value.
                    cmdToExecute.Parameters.Add("@fldSupplierCode", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldSupplierCode)
                    cmdToExecute.Parameters.Add("@fldSupplierName", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldSupplierName)
                    cmdToExecute.Parameters.Add("@fldSupplierAddress", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldSupplierAddress)
                    cmdToExecute.Parameters.Add("@fldSupplierCity", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldSupplierCity)
                    cmdToExecute.Parameters.Add("@fldSupplierPostCode", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldSupplierPostCode)
                    cmdToExecute.Parameters.Add("@fldSupplierTel", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldSupplierTel)
                    cmdToExecute.Parameters.Add("@fldSupplierFax", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldSupplierFax)
                    ' Email and Terms are the only text values sent as NVarChar; the rest go as
                    ' VarChar, so these types should track the column types when either changes.
                    cmdToExecute.Parameters.Add("@fldSupplierEmail", SqlDbType.NVarChar).Value = drRow.Item(FieldNamefldSupplierEmail)
                    cmdToExecute.Parameters.Add("@fldSupplierWeb", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldSupplierWeb)
                    cmdToExecute.Parameters.Add("@fldSupplierABN", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldSupplierABN)
                    cmdToExecute.Parameters.Add("@fldSupplierContact1", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldSupplierContact1)
                    cmdToExecute.Parameters.Add("@fldSupplierContact2", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldSupplierContact2)
                    ' Active and ExcludeExport go as Bit, so the row must hold values SqlClient
                    ' can convert to a boolean, or DBNull.
                    cmdToExecute.Parameters.Add("@fldSupplierActive", SqlDbType.Bit).Value = drRow.Item(FieldNamefldSupplierActive)
                    cmdToExecute.Parameters.Add("@fldSupplierState", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldSupplierState)
                    cmdToExecute.Parameters.Add("@fldSupplierTerms", SqlDbType.NVarChar).Value = drRow.Item(FieldNamefldSupplierTerms)
                    cmdToExecute.Parameters.Add("@fldSupplierExcludeExport", SqlDbType.Bit).Value = drRow.Item(FieldNamefldSupplierExcludeExport)

                    ' The returned row count is ignored. A constraint violation surfaces as a
                    ' SqlException and is wrapped by the catch below.
                    cmdToExecute.ExecuteNonQuery()

                End Using

            Catch exError As System.Threading.ThreadAbortException
                ' This clause must stay ahead of the general Exception clause, since VB takes the
                ' first matching Catch. The bare Throw keeps the abort exception and its stack
                ' trace unchanged.
                objPerfomance.Exception(exError)
                Throw

            Catch exError As Exception
                objPerfomance.Exception(exError)
                ' Everything else is reported to the trace object and rethrown as an
                ' ApplicationException whose message adds the table context and whose
                ' InnerException keeps the original error.
                Throw New ApplicationException("clsDbSupplier.Insert: Error inserting record to table ""Supplier"": " & exError.Message, exError)

            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Updates one supplier from separate arguments on a connection opened and closed here, so it
    ''' runs outside any caller transaction. The row is chosen by strfldSupplierCode; if no row has
    ''' that code, nothing changes and no error is raised. Only Terms and ExcludeExport are mapped
    ''' from Nothing to NULL; the other arguments are assigned as given.
    ''' </summary>
    Friend Shared Sub Update(ByVal strfldSupplierCode As String,
     ByVal strfldSupplierName As String,
     ByVal strfldSupplierAddress As String,
     ByVal strfldSupplierCity As String,
     ByVal strfldSupplierPostCode As String,
     ByVal strfldSupplierTel As String,
     ByVal strfldSupplierFax As String,
     ByVal strfldSupplierEmail As String,
     ByVal strfldSupplierWeb As String,
     ByVal strfldSupplierABN As String,
     ByVal strfldSupplierContact1 As String,
     ByVal strfldSupplierContact2 As String,
     ByVal blnfldSupplierActive As Boolean,
     ByVal strfldSupplierState As String,
     ByVal strfldSupplierTerms As String,
     ByVal blnfldSupplierExcludeExport As Boolean?)
        Using objPerfomance As New TraceObject()
            Dim strSQL As String
            Try
                ' fldSupplierCode appears only in the WHERE clause, so this statement cannot
                ' rename a supplier. All fifteen other columns are overwritten, with NULL wherever
                ' the parameters below carry DBNull.
                strSQL = "UPDATE [Supplier] SET " &
                  "[fldSupplierName] = @fldSupplierName, " &
                  "[fldSupplierAddress] = @fldSupplierAddress, " &
                  "[fldSupplierCity] = @fldSupplierCity, " &
                  "[fldSupplierPostCode] = @fldSupplierPostCode, " &
                  "[fldSupplierTel] = @fldSupplierTel, " &
                  "[fldSupplierFax] = @fldSupplierFax, " &
                  "[fldSupplierEmail] = @fldSupplierEmail, " &
                  "[fldSupplierWeb] = @fldSupplierWeb, " &
                  "[fldSupplierABN] = @fldSupplierABN, " &
                  "[fldSupplierContact1] = @fldSupplierContact1, " &
                  "[fldSupplierContact2] = @fldSupplierContact2, " &
                  "[fldSupplierActive] = @fldSupplierActive, " &
                  "[fldSupplierState] = @fldSupplierState, " &
                  "[fldSupplierTerms] = @fldSupplierTerms, " &
                  "[fldSupplierExcludeExport] = @fldSupplierExcludeExport" &
                  " WHERE [fldSupplierCode] = @fldSupplierCode"

                ' The connection lives for this one statement and is disposed by the Using even if
                ' ExecuteNonQuery throws.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    ' Open must come before execution; ExecuteNonQuery does not open a closed
                    ' connection itself.
                    scConnection.Open()

                    Using cmdToExecute As New SqlCommand(strSQL, scConnection)
                        cmdToExecute.CommandTimeout = 60

                        ' Parameter names must match the placeholders in strSQL exactly. The order
                        ' of the Add calls does not matter because SqlClient binds by name.
                        cmdToExecute.Parameters.Add("@fldSupplierCode", SqlDbType.VarChar).Value = strfldSupplierCode
                        cmdToExecute.Parameters.Add("@fldSupplierName", SqlDbType.VarChar).Value = strfldSupplierName
                        cmdToExecute.Parameters.Add("@fldSupplierAddress", SqlDbType.VarChar).Value = strfldSupplierAddress
                        cmdToExecute.Parameters.Add("@fldSupplierCity", SqlDbType.VarChar).Value = strfldSupplierCity
                        cmdToExecute.Parameters.Add("@fldSupplierPostCode", SqlDbType.VarChar).Value = strfldSupplierPostCode
                        cmdToExecute.Parameters.Add("@fldSupplierTel", SqlDbType.VarChar).Value = strfldSupplierTel
                        cmdToExecute.Parameters.Add("@fldSupplierFax", SqlDbType.VarChar).Value = strfldSupplierFax
                        cmdToExecute.Parameters.Add("@fldSupplierEmail", SqlDbType.NVarChar).Value = strfldSupplierEmail
                        cmdToExecute.Parameters.Add("@fldSupplierWeb", SqlDbType.VarChar).Value = strfldSupplierWeb
                        cmdToExecute.Parameters.Add("@fldSupplierABN", SqlDbType.VarChar).Value = strfldSupplierABN
                        cmdToExecute.Parameters.Add("@fldSupplierContact1", SqlDbType.VarChar).Value = strfldSupplierContact1
                        cmdToExecute.Parameters.Add("@fldSupplierContact2", SqlDbType.VarChar).Value = strfldSupplierContact2
                        cmdToExecute.Parameters.Add("@fldSupplierActive", SqlDbType.Bit).Value = blnfldSupplierActive
                        cmdToExecute.Parameters.Add("@fldSupplierState", SqlDbType.VarChar).Value = strfldSupplierState
                        ' An explicit DBNull.Value is needed because SqlClient treats a parameter
                        ' whose Value is Nothing as not supplied, which fails the statement
                        ' instead of storing NULL.
                        If strfldSupplierTerms Is Nothing Then
                            cmdToExecute.Parameters.Add("@fldSupplierTerms", SqlDbType.NVarChar).Value = DBNull.Value
                        Else
                            cmdToExecute.Parameters.Add("@fldSupplierTerms", SqlDbType.NVarChar).Value = strfldSupplierTerms
                        End If
                        ' A Boolean? without a value becomes NULL in the column; with a value such
                        ' as True, it is sent as bit 1.
                        If blnfldSupplierExcludeExport Is Nothing Then
                            cmdToExecute.Parameters.Add("@fldSupplierExcludeExport", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            cmdToExecute.Parameters.Add("@fldSupplierExcludeExport", SqlDbType.Bit).Value = blnfldSupplierExcludeExport
                        End If

                        cmdToExecute.ExecuteNonQuery()

                    End Using

                    ' Releases the connection straight after the statement; the enclosing Using
                    ' closes it as well on the exception path, where this line is skipped.
                    scConnection.Close()
                End Using

            Catch exError As System.Threading.ThreadAbortException
                objPerfomance.Exception(exError)
                Throw

            Catch exError As Exception
                objPerfomance.Exception(exError)
                ' Same wrapping as the insert; only the message prefix differs.
                Throw New ApplicationException("clsDbSupplier.Update: Error updating record in table ""Supplier"": " & exError.Message, exError)

            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Updates one supplier from a clsDrSupplier row on its own connection, using the same SQL as
    ''' the argument overload above. Every value, null or not, is passed exactly as the row returns
    ''' it, with no Nothing-to-NULL mapping.
    ''' </summary>
    Friend Shared Sub Update(ByVal drRow As clsDrSupplier)
        Using objPerfomance As New TraceObject()
            Dim strSQL As String
            Try
                strSQL = "UPDATE [Supplier] SET " &
                  "[fldSupplierName] = @fldSupplierName, " &
                  "[fldSupplierAddress] = @fldSupplierAddress, " &
                  "[fldSupplierCity] = @fldSupplierCity, " &
                  "[fldSupplierPostCode] = @fldSupplierPostCode, " &
                  "[fldSupplierTel] = @fldSupplierTel, " &
                  "[fldSupplierFax] = @fldSupplierFax, " &
                  "[fldSupplierEmail] = @fldSupplierEmail, " &
                  "[fldSupplierWeb] = @fldSupplierWeb, " &
                  "[fldSupplierABN] = @fldSupplierABN, " &
                  "[fldSupplierContact1] = @fldSupplierContact1, " &
                  "[fldSupplierContact2] = @fldSupplierContact2, " &
                  "[fldSupplierActive] = @fldSupplierActive, " &
                  "[fldSupplierState] = @fldSupplierState, " &
                  "[fldSupplierTerms] = @fldSupplierTerms, " &
                  "[fldSupplierExcludeExport] = @fldSupplierExcludeExport" &
                  " WHERE [fldSupplierCode] = @fldSupplierCode"

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using cmdToExecute As New SqlCommand(strSQL, scConnection)
                        cmdToExecute.CommandTimeout = 60

                        ' The WHERE key comes from the same row, so the row's code field must hold
                        ' the code of an existing supplier for anything to change.
                        cmdToExecute.Parameters.Add("@fldSupplierCode", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldSupplierCode)
                        cmdToExecute.Parameters.Add("@fldSupplierName", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldSupplierName)
                        cmdToExecute.Parameters.Add("@fldSupplierAddress", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldSupplierAddress)
                        cmdToExecute.Parameters.Add("@fldSupplierCity", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldSupplierCity)
                        cmdToExecute.Parameters.Add("@fldSupplierPostCode", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldSupplierPostCode)
                        cmdToExecute.Parameters.Add("@fldSupplierTel", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldSupplierTel)
                        cmdToExecute.Parameters.Add("@fldSupplierFax", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldSupplierFax)
                        cmdToExecute.Parameters.Add("@fldSupplierEmail", SqlDbType.NVarChar).Value = drRow.Item(FieldNamefldSupplierEmail)
                        cmdToExecute.Parameters.Add("@fldSupplierWeb", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldSupplierWeb)
                        cmdToExecute.Parameters.Add("@fldSupplierABN", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldSupplierABN)
                        cmdToExecute.Parameters.Add("@fldSupplierContact1", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldSupplierContact1)
                        cmdToExecute.Parameters.Add("@fldSupplierContact2", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldSupplierContact2)
                        cmdToExecute.Parameters.Add("@fldSupplierActive", SqlDbType.Bit).Value = drRow.Item(FieldNamefldSupplierActive)
                        cmdToExecute.Parameters.Add("@fldSupplierState", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldSupplierState)
                        cmdToExecute.Parameters.Add("@fldSupplierTerms", SqlDbType.NVarChar).Value = drRow.Item(FieldNamefldSupplierTerms)
                        ' A DBNull held in the row for this or any other column clears that
                        ' column, not only Terms and ExcludeExport.
                        cmdToExecute.Parameters.Add("@fldSupplierExcludeExport", SqlDbType.Bit).Value = drRow.Item(FieldNamefldSupplierExcludeExport)

                        cmdToExecute.ExecuteNonQuery()

                    End Using

                    scConnection.Close()
                End Using

            Catch exError As System.Threading.ThreadAbortException
                objPerfomance.Exception(exError)
                Throw

            Catch exError As Exception
                objPerfomance.Exception(exError)
                Throw New ApplicationException("clsDbSupplier.Update: Error updating record in table ""Supplier"": " & exError.Message, exError)

            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Updates only the columns named by the supplied parameters, on its own connection. Each
    ''' SqlParameter's name, minus its leading '@', is used as the column name. Callers must
    ''' therefore name parameters after Supplier columns and set their types and values themselves.
    ''' </summary>
    Friend Shared Sub Update(
    ByVal strfldSupplierCode As String,
    ParamArray aspParams() As SqlParameter)
        Using objPerfomance As New TraceObject()
            Dim strSQL As String
            ' Collects one "[column] = @column" fragment per parameter, in the order given.
            Dim lstParams As New Generic.List(Of String)
            Try
                For Each prmParam As SqlParameter In aspParams
                    ' The check runs before any connection is opened, so a misnamed parameter
                    ' fails without touching the database. The ApplicationException thrown here is
                    ' then reported and wrapped again by the general catch below.
                    If Not prmParam.ParameterName.StartsWith("@") Then _
                      Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & prmParam.ParameterName)
                    ' Example: a parameter named "@fldSupplierCity" yields "[fldSupplierCity] =
                    ' @fldSupplierCity". TrimStart removes every leading '@', not just one.
                    lstParams.Add("[" & prmParam.ParameterName.TrimStart("@"c) & "] = " & prmParam.ParameterName)
                Next

                ' With "@fldSupplierCity" and "@fldSupplierTel", this builds "UPDATE [Supplier]
                ' SET [fldSupplierCity] = @fldSupplierCity, [fldSupplierTel] = @fldSupplierTel
                ' WHERE [fldSupplierCode] = @fldSupplierCode". With no parameters the SET list is
                ' empty, SQL Server rejects the statement, and the error arrives wrapped in an
                ' ApplicationException.
                strSQL = "UPDATE [Supplier] SET " &
                  String.Join(", ", lstParams.ToArray()) &
                  " WHERE [fldSupplierCode] = @fldSupplierCode"

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using cmdToExecute As New SqlCommand(strSQL, scConnection)
                        cmdToExecute.CommandTimeout = 60

                        ' The key is bound here from strfldSupplierCode, separately from the SET
                        ' parameters supplied by the caller.
                        cmdToExecute.Parameters.Add("@fldSupplierCode", SqlDbType.VarChar).Value = strfldSupplierCode
                        ' AddRange attaches the caller's SqlParameter objects to this command's
                        ' collection. A SqlParameter can belong to only one collection at a time,
                        ' so the same objects cannot be added to another command while still
                        ' attached here.
                        cmdToExecute.Parameters.AddRange(aspParams)
                        cmdToExecute.ExecuteNonQuery()

                    End Using

                    scConnection.Close()
                End Using

            Catch exError As System.Threading.ThreadAbortException
                objPerfomance.Exception(exError)
                Throw

            Catch exError As Exception
                objPerfomance.Exception(exError)
                Throw New ApplicationException("clsDbSupplier.Update: Error updating record in table ""Supplier"": " & exError.Message, exError)

            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Same update as the argument overload that opens its own connection, but run on scConnection,
    ''' which must already be open and is neither opened nor closed here. No transaction is set on
    ''' the command, so the connection cannot have a pending local transaction when this is called.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection,
      ByVal strfldSupplierCode As String,
      ByVal strfldSupplierName As String,
      ByVal strfldSupplierAddress As String,
      ByVal strfldSupplierCity As String,
      ByVal strfldSupplierPostCode As String,
      ByVal strfldSupplierTel As String,
      ByVal strfldSupplierFax As String,
      ByVal strfldSupplierEmail As String,
      ByVal strfldSupplierWeb As String,
      ByVal strfldSupplierABN As String,
      ByVal strfldSupplierContact1 As String,
      ByVal strfldSupplierContact2 As String,
      ByVal blnfldSupplierActive As Boolean,
      ByVal strfldSupplierState As String,
      ByVal strfldSupplierTerms As String,
      ByVal blnfldSupplierExcludeExport As Boolean?)
        Using objPerfomance As New TraceObject()
            Dim strSQL As String
            Try
                strSQL = "UPDATE [Supplier] SET " &
                  "[fldSupplierName] = @fldSupplierName, " &
                  "[fldSupplierAddress] = @fldSupplierAddress, " &
                  "[fldSupplierCity] = @fldSupplierCity, " &
                  "[fldSupplierPostCode] = @fldSupplierPostCode, " &
                  "[fldSupplierTel] = @fldSupplierTel, " &
                  "[fldSupplierFax] = @fldSupplierFax, " &
                  "[fldSupplierEmail] = @fldSupplierEmail, " &
                  "[fldSupplierWeb] = @fldSupplierWeb, " &
                  "[fldSupplierABN] = @fldSupplierABN, " &
                  "[fldSupplierContact1] = @fldSupplierContact1, " &
                  "[fldSupplierContact2] = @fldSupplierContact2, " &
                  "[fldSupplierActive] = @fldSupplierActive, " &
                  "[fldSupplierState] = @fldSupplierState, " &
                  "[fldSupplierTerms] = @fldSupplierTerms, " &
                  "[fldSupplierExcludeExport] = @fldSupplierExcludeExport" &
                  " WHERE [fldSupplierCode] = @fldSupplierCode"

                Using cmdToExecute As New SqlCommand(strSQL, scConnection)
                    cmdToExecute.CommandTimeout = 60

                    cmdToExecute.Parameters.Add("@fldSupplierCode", SqlDbType.VarChar).Value = strfldSupplierCode
                    cmdToExecute.Parameters.Add("@fldSupplierName", SqlDbType.VarChar).Value = strfldSupplierName
                    cmdToExecute.Parameters.Add("@fldSupplierAddress", SqlDbType.VarChar).Value = strfldSupplierAddress
                    cmdToExecute.Parameters.Add("@fldSupplierCity", SqlDbType.VarChar).Value = strfldSupplierCity
                    cmdToExecute.Parameters.Add("@fldSupplierPostCode", SqlDbType.VarChar).Value = strfldSupplierPostCode
                    cmdToExecute.Parameters.Add("@fldSupplierTel", SqlDbType.VarChar).Value = strfldSupplierTel
                    cmdToExecute.Parameters.Add("@fldSupplierFax", SqlDbType.VarChar).Value = strfldSupplierFax
                    cmdToExecute.Parameters.Add("@fldSupplierEmail", SqlDbType.NVarChar).Value = strfldSupplierEmail
                    cmdToExecute.Parameters.Add("@fldSupplierWeb", SqlDbType.VarChar).Value = strfldSupplierWeb
                    cmdToExecute.Parameters.Add("@fldSupplierABN", SqlDbType.VarChar).Value = strfldSupplierABN
                    cmdToExecute.Parameters.Add("@fldSupplierContact1", SqlDbType.VarChar).Value = strfldSupplierContact1
                    cmdToExecute.Parameters.Add("@fldSupplierContact2", SqlDbType.VarChar).Value = strfldSupplierContact2
                    cmdToExecute.Parameters.Add("@fldSupplierActive", SqlDbType.Bit).Value = blnfldSupplierActive
                    cmdToExecute.Parameters.Add("@fldSupplierState", SqlDbType.VarChar).Value = strfldSupplierState
                    ' Same Nothing-to-DBNull mapping as the own-connection overload, again only
                    ' for Terms and ExcludeExport.
                    If strfldSupplierTerms Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldSupplierTerms", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldSupplierTerms", SqlDbType.NVarChar).Value = strfldSupplierTerms
                    End If
                    If blnfldSupplierExcludeExport Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldSupplierExcludeExport", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldSupplierExcludeExport", SqlDbType.Bit).Value = blnfldSupplierExcludeExport
                    End If

                    ' Runs on the caller's connection, which stays open after this returns or
                    ' throws; closing it is left to the caller.
                    cmdToExecute.ExecuteNonQuery()

                End Using

            Catch exError As System.Threading.ThreadAbortException
                objPerfomance.Exception(exError)
                Throw

            Catch exError As Exception
                objPerfomance.Exception(exError)
                Throw New ApplicationException("clsDbSupplier.Update: Error updating record in table ""Supplier"": " & exError.Message, exError)

            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Row-based update on the caller's open connection, with the same SQL and value mapping as the
    ''' row overload that opens its own connection. The connection is left open, and, like the other
    ''' caller-connection updates, no transaction is set on the command.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection,
      ByVal drRow As clsDrSupplier)
        Using objPerfomance As New TraceObject()
            Dim strSQL As String
            Try
                strSQL = "UPDATE [Supplier] SET " &
                  "[fldSupplierName] = @fldSupplierName, " &
                  "[fldSupplierAddress] = @fldSupplierAddress, " &
                  "[fldSupplierCity] = @fldSupplierCity, " &
                  "[fldSupplierPostCode] = @fldSupplierPostCode, " &
                  "[fldSupplierTel] = @fldSupplierTel, " &
                  "[fldSupplierFax] = @fldSupplierFax, " &
                  "[fldSupplierEmail] = @fldSupplierEmail, " &
                  "[fldSupplierWeb] = @fldSupplierWeb, " &
                  "[fldSupplierABN] = @fldSupplierABN, " &
                  "[fldSupplierContact1] = @fldSupplierContact1, " &
                  "[fldSupplierContact2] = @fldSupplierContact2, " &
                  "[fldSupplierActive] = @fldSupplierActive, " &
                  "[fldSupplierState] = @fldSupplierState, " &
                  "[fldSupplierTerms] = @fldSupplierTerms, " &
                  "[fldSupplierExcludeExport] = @fldSupplierExcludeExport" &
                  " WHERE [fldSupplierCode] = @fldSupplierCode"

                Using cmdToExecute As New SqlCommand(strSQL, scConnection)
                    cmdToExecute.CommandTimeout = 60

                    ' As in the other row overloads, the key and every value come straight from
                    ' drRow, so the row must already carry the intended code before this call.
                    cmdToExecute.Parameters.Add("@fldSupplierCode", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldSupplierCode)
                    cmdToExecute.Parameters.Add("@fldSupplierName", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldSupplierName)
                    cmdToExecute.Parameters.Add("@fldSupplierAddress", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldSupplierAddress)
                    cmdToExecute.Parameters.Add("@fldSupplierCity", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldSupplierCity)
                    cmdToExecute.Parameters.Add("@fldSupplierPostCode", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldSupplierPostCode)
                    cmdToExecute.Parameters.Add("@fldSupplierTel", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldSupplierTel)
                    cmdToExecute.Parameters.Add("@fldSupplierFax", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldSupplierFax)
                    cmdToExecute.Parameters.Add("@fldSupplierEmail", SqlDbType.NVarChar).Value = drRow.Item(FieldNamefldSupplierEmail)
                    cmdToExecute.Parameters.Add("@fldSupplierWeb", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldSupplierWeb)
                    cmdToExecute.Parameters.Add("@fldSupplierABN", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldSupplierABN)
                    cmdToExecute.Parameters.Add("@fldSupplierContact1", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldSupplierContact1)
                    cmdToExecute.Parameters.Add("@fldSupplierContact2", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldSupplierContact2)
                    cmdToExecute.Parameters.Add("@fldSupplierActive", SqlDbType.Bit).Value = drRow.Item(FieldNamefldSupplierActive)
                    cmdToExecute.Parameters.Add("@fldSupplierState", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldSupplierState)
                    cmdToExecute.Parameters.Add("@fldSupplierTerms", SqlDbType.NVarChar).Value = drRow.Item(FieldNamefldSupplierTerms)
                    cmdToExecute.Parameters.Add("@fldSupplierExcludeExport", SqlDbType.Bit).Value = drRow.Item(FieldNamefldSupplierExcludeExport)

                    cmdToExecute.ExecuteNonQuery()

                End Using

            Catch exError As System.Threading.ThreadAbortException
                objPerfomance.Exception(exError)
                Throw

            Catch exError As Exception
                objPerfomance.Exception(exError)
                Throw New ApplicationException("clsDbSupplier.Update: Error updating record in table ""Supplier"": " & exError.Message, exError)

            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Partial-column update on the caller's open connection. It builds the SET list from parameter
    ''' names exactly as the ParamArray overload above does, then runs it without opening, closing
    ''' or enlisting a transaction.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection,
      ByVal strfldSupplierCode As String,
      ParamArray aspParams() As SqlParameter)
        Using objPerfomance As New TraceObject()
            Dim strSQL As String
            Dim lstParams As New Generic.List(Of String)
            Try
                ' Validation again precedes the command, so a name without '@' throws before
                ' anything is sent on scConnection.
                For Each prmParam As SqlParameter In aspParams
                    If Not prmParam.ParameterName.StartsWith("@") Then _
                      Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & prmParam.ParameterName)
                    lstParams.Add("[" & prmParam.ParameterName.TrimStart("@"c) & "] = " & prmParam.ParameterName)
                Next

                strSQL = "UPDATE [Supplier] SET " &
                  String.Join(", ", lstParams.ToArray()) &
                  " WHERE [fldSupplierCode] = @fldSupplierCode"

                Using cmdToExecute As New SqlCommand(strSQL, scConnection)
                    cmdToExecute.CommandTimeout = 60

                    cmdToExecute.Parameters.Add("@fldSupplierCode", SqlDbType.VarChar).Value = strfldSupplierCode
                    ' strSQL was built from these same objects' names, so the placeholders and the
                    ' bound parameters agree as long as no name changes in between.
                    cmdToExecute.Parameters.AddRange(aspParams)
                    cmdToExecute.ExecuteNonQuery()

                End Using

            Catch exError As System.Threading.ThreadAbortException
                objPerfomance.Exception(exError)
                Throw

            Catch exError As Exception
                objPerfomance.Exception(exError)
                ' After a failure, the caller-supplied connection is neither closed nor reset
                ' here; its state is for the caller to check.
                Throw New ApplicationException("clsDbSupplier.Update: Error updating record in table ""Supplier"": " & exError.Message, exError)

            End Try
        End Using
    End Sub

End Class
