' Writes one supplier record into the [Supplier] table with a parameterized INSERT against SQL
' Server. There are five shared overloads, and they differ only in where the values and the
' connection come from. Values arrive either as sixteen typed arguments or as a clsDrSupplier row
' read through the FieldName constants. The connection is either opened here from
' g_strConnectionString or supplied open by the caller, optionally with a transaction. Every
' overload builds the same column list and parameters, so a column change must be made in the
' constants, the SQL text and each parameter block together. Failures inside the insert are logged
' through a TraceObject and rethrown, wrapped in ApplicationException unless they are thread
' aborts.
Imports System.Data.SqlClient

''' <summary>
''' Provides methods to interact with table "Supplier"
''' </summary>
Partial Public NotInheritable Class clsDbSupplier

    ''' <summary>Field name (Supplier Code)</summary>
    Public Const FieldNamefldSupplierCode As String = "fldSupplierCode"

    ''' <summary>Field type (Supplier Code)</summary>
    Public Const FieldTypefldSupplierCode As SqlDbType = SqlDbType.VarChar
    ''' <summary>Field name (supplier name)</summary>
    Public Const FieldNamefldSupplierName As String = "fldSupplierName"

    ''' <summary>Field type (supplier name)</summary>
    Public Const FieldTypefldSupplierName As SqlDbType = SqlDbType.VarChar
    ''' <summary>Field name (supplier address)</summary>
    Public Const FieldNamefldSupplierAddress As String = "fldSupplierAddress"

    ''' <summary>Field type (supplier address)</summary>
    Public Const FieldTypefldSupplierAddress As SqlDbType = SqlDbType.VarChar
    ''' <summary>Field name (Supplier City)</summary>
    Public Const FieldNamefldSupplierCity As String = "fldSupplierCity"

    ''' <summary>Field type (Supplier City)</summary>
    Public Const FieldTypefldSupplierCity As SqlDbType = SqlDbType.VarChar
    ''' <summary>Field name (supplier postcode)</summary>
    Public Const FieldNamefldSupplierPostCode As String = "fldSupplierPostCode"

    ''' <summary>Field type (supplier postcode)</summary>
    Public Const FieldTypefldSupplierPostCode As SqlDbType = SqlDbType.VarChar
    ''' <summary>Field name (supplier tel)</summary>
    Public Const FieldNamefldSupplierTel As String = "fldSupplierTel"

    ''' <summary>Field type (supplier tel)</summary>
    Public Const FieldTypefldSupplierTel As SqlDbType = SqlDbType.VarChar
    ''' <summary>Field name (supplier fax)</summary>
    Public Const FieldNamefldSupplierFax As String = "fldSupplierFax"

    ''' <summary>Field type (supplier fax)</summary>
    Public Const FieldTypefldSupplierFax As SqlDbType = SqlDbType.VarChar
    ''' <summary>Field name (supplier email)</summary>
    Public Const FieldNamefldSupplierEmail As String = "fldSupplierEmail"

    ''' <summary>Field type (supplier email)</summary>
    Public Const FieldTypefldSupplierEmail As SqlDbType = SqlDbType.NVarChar
    ''' <summary>Field name (Supplier Web)</summary>
    Public Const FieldNamefldSupplierWeb As String = "fldSupplierWeb"

    ''' <summary>Field type (Supplier Web)</summary>
    Public Const FieldTypefldSupplierWeb As SqlDbType = SqlDbType.VarChar
    ''' <summary>Field name (supplier abn)</summary>
    Public Const FieldNamefldSupplierABN As String = "fldSupplierABN"

    ''' <summary>Field type (supplier abn)</summary>
    Public Const FieldTypefldSupplierABN As SqlDbType = SqlDbType.VarChar
    ''' <summary>Field name (Supplier Contact1)</summary>
    Public Const FieldNamefldSupplierContact1 As String = "fldSupplierContact1"

    ''' <summary>Field type (Supplier Contact1)</summary>
    Public Const FieldTypefldSupplierContact1 As SqlDbType = SqlDbType.VarChar
    ''' <summary>Field name (Supplier Contact2)</summary>
    Public Const FieldNamefldSupplierContact2 As String = "fldSupplierContact2"

    ''' <summary>Field type (Supplier Contact2)</summary>
    Public Const FieldTypefldSupplierContact2 As SqlDbType = SqlDbType.VarChar
    ''' <summary>Field name (Supplier Active)</summary>
    Public Const FieldNamefldSupplierActive As String = "fldSupplierActive"

    ''' <summary>Field type (Supplier Active)</summary>
    Public Const FieldTypefldSupplierActive As SqlDbType = SqlDbType.Bit
    ''' <summary>Field name (supplier state)</summary>
    Public Const FieldNamefldSupplierState As String = "fldSupplierState"

    ''' <summary>Field type (supplier state)</summary>
    Public Const FieldTypefldSupplierState As SqlDbType = SqlDbType.VarChar
    ''' <summary>Field name (Payment terms)</summary>
    Public Const FieldNamefldSupplierTerms As String = "fldSupplierTerms"

    ''' <summary>Field type (Payment terms)</summary>
    Public Const FieldTypefldSupplierTerms As SqlDbType = SqlDbType.NVarChar
    ''' <summary>Field name (Exclude from export)</summary>
    Public Const FieldNamefldSupplierExcludeExport As String = "fldSupplierExcludeExport"

    ''' <summary>Field type (Exclude from export)</summary>
    Public Const FieldTypefldSupplierExcludeExport As SqlDbType = SqlDbType.Bit

    ''' <summary>
    ''' Insert a record into the database. Uses SQL insert.
    ''' </summary>
    ''' <param name="strfldSupplierCode">Supplier Code</param>
    ''' <param name="strfldSupplierName">supplier name</param>
    ''' <param name="strfldSupplierAddress">supplier address</param>
    ''' <param name="strfldSupplierCity">Supplier City</param>
    ''' <param name="strfldSupplierPostCode">supplier postcode</param>
    ''' <param name="strfldSupplierTel">supplier tel</param>
    ''' <param name="strfldSupplierFax">supplier fax</param>
    ''' <param name="strfldSupplierEmail">supplier email</param>
    ''' <param name="strfldSupplierWeb">Supplier Web</param>
    ''' <param name="strfldSupplierABN">supplier abn</param>
    ''' <param name="strfldSupplierContact1">Supplier Contact1</param>
    ''' <param name="strfldSupplierContact2">Supplier Contact2</param>
    ''' <param name="blnfldSupplierActive">Supplier Active</param>
    ''' <param name="strfldSupplierState">supplier state</param>
    ''' <param name="strfldSupplierTerms">Payment terms</param>
    ''' <param name="blnfldSupplierExcludeExport">Exclude from export</param>
    Friend Shared Sub Insert(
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

        ' The TraceObject lives for the whole call and is disposed when the Sub exits, whether it
        ' succeeds or rethrows. The catch blocks below hand it each exception before the exception
        ' leaves the method.
        Using LOG As New TraceObject

            ' Everything that can fail against the database, from opening the connection to
            ' executing the command, sits inside this Try so that every such error reaches the
            ' logging catch blocks.
            Try
                ' Column names and @-parameter names must appear in the same order in the two
                ' lists, because INSERT pairs them by position. The parameters themselves are
                ' bound by name below, so the order of the Parameters.Add calls does not matter.
                ' Values never enter this text, so quotes or other characters in supplier data do
                ' not alter the statement.
                Dim strSQL As String = "INSERT INTO [Supplier] (" _
                    & "[fldSupplierCode], " _
                    & "[fldSupplierName], " _
                    & "[fldSupplierAddress], " _
                    & "[fldSupplierCity], " _
                    & "[fldSupplierPostCode], " _
                    & "[fldSupplierTel], " _
                    & "[fldSupplierFax], " _
                    & "[fldSupplierEmail], " _
                    & "[fldSupplierWeb], " _
                    & "[fldSupplierABN], " _
                    & "[fldSupplierContact1], " _
                    & "[fldSupplierContact2], " _
                    & "[fldSupplierActive], " _
                    & "[fldSupplierState], " _
                    & "[fldSupplierTerms], " _
                    & "[fldSupplierExcludeExport]" _
                    & ") VALUES (" _
                    & "@fldSupplierCode, " _
                    & "@fldSupplierName, " _
                    & "@fldSupplierAddress, " _
                    & "@fldSupplierCity, " _
                    & "@fldSupplierPostCode, " _
                    & "@fldSupplierTel, " _
                    & "@fldSupplierFax, " _
                    & "@fldSupplierEmail, " _
                    & "@fldSupplierWeb, " _
                    & "@fldSupplierABN, " _
                    & "@fldSupplierContact1, " _
                    & "@fldSupplierContact2, " _
                    & "@fldSupplierActive, " _
                    & "@fldSupplierState, " _
                    & "@fldSupplierTerms, " _
                    & "@fldSupplierExcludeExport" _
                    & ")"

                ' This overload owns its connection. It is opened from the global
                ' g_strConnectionString and disposed at the end of the Using, so nothing else the
                ' caller does shares this connection.
                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    ' The connection must be open before ExecuteNonQuery runs. A bad connection
                    ' string or an unreachable server fails here and is reported through the
                    ' generic catch as an insert error.
                    scConnection.Open()

                    ' The nested Using blocks dispose the command before the connection, on
                    ' success and on failure alike.
                    Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                        ' The insert gets sixty seconds, instead of the SqlCommand default of
                        ' thirty, before it is abandoned with a timeout exception.
                        scCommand.CommandTimeout = 60
                        ' Each SqlDbType here matches the corresponding FieldType constant above,
                        ' for example VarChar for the code. This method does not read the
                        ' constants, so a type change must be copied into every overload by hand.
                        scCommand.Parameters.Add("@fldSupplierCode", SqlDbType.VarChar).Value = strfldSupplierCode
                        scCommand.Parameters.Add("@fldSupplierName", SqlDbType.VarChar).Value = strfldSupplierName
                        scCommand.Parameters.Add("@fldSupplierAddress", SqlDbType.VarChar).Value = strfldSupplierAddress
                        scCommand.Parameters.Add("@fldSupplierCity", SqlDbType.VarChar).Value = strfldSupplierCity
                        scCommand.Parameters.Add("@fldSupplierPostCode", SqlDbType.VarChar).Value = strfldSupplierPostCode
                        scCommand.Parameters.Add("@fldSupplierTel", SqlDbType.VarChar).Value = strfldSupplierTel
                        scCommand.Parameters.Add("@fldSupplierFax", SqlDbType.VarChar).Value = strfldSupplierFax
                        ' Email is sent as NVarChar, like Terms, so Unicode characters keep their
                        ' value. The VarChar fields are sent as non-Unicode text, where characters
                        ' outside the server's code page can be replaced.
                        scCommand.Parameters.Add("@fldSupplierEmail", SqlDbType.NVarChar).Value = strfldSupplierEmail
                        scCommand.Parameters.Add("@fldSupplierWeb", SqlDbType.VarChar).Value = strfldSupplierWeb
                        scCommand.Parameters.Add("@fldSupplierABN", SqlDbType.VarChar).Value = strfldSupplierABN
                        scCommand.Parameters.Add("@fldSupplierContact1", SqlDbType.VarChar).Value = strfldSupplierContact1
                        scCommand.Parameters.Add("@fldSupplierContact2", SqlDbType.VarChar).Value = strfldSupplierContact2
                        ' A Boolean bound to a Bit parameter is stored as 1 for True and 0 for
                        ' False. This argument is not nullable, so each row inserted through this
                        ' overload gets an explicit active flag.
                        scCommand.Parameters.Add("@fldSupplierActive", SqlDbType.Bit).Value = blnfldSupplierActive
                        scCommand.Parameters.Add("@fldSupplierState", SqlDbType.VarChar).Value = strfldSupplierState

                        ' Terms is tested for Nothing here. SqlClient treats a parameter whose
                        ' Value is Nothing as not supplied, which makes the statement fail, so
                        ' Nothing is turned into DBNull.Value to store SQL NULL. An empty string
                        ' is not Nothing: Nothing gives NULL, while an empty string is stored as
                        ' an empty string.
                        If strfldSupplierTerms Is Nothing Then
                            scCommand.Parameters.Add("@fldSupplierTerms", SqlDbType.NVarChar).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@fldSupplierTerms", SqlDbType.NVarChar).Value = strfldSupplierTerms
                        End If

                        ' ExcludeExport is a Nullable Boolean, so three states can reach the
                        ' column: no value becomes NULL through DBNull.Value, True becomes 1 and
                        ' False becomes 0.
                        If Not blnfldSupplierExcludeExport.HasValue Then
                            scCommand.Parameters.Add("@fldSupplierExcludeExport", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            ' Boxing a Nullable that has a value yields the plain Boolean, so the
                            ' Bit parameter receives True or False rather than a Nullable wrapper.
                            scCommand.Parameters.Add("@fldSupplierExcludeExport", SqlDbType.Bit).Value = blnfldSupplierExcludeExport
                        End If
                        ' The returned row count is ignored. Success is signalled only by
                        ' returning normally, and a constraint violation, such as a duplicate key
                        ' if the table enforces one, arrives as a SqlException that the generic
                        ' catch wraps.
                        scCommand.ExecuteNonQuery()
                    End Using 'scCommand

                    ' Closing here releases the connection once the insert succeeds. If an
                    ' exception skips this line, disposal at End Using still closes it.
                    scConnection.Close()
                End Using 'scConnection

            Catch ex As System.Threading.ThreadAbortException
                ' A ThreadAbortException is caught first so that it is logged and then rethrown
                ' unchanged with Throw, which keeps its stack trace. Without this catch it would
                ' fall into the generic catch and be wrapped in an ApplicationException.
                LOG.Exception(ex)
                Throw
            Catch ex As Exception
                ' Any other failure, including timeouts and SQL errors, is logged and replaced by
                ' an ApplicationException. Its message adds the table name to the original
                ' message, and its InnerException holds the original, so callers that catch
                ' SqlException directly will not see it at the top level.
                LOG.Exception(ex)
                Throw New ApplicationException("clsDbSupplier.Insert: Error inserting record to table ""Supplier"": " & ex.Message, ex)
            End Try

        End Using

    End Sub 'Insert

    ''' <summary>
    ''' Insert a record into the database.
    ''' </summary>
    ''' <param name="drRow">A record containing values to be inserted</param>
    Friend Shared Sub InsertManualKeys(ByVal drRow As clsDrSupplier)

        ' Same logging lifetime as in Insert: the TraceObject is disposed on exit and is handed
        ' each caught exception before that exception is rethrown.
        Using LOG As New TraceObject

            ' Errors from opening the connection, reading values from drRow and executing the
            ' insert are all caught below.
            Try
                ' The statement text is identical to Insert's, and only the source of the values
                ' differs. This column list must stay in step with the other four copies in the
                ' class.
                Dim strSQL As String = "INSERT INTO [Supplier] (" _
                    & "[fldSupplierCode], " _
                    & "[fldSupplierName], " _
                    & "[fldSupplierAddress], " _
                    & "[fldSupplierCity], " _
                    & "[fldSupplierPostCode], " _
                    & "[fldSupplierTel], " _
                    & "[fldSupplierFax], " _
                    & "[fldSupplierEmail], " _
                    & "[fldSupplierWeb], " _
                    & "[fldSupplierABN], " _
                    & "[fldSupplierContact1], " _
                    & "[fldSupplierContact2], " _
                    & "[fldSupplierActive], " _
                    & "[fldSupplierState], " _
                    & "[fldSupplierTerms], " _
                    & "[fldSupplierExcludeExport]" _
                    & ") VALUES (" _
                    & "@fldSupplierCode, " _
                    & "@fldSupplierName, " _
                    & "@fldSupplierAddress, " _
                    & "@fldSupplierCity, " _
                    & "@fldSupplierPostCode, " _
                    & "@fldSupplierTel, " _
                    & "@fldSupplierFax, " _
                    & "@fldSupplierEmail, " _
                    & "@fldSupplierWeb, " _
                    & "@fldSupplierABN, " _
                    & "@fldSupplierContact1, " _
                    & "@fldSupplierContact2, " _
                    & "@fldSupplierActive, " _
                    & "@fldSupplierState, " _
                    & "@fldSupplierTerms, " _
                    & "@fldSupplierExcludeExport" _
                    & ")"

                ' Like the first Insert overload, this one opens and disposes a private connection
                ' from g_strConnectionString rather than joining a caller's connection or
                ' transaction.
                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        ' Each value is read from drRow using the FieldName constant for its
                        ' column. The constant, the row's column name and the @-parameter must
                        ' therefore all refer to the same column, or the value lands in the wrong
                        ' place or the lookup fails inside the Try.
                        scCommand.Parameters.Add("@fldSupplierCode", SqlDbType.VarChar).Value = drRow(FieldNamefldSupplierCode)
                        scCommand.Parameters.Add("@fldSupplierName", SqlDbType.VarChar).Value = drRow(FieldNamefldSupplierName)
                        scCommand.Parameters.Add("@fldSupplierAddress", SqlDbType.VarChar).Value = drRow(FieldNamefldSupplierAddress)
                        scCommand.Parameters.Add("@fldSupplierCity", SqlDbType.VarChar).Value = drRow(FieldNamefldSupplierCity)
                        scCommand.Parameters.Add("@fldSupplierPostCode", SqlDbType.VarChar).Value = drRow(FieldNamefldSupplierPostCode)
                        scCommand.Parameters.Add("@fldSupplierTel", SqlDbType.VarChar).Value = drRow(FieldNamefldSupplierTel)
                        scCommand.Parameters.Add("@fldSupplierFax", SqlDbType.VarChar).Value = drRow(FieldNamefldSupplierFax)
                        scCommand.Parameters.Add("@fldSupplierEmail", SqlDbType.NVarChar).Value = drRow(FieldNamefldSupplierEmail)
                        scCommand.Parameters.Add("@fldSupplierWeb", SqlDbType.VarChar).Value = drRow(FieldNamefldSupplierWeb)
                        scCommand.Parameters.Add("@fldSupplierABN", SqlDbType.VarChar).Value = drRow(FieldNamefldSupplierABN)
                        scCommand.Parameters.Add("@fldSupplierContact1", SqlDbType.VarChar).Value = drRow(FieldNamefldSupplierContact1)
                        scCommand.Parameters.Add("@fldSupplierContact2", SqlDbType.VarChar).Value = drRow(FieldNamefldSupplierContact2)
                        ' The row's value goes to the Bit parameter as it stands, with no
                        ' conversion in this method, so the row must already hold a value that the
                        ' Bit type accepts.
                        scCommand.Parameters.Add("@fldSupplierActive", SqlDbType.Bit).Value = drRow(FieldNamefldSupplierActive)
                        scCommand.Parameters.Add("@fldSupplierState", SqlDbType.VarChar).Value = drRow(FieldNamefldSupplierState)
                        ' Terms and ExcludeExport take the row's value directly. This method adds
                        ' none of the DBNull substitution that the argument-based Insert overloads
                        ' perform, so NULL is stored only if the row itself returns a database
                        ' null.
                        scCommand.Parameters.Add("@fldSupplierTerms", SqlDbType.NVarChar).Value = drRow(FieldNamefldSupplierTerms)
                        scCommand.Parameters.Add("@fldSupplierExcludeExport", SqlDbType.Bit).Value = drRow(FieldNamefldSupplierExcludeExport)
                        ' As in Insert, the affected-row count is discarded, and only an exception
                        ' signals failure.
                        scCommand.ExecuteNonQuery()
                    End Using 'scCommand

                    ' Closing releases the private connection after a successful insert; End Using
                    ' disposes it on every path.
                    scConnection.Close()
                End Using 'scConnection

            Catch ex As System.Threading.ThreadAbortException
                ' Thread aborts are logged and rethrown untouched, the same way as in Insert.
                LOG.Exception(ex)
                Throw
            Catch ex As Exception
                ' Other failures are logged and wrapped in an ApplicationException with the same
                ' message text used by Insert, with the original exception as InnerException.
                LOG.Exception(ex)
                Throw New ApplicationException("clsDbSupplier.Insert: Error inserting record to table ""Supplier"": " & ex.Message, ex)
            End Try

        End Using

    End Sub 'InsertManualKeys

    ''' <summary>
    ''' Insert a record into the database. Uses SQL insert.
    ''' </summary>
    ''' <param name="scConnection">Sql Connection to use</param>
    ''' <param name="strfldSupplierCode">Supplier Code</param>
    ''' <param name="strfldSupplierName">supplier name</param>
    ''' <param name="strfldSupplierAddress">supplier address</param>
    ''' <param name="strfldSupplierCity">Supplier City</param>
    ''' <param name="strfldSupplierPostCode">supplier postcode</param>
    ''' <param name="strfldSupplierTel">supplier tel</param>
    ''' <param name="strfldSupplierFax">supplier fax</param>
    ''' <param name="strfldSupplierEmail">supplier email</param>
    ''' <param name="strfldSupplierWeb">Supplier Web</param>
    ''' <param name="strfldSupplierABN">supplier abn</param>
    ''' <param name="strfldSupplierContact1">Supplier Contact1</param>
    ''' <param name="strfldSupplierContact2">Supplier Contact2</param>
    ''' <param name="blnfldSupplierActive">Supplier Active</param>
    ''' <param name="strfldSupplierState">supplier state</param>
    ''' <param name="strfldSupplierTerms">Payment terms</param>
    ''' <param name="blnfldSupplierExcludeExport">Exclude from export</param>
    Friend Shared Sub Insert(
        ByVal scConnection As SqlConnection,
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

        ' This overload borrows the caller's connection, so it neither opens nor closes it. The
        ' caller must pass an open SqlConnection and dispose it afterwards.
        Using LOG As New TraceObject

            Try
                ' The column list and parameter names are the same as in every other overload;
                ' they must be kept identical when the table changes.
                Dim strSQL As String = "INSERT INTO [Supplier] (" _
                    & "[fldSupplierCode], " _
                    & "[fldSupplierName], " _
                    & "[fldSupplierAddress], " _
                    & "[fldSupplierCity], " _
                    & "[fldSupplierPostCode], " _
                    & "[fldSupplierTel], " _
                    & "[fldSupplierFax], " _
                    & "[fldSupplierEmail], " _
                    & "[fldSupplierWeb], " _
                    & "[fldSupplierABN], " _
                    & "[fldSupplierContact1], " _
                    & "[fldSupplierContact2], " _
                    & "[fldSupplierActive], " _
                    & "[fldSupplierState], " _
                    & "[fldSupplierTerms], " _
                    & "[fldSupplierExcludeExport]" _
                    & ") VALUES (" _
                    & "@fldSupplierCode, " _
                    & "@fldSupplierName, " _
                    & "@fldSupplierAddress, " _
                    & "@fldSupplierCity, " _
                    & "@fldSupplierPostCode, " _
                    & "@fldSupplierTel, " _
                    & "@fldSupplierFax, " _
                    & "@fldSupplierEmail, " _
                    & "@fldSupplierWeb, " _
                    & "@fldSupplierABN, " _
                    & "@fldSupplierContact1, " _
                    & "@fldSupplierContact2, " _
                    & "@fldSupplierActive, " _
                    & "@fldSupplierState, " _
                    & "@fldSupplierTerms, " _
                    & "@fldSupplierExcludeExport" _
                    & ")"

                ' The command is bound to the caller's connection with no transaction. If that
                ' connection has a pending local SqlTransaction, SqlClient refuses to run a
                ' command that does not carry it, so such callers need the overload that takes
                ' stTransaction.
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    ' Parameter types and the NULL handling below match the first Insert overload
                    ' exactly. A change to either must be mirrored there and in the transactional
                    ' overload.
                    scCommand.Parameters.Add("@fldSupplierCode", SqlDbType.VarChar).Value = strfldSupplierCode
                    scCommand.Parameters.Add("@fldSupplierName", SqlDbType.VarChar).Value = strfldSupplierName
                    scCommand.Parameters.Add("@fldSupplierAddress", SqlDbType.VarChar).Value = strfldSupplierAddress
                    scCommand.Parameters.Add("@fldSupplierCity", SqlDbType.VarChar).Value = strfldSupplierCity
                    scCommand.Parameters.Add("@fldSupplierPostCode", SqlDbType.VarChar).Value = strfldSupplierPostCode
                    scCommand.Parameters.Add("@fldSupplierTel", SqlDbType.VarChar).Value = strfldSupplierTel
                    scCommand.Parameters.Add("@fldSupplierFax", SqlDbType.VarChar).Value = strfldSupplierFax
                    scCommand.Parameters.Add("@fldSupplierEmail", SqlDbType.NVarChar).Value = strfldSupplierEmail
                    scCommand.Parameters.Add("@fldSupplierWeb", SqlDbType.VarChar).Value = strfldSupplierWeb
                    scCommand.Parameters.Add("@fldSupplierABN", SqlDbType.VarChar).Value = strfldSupplierABN
                    scCommand.Parameters.Add("@fldSupplierContact1", SqlDbType.VarChar).Value = strfldSupplierContact1
                    scCommand.Parameters.Add("@fldSupplierContact2", SqlDbType.VarChar).Value = strfldSupplierContact2
                    scCommand.Parameters.Add("@fldSupplierActive", SqlDbType.Bit).Value = blnfldSupplierActive
                    scCommand.Parameters.Add("@fldSupplierState", SqlDbType.VarChar).Value = strfldSupplierState
                    ' Nothing for Terms becomes DBNull.Value, so the column is stored as NULL
                    ' instead of the parameter counting as missing.
                    If strfldSupplierTerms Is Nothing Then
                        scCommand.Parameters.Add("@fldSupplierTerms", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldSupplierTerms", SqlDbType.NVarChar).Value = strfldSupplierTerms
                    End If
                    ' A Nullable without a value becomes NULL; otherwise its Boolean is stored as
                    ' 1 or 0.
                    If Not blnfldSupplierExcludeExport.HasValue Then
                        scCommand.Parameters.Add("@fldSupplierExcludeExport", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldSupplierExcludeExport", SqlDbType.Bit).Value = blnfldSupplierExcludeExport
                    End If
                    ' The insert runs on the caller's connection, and failure is reported back
                    ' only by an exception. No close follows, because the connection belongs to
                    ' the caller.
                    scCommand.ExecuteNonQuery()
                End Using 'scCommand

            Catch ex As System.Threading.ThreadAbortException
                ' Thread aborts are logged and rethrown unchanged, and this method does not touch
                ' the caller's connection.
                LOG.Exception(ex)
                Throw
            Catch ex As Exception
                ' Other failures are wrapped as in the first Insert. This method never closes the
                ' caller's connection, whatever the outcome.
                LOG.Exception(ex)
                Throw New ApplicationException("clsDbSupplier.Insert: Error inserting record to table ""Supplier"": " & ex.Message, ex)
            End Try

        End Using

    End Sub 'Insert

    ''' <summary>
    ''' Insert a record into the database.
    ''' </summary>
    ''' <param name="scConnection">Sql Connection to use</param>
    ''' <param name="drRow">A record containing values to be inserted</param>
    Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlConnection,
                                       ByVal drRow As clsDrSupplier)

        ' Same logging lifetime as the other overloads, covering the whole insert.
        Using LOG As New TraceObject

            Try
                Dim strSQL As String = "INSERT INTO [Supplier] (" _
                    & "[fldSupplierCode], " _
                    & "[fldSupplierName], " _
                    & "[fldSupplierAddress], " _
                    & "[fldSupplierCity], " _
                    & "[fldSupplierPostCode], " _
                    & "[fldSupplierTel], " _
                    & "[fldSupplierFax], " _
                    & "[fldSupplierEmail], " _
                    & "[fldSupplierWeb], " _
                    & "[fldSupplierABN], " _
                    & "[fldSupplierContact1], " _
                    & "[fldSupplierContact2], " _
                    & "[fldSupplierActive], " _
                    & "[fldSupplierState], " _
                    & "[fldSupplierTerms], " _
                    & "[fldSupplierExcludeExport]" _
                    & ") VALUES (" _
                    & "@fldSupplierCode, " _
                    & "@fldSupplierName, " _
                    & "@fldSupplierAddress, " _
                    & "@fldSupplierCity, " _
                    & "@fldSupplierPostCode, " _
                    & "@fldSupplierTel, " _
                    & "@fldSupplierFax, " _
                    & "@fldSupplierEmail, " _
                    & "@fldSupplierWeb, " _
                    & "@fldSupplierABN, " _
                    & "@fldSupplierContact1, " _
                    & "@fldSupplierContact2, " _
                    & "@fldSupplierActive, " _
                    & "@fldSupplierState, " _
                    & "@fldSupplierTerms, " _
                    & "@fldSupplierExcludeExport" _
                    & ")"

                ' This overload runs on the caller's open connection with no transaction. It
                ' combines the row-based values of the first InsertManualKeys with the
                ' borrowed-connection rules of the second Insert, including the refusal to run
                ' while the connection has a pending local transaction.
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    ' Values come from drRow through the FieldName constants, exactly as in the
                    ' first InsertManualKeys, with no DBNull substitution added here.
                    scCommand.Parameters.Add("@fldSupplierCode", SqlDbType.VarChar).Value = drRow(FieldNamefldSupplierCode)
                    scCommand.Parameters.Add("@fldSupplierName", SqlDbType.VarChar).Value = drRow(FieldNamefldSupplierName)
                    scCommand.Parameters.Add("@fldSupplierAddress", SqlDbType.VarChar).Value = drRow(FieldNamefldSupplierAddress)
                    scCommand.Parameters.Add("@fldSupplierCity", SqlDbType.VarChar).Value = drRow(FieldNamefldSupplierCity)
                    scCommand.Parameters.Add("@fldSupplierPostCode", SqlDbType.VarChar).Value = drRow(FieldNamefldSupplierPostCode)
                    scCommand.Parameters.Add("@fldSupplierTel", SqlDbType.VarChar).Value = drRow(FieldNamefldSupplierTel)
                    scCommand.Parameters.Add("@fldSupplierFax", SqlDbType.VarChar).Value = drRow(FieldNamefldSupplierFax)
                    scCommand.Parameters.Add("@fldSupplierEmail", SqlDbType.NVarChar).Value = drRow(FieldNamefldSupplierEmail)
                    scCommand.Parameters.Add("@fldSupplierWeb", SqlDbType.VarChar).Value = drRow(FieldNamefldSupplierWeb)
                    scCommand.Parameters.Add("@fldSupplierABN", SqlDbType.VarChar).Value = drRow(FieldNamefldSupplierABN)
                    scCommand.Parameters.Add("@fldSupplierContact1", SqlDbType.VarChar).Value = drRow(FieldNamefldSupplierContact1)
                    scCommand.Parameters.Add("@fldSupplierContact2", SqlDbType.VarChar).Value = drRow(FieldNamefldSupplierContact2)
                    scCommand.Parameters.Add("@fldSupplierActive", SqlDbType.Bit).Value = drRow(FieldNamefldSupplierActive)
                    scCommand.Parameters.Add("@fldSupplierState", SqlDbType.VarChar).Value = drRow(FieldNamefldSupplierState)
                    scCommand.Parameters.Add("@fldSupplierTerms", SqlDbType.NVarChar).Value = drRow(FieldNamefldSupplierTerms)
                    scCommand.Parameters.Add("@fldSupplierExcludeExport", SqlDbType.Bit).Value = drRow(FieldNamefldSupplierExcludeExport)
                    ' There is no close after the insert, because the connection stays owned by
                    ' the caller.
                    scCommand.ExecuteNonQuery()
                End Using 'scCommand

            Catch ex As System.Threading.ThreadAbortException
                ' Thread aborts are logged and rethrown unchanged.
                LOG.Exception(ex)
                Throw
            Catch ex As Exception
                ' Other failures are wrapped with the same message as Insert; the caller's
                ' connection is left for the caller to handle.
                LOG.Exception(ex)
                Throw New ApplicationException("clsDbSupplier.Insert: Error inserting record to table ""Supplier"": " & ex.Message, ex)
            End Try

        End Using

    End Sub 'InsertManualKeys

    ''' <summary>
    ''' Insert a record into the database. Uses SQL insert.
    ''' </summary>
    ''' <param name="scConnection">Sql Connection to use</param>
    ''' <param name="stTransaction">Sql Transaction to use</param>
    ''' <param name="strfldSupplierCode">Supplier Code</param>
    ''' <param name="strfldSupplierName">supplier name</param>
    ''' <param name="strfldSupplierAddress">supplier address</param>
    ''' <param name="strfldSupplierCity">Supplier City</param>
    ''' <param name="strfldSupplierPostCode">supplier postcode</param>
    ''' <param name="strfldSupplierTel">supplier tel</param>
    ''' <param name="strfldSupplierFax">supplier fax</param>
    ''' <param name="strfldSupplierEmail">supplier email</param>
    ''' <param name="strfldSupplierWeb">Supplier Web</param>
    ''' <param name="strfldSupplierABN">supplier abn</param>
    ''' <param name="strfldSupplierContact1">Supplier Contact1</param>
    ''' <param name="strfldSupplierContact2">Supplier Contact2</param>
    ''' <param name="blnfldSupplierActive">Supplier Active</param>
    ''' <param name="strfldSupplierState">supplier state</param>
    ''' <param name="strfldSupplierTerms">Payment terms</param>
    ''' <param name="blnfldSupplierExcludeExport">Exclude from export</param>
    Friend Shared Sub Insert(
        ByVal scConnection As SqlConnection,
        ByVal stTransaction As SqlTransaction,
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

        Using LOG As New TraceObject

            Try
                Dim strSQL As String = "INSERT INTO [Supplier] (" _
                    & "[fldSupplierCode], " _
                    & "[fldSupplierName], " _
                    & "[fldSupplierAddress], " _
                    & "[fldSupplierCity], " _
                    & "[fldSupplierPostCode], " _
                    & "[fldSupplierTel], " _
                    & "[fldSupplierFax], " _
                    & "[fldSupplierEmail], " _
                    & "[fldSupplierWeb], " _
                    & "[fldSupplierABN], " _
                    & "[fldSupplierContact1], " _
                    & "[fldSupplierContact2], " _
                    & "[fldSupplierActive], " _
                    & "[fldSupplierState], " _
                    & "[fldSupplierTerms], " _
                    & "[fldSupplierExcludeExport]" _
                    & ") VALUES (" _
                    & "@fldSupplierCode, " _
                    & "@fldSupplierName, " _
                    & "@fldSupplierAddress, " _
                    & "@fldSupplierCity, " _
                    & "@fldSupplierPostCode, " _
                    & "@fldSupplierTel, " _
                    & "@fldSupplierFax, " _
                    & "@fldSupplierEmail, " _
                    & "@fldSupplierWeb, " _
                    & "@fldSupplierABN, " _
                    & "@fldSupplierContact1, " _
                    & "@fldSupplierContact2, " _
                    & "@fldSupplierActive, " _
                    & "@fldSupplierState, " _
                    & "@fldSupplierTerms, " _
                    & "@fldSupplierExcludeExport" _
                    & ")"

                ' Passing stTransaction ties the insert to the caller's transaction: the row
                ' becomes permanent only if the caller commits, and it is undone if the caller
                ' rolls back. The transaction must have been started on scConnection, because
                ' SqlClient rejects a command whose transaction belongs to a different connection.
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    ' The parameter list and NULL rules are the same as in the other
                    ' argument-based Insert overloads.
                    scCommand.Parameters.Add("@fldSupplierCode", SqlDbType.VarChar).Value = strfldSupplierCode
                    scCommand.Parameters.Add("@fldSupplierName", SqlDbType.VarChar).Value = strfldSupplierName
                    scCommand.Parameters.Add("@fldSupplierAddress", SqlDbType.VarChar).Value = strfldSupplierAddress
                    scCommand.Parameters.Add("@fldSupplierCity", SqlDbType.VarChar).Value = strfldSupplierCity
                    scCommand.Parameters.Add("@fldSupplierPostCode", SqlDbType.VarChar).Value = strfldSupplierPostCode
                    scCommand.Parameters.Add("@fldSupplierTel", SqlDbType.VarChar).Value = strfldSupplierTel
                    scCommand.Parameters.Add("@fldSupplierFax", SqlDbType.VarChar).Value = strfldSupplierFax
                    scCommand.Parameters.Add("@fldSupplierEmail", SqlDbType.NVarChar).Value = strfldSupplierEmail
                    scCommand.Parameters.Add("@fldSupplierWeb", SqlDbType.VarChar).Value = strfldSupplierWeb
                    scCommand.Parameters.Add("@fldSupplierABN", SqlDbType.VarChar).Value = strfldSupplierABN
                    scCommand.Parameters.Add("@fldSupplierContact1", SqlDbType.VarChar).Value = strfldSupplierContact1
                    scCommand.Parameters.Add("@fldSupplierContact2", SqlDbType.VarChar).Value = strfldSupplierContact2
                    scCommand.Parameters.Add("@fldSupplierActive", SqlDbType.Bit).Value = blnfldSupplierActive
                    scCommand.Parameters.Add("@fldSupplierState", SqlDbType.VarChar).Value = strfldSupplierState
                    ' As in the other overloads, Nothing for Terms is stored as NULL, while an
                    ' empty string is stored as an empty string.
                    If strfldSupplierTerms Is Nothing Then
                        scCommand.Parameters.Add("@fldSupplierTerms", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldSupplierTerms", SqlDbType.NVarChar).Value = strfldSupplierTerms
                    End If
                    ' No value gives NULL, True gives 1 and False gives 0, the same three-way
                    ' mapping as in the other Insert overloads.
                    If Not blnfldSupplierExcludeExport.HasValue Then
                        scCommand.Parameters.Add("@fldSupplierExcludeExport", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldSupplierExcludeExport", SqlDbType.Bit).Value = blnfldSupplierExcludeExport
                    End If
                    ' Running inside the caller's transaction, the insert can hold locks on
                    ' Supplier until the caller commits or rolls back.
                    scCommand.ExecuteNonQuery()
                End Using 'scCommand

            Catch ex As System.Threading.ThreadAbortException
                ' Thread aborts are logged and rethrown. This method does not roll back
                ' stTransaction, so the caller decides what happens to it.
                LOG.Exception(ex)
                Throw
            Catch ex As Exception
                ' Other failures are wrapped in ApplicationException. The transaction is neither
                ' committed nor rolled back here, so committing or rolling it back is left to the
                ' caller after it catches the exception.
                LOG.Exception(ex)
                Throw New ApplicationException("clsDbSupplier.Insert: Error inserting record to table ""Supplier"": " & ex.Message, ex)
            End Try

        End Using

    End Sub 'Insert

End Class 'clsDbSupplier
