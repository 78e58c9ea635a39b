' Writes rows of the SaleDemographic table in SQL Server with parameterized INSERT and UPDATE
' statements, one statement per call. The insert methods come in three connection modes: a private
' connection opened from g_strConnectionString and disposed within the call, an open connection
' owned by the caller, or a caller's connection plus transaction. Each mode has a form taking
' explicit values and forms taking a clsDrSaleDemographic row. Key-generating variants run SELECT
' @@Identity on the same connection right after the insert and either return the value or store it
' in the row, while manual-key variants write the caller's SaleDemographicID. Every method records
' failures on a TraceObject, rethrows ThreadAbortException unchanged and wraps any other exception
' in an ApplicationException.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbSaleDemographic

    ''' <summary>
    ''' Column name and SQL type pairs. The names also serve as indexer keys into
    ''' clsDrSaleDemographic rows in the row-based methods. The parameter types in the commands
    ''' below are written out literally, not taken from these constants, so any type change here
    ''' must be repeated in every method.
    ''' </summary>
    Public Const FieldNameSaleDemographicID As String = "SaleDemographicID"
    Public Const FieldTypeSaleDemographicID As SqlDbType = SqlDbType.Int

    Public Const FieldNameSaleID As String = "SaleID"
    ''' <summary>
    ''' SaleID is 64-bit (BigInt, bound from Long) while the table's own key is a 32-bit Int, so the
    ''' two ID columns cannot be swapped for each other in code.
    ''' </summary>
    Public Const FieldTypeSaleID As SqlDbType = SqlDbType.BigInt

    Public Const FieldNameIsGroup As String = "IsGroup"
    ''' <summary>
    ''' IsGroup maps a Boolean onto Bit: True is stored as 1 and False as 0.
    ''' </summary>
    Public Const FieldTypeIsGroup As SqlDbType = SqlDbType.Bit

    Public Const FieldNameGender As String = "Gender"
    ''' <summary>
    ''' Gender and Age are free text (NVarChar); no method in this class checks their content or
    ''' length.
    ''' </summary>
    Public Const FieldTypeGender As SqlDbType = SqlDbType.NVarChar

    Public Const FieldNameAge As String = "Age"
    Public Const FieldTypeAge As SqlDbType = SqlDbType.NVarChar

    Friend Shared Function Insert(lngSaleID As Long, blnIsGroup As Boolean, strGender As String, strAge As String) As Integer

        ' The trace object spans the whole call and is disposed on every exit path, including the
        ' rethrows below.
        Using objPerformanceTrace As New TraceObject()

            Try
                ' Values are bound as parameters and never concatenated, so quotes in strGender or
                ' strAge are stored as plain text. SaleDemographicID is left out so that the
                ' database supplies it.
                Dim strSQL As String = "INSERT INTO [SaleDemographic] ([SaleID], [IsGroup], [Gender], [Age]) VALUES (@SaleID, @IsGroup, @Gender, @Age)"

                ' The connection lives only for this call; Using disposes it even when an
                ' exception escapes, so it is released on failure as well as on success.
                Using scConnection As New SqlConnection(g_strConnectionString)

                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSQL, scConnection)

                        ' Allows 60 seconds per statement, double the SqlCommand default of 30,
                        ' before a timeout exception is raised and wrapped below.
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.Add("@SaleID", SqlDbType.BigInt).Value = lngSaleID
                        scCommand.Parameters.Add("@IsGroup", SqlDbType.Bit).Value = blnIsGroup
                        ' A Nothing string leaves the parameter value unset, which SQL Server
                        ' rejects as a missing parameter, so callers must pass a string. NVarChar
                        ' without an explicit size takes its length from the value.
                        scCommand.Parameters.Add("@Gender", SqlDbType.NVarChar).Value = strGender
                        scCommand.Parameters.Add("@Age", SqlDbType.NVarChar).Value = strAge

                        scCommand.ExecuteNonQuery()

                    End Using

                    ' @@Identity is scoped to the session, so this query must run on the same
                    ' connection as the insert; on a fresh connection it would not see this
                    ' insert's key.
                    Using scCommand As New SqlCommand("SELECT @@Identity", scConnection)

                        scCommand.CommandTimeout = 60

                        ' @@Identity comes back as a numeric value (Decimal in .NET); CInt narrows
                        ' it to the Integer that matches the Int key column.
                        Insert = CInt(scCommand.ExecuteScalar())

                    End Using

                    ' Closes explicitly on success; on the error paths the enclosing Using still
                    ' closes and disposes the connection.
                    scConnection.Close()

                End Using

            Catch tex As Threading.ThreadAbortException
                objPerformanceTrace.Exception(tex) 'Can happen when calling Response.End
                ' Placed before the general Exception clause because VB tests Catch clauses in
                ' order. Throw with no operand rethrows the original exception with its stack
                ' trace intact.
                Throw

            Catch ex As Exception
                objPerformanceTrace.Exception(ex)
                ' Any other failure, whether opening the connection, running the insert or
                ' converting the identity, is traced and rethrown as an ApplicationException. Its
                ' message names the method and table, and its InnerException keeps the original
                ' error.
                Throw New ApplicationException("clsDbSaleDemographic.Insert: Error inserting record to table ""SaleDemographic"": " & ex.Message, ex)

            End Try

        End Using

    End Function

    ''' <summary>
    ''' Inserts a row with a caller-chosen SaleDemographicID on its own connection and returns
    ''' nothing, because the key is already known to the caller.
    ''' </summary>
    Friend Shared Sub Insert(intSaleDemographicID As Integer, lngSaleID As Long, blnIsGroup As Boolean, strGender As String, strAge As String)

        Using objPerformanceTrace As New TraceObject()

            Try
                ' The key column is listed explicitly here, unlike in the key-generating variants,
                ' so the row takes intSaleDemographicID exactly as given.
                Dim strSQL As String = "INSERT INTO [SaleDemographic] ([SaleDemographicID], [SaleID], [IsGroup], [Gender], [Age]) VALUES (@SaleDemographicID, @SaleID, @IsGroup, @Gender, @Age)"

                Using scConnection As New SqlConnection(g_strConnectionString)

                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSQL, scConnection)

                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.Add("@SaleDemographicID", SqlDbType.Int).Value = intSaleDemographicID
                        scCommand.Parameters.Add("@SaleID", SqlDbType.BigInt).Value = lngSaleID
                        scCommand.Parameters.Add("@IsGroup", SqlDbType.Bit).Value = blnIsGroup
                        scCommand.Parameters.Add("@Gender", SqlDbType.NVarChar).Value = strGender
                        scCommand.Parameters.Add("@Age", SqlDbType.NVarChar).Value = strAge

                        scCommand.ExecuteNonQuery()

                    End Using

                    scConnection.Close()

                End Using


            Catch tex As Threading.ThreadAbortException
                objPerformanceTrace.Exception(tex) 'Can happen when calling Response.End
                Throw

            Catch ex As Exception
                objPerformanceTrace.Exception(ex)
                Throw New ApplicationException("clsDbSaleDemographic.Insert: Error inserting record to table ""SaleDemographic"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Row-based counterpart of the key-generating Insert. It reads SaleID, IsGroup, Gender and Age
    ''' from drRow through the FieldName constants. After the insert it writes the generated key
    ''' back into drRow's SaleDemographicID field instead of returning it.
    ''' </summary>
    Friend Shared Sub InsertAutoKeys(drRow As clsDbSaleDemographic.clsDrSaleDemographic)

        Using objPerformanceTrace As New TraceObject()

            Try
                Dim strSQL As String = "INSERT INTO [SaleDemographic] ([SaleID], [IsGroup], [Gender], [Age]) VALUES (@SaleID, @IsGroup, @Gender, @Age)"

                Using scConnection As New SqlConnection(g_strConnectionString)

                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSQL, scConnection)

                        scCommand.CommandTimeout = 60
                        ' Whatever the row's indexer returns is handed to the typed parameter as
                        ' is; SqlClient converts it when the command executes, so a value that
                        ' cannot become BigInt fails at ExecuteNonQuery and is wrapped below.
                        scCommand.Parameters.Add("@SaleID", SqlDbType.BigInt).Value = drRow(FieldNameSaleID)
                        scCommand.Parameters.Add("@IsGroup", SqlDbType.Bit).Value = drRow(FieldNameIsGroup)
                        scCommand.Parameters.Add("@Gender", SqlDbType.NVarChar).Value = drRow(FieldNameGender)
                        scCommand.Parameters.Add("@Age", SqlDbType.NVarChar).Value = drRow(FieldNameAge)

                        scCommand.ExecuteNonQuery()

                    End Using

                    Using scCommand As New SqlCommand("SELECT @@Identity", scConnection)

                        scCommand.CommandTimeout = 60

                        ' The raw scalar is stored without CInt, so any conversion to the row's
                        ' key type is left to the row's indexer. The row is only written after
                        ' both statements succeed, so on failure its key field keeps its previous
                        ' value.
                        drRow(FieldNameSaleDemographicID) = scCommand.ExecuteScalar()

                    End Using

                    scConnection.Close()

                End Using


            Catch tex As Threading.ThreadAbortException
                objPerformanceTrace.Exception(tex) 'Can happen when calling Response.End
                Throw

            Catch ex As Exception
                objPerformanceTrace.Exception(ex)
                Throw New ApplicationException("clsDbSaleDemographic.InsertAutoKeys: Error inserting record to table ""SaleDemographic"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Row-based counterpart of the manual-key Insert: every column, SaleDemographicID included, is
    ''' read from drRow, and nothing is written back to the row.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(drRow As clsDbSaleDemographic.clsDrSaleDemographic)

        Using objPerformanceTrace As New TraceObject()

            Try
                Dim strSQL As String = "INSERT INTO [SaleDemographic] ([SaleDemographicID], [SaleID], [IsGroup], [Gender], [Age]) VALUES (@SaleDemographicID, @SaleID, @IsGroup, @Gender, @Age)"

                Using scConnection As New SqlConnection(g_strConnectionString)

                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSQL, scConnection)

                        scCommand.CommandTimeout = 60
                        ' The key is read from the row, so the caller must set it before this
                        ' call; this method never assigns it.
                        scCommand.Parameters.Add("@SaleDemographicID", SqlDbType.Int).Value = drRow(FieldNameSaleDemographicID)
                        scCommand.Parameters.Add("@SaleID", SqlDbType.BigInt).Value = drRow(FieldNameSaleID)
                        scCommand.Parameters.Add("@IsGroup", SqlDbType.Bit).Value = drRow(FieldNameIsGroup)
                        scCommand.Parameters.Add("@Gender", SqlDbType.NVarChar).Value = drRow(FieldNameGender)
                        scCommand.Parameters.Add("@Age", SqlDbType.NVarChar).Value = drRow(FieldNameAge)

                        scCommand.ExecuteNonQuery()

                    End Using

                    scConnection.Close()

                End Using

            Catch tex As Threading.ThreadAbortException
                objPerformanceTrace.Exception(tex) 'Can happen when calling Response.End
                Throw

            Catch ex As Exception
                objPerformanceTrace.Exception(ex)
                Throw New ApplicationException("clsDbSaleDemographic.Insert: Error inserting record to table ""SaleDemographic"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Same as the first Insert, but on a connection supplied by the caller. The connection must
    ''' already be open, because the commands execute on it directly. The method neither opens nor
    ''' closes it, so several calls can share one connection and ownership stays with the caller.
    ''' </summary>
    Friend Shared Function Insert(scConnection As SqlConnection, lngSaleID As Long, blnIsGroup As Boolean, strGender As String, strAge As String) As Integer

        Using objPerformanceTrace As New TraceObject()

            Try
                Dim strSQL As String = "INSERT INTO [SaleDemographic] ([SaleID], [IsGroup], [Gender], [Age]) VALUES (@SaleID, @IsGroup, @Gender, @Age)"

                Using scCommand As New SqlCommand(strSQL, scConnection)

                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@SaleID", SqlDbType.BigInt).Value = lngSaleID
                    scCommand.Parameters.Add("@IsGroup", SqlDbType.Bit).Value = blnIsGroup
                    scCommand.Parameters.Add("@Gender", SqlDbType.NVarChar).Value = strGender
                    scCommand.Parameters.Add("@Age", SqlDbType.NVarChar).Value = strAge

                    scCommand.ExecuteNonQuery()

                End Using

                ' Running on scConnection straight after the insert, with no other statement
                ' issued here in between, is what ties @@Identity to the row just added.
                Using scCommand As New SqlCommand("SELECT @@Identity", scConnection)

                    scCommand.CommandTimeout = 60

                    Insert = CInt(scCommand.ExecuteScalar())

                End Using

            Catch tex As Threading.ThreadAbortException
                objPerformanceTrace.Exception(tex) 'Can happen when calling Response.End
                Throw

            Catch ex As Exception
                objPerformanceTrace.Exception(ex)
                Throw New ApplicationException("clsDbSaleDemographic.Insert: Error inserting record to table ""SaleDemographic"": " & ex.Message, ex)

            End Try

        End Using

    End Function

    ''' <summary>
    ''' Manual-key insert on a caller-owned open connection, which stays open afterwards.
    ''' </summary>
    Friend Shared Sub Insert(scConnection As SqlConnection, intSaleDemographicID As Integer, lngSaleID As Long, blnIsGroup As Boolean, strGender As String, strAge As String)

        Using objPerformanceTrace As New TraceObject()

            Try
                Dim strSQL As String = "INSERT INTO [SaleDemographic] ([SaleDemographicID], [SaleID], [IsGroup], [Gender], [Age]) VALUES (@SaleDemographicID, @SaleID, @IsGroup, @Gender, @Age)"

                Using scCommand As New SqlCommand(strSQL, scConnection)

                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@SaleDemographicID", SqlDbType.Int).Value = intSaleDemographicID
                    scCommand.Parameters.Add("@SaleID", SqlDbType.BigInt).Value = lngSaleID
                    scCommand.Parameters.Add("@IsGroup", SqlDbType.Bit).Value = blnIsGroup
                    scCommand.Parameters.Add("@Gender", SqlDbType.NVarChar).Value = strGender
                    scCommand.Parameters.Add("@Age", SqlDbType.NVarChar).Value = strAge

                    scCommand.ExecuteNonQuery()

                End Using

            Catch tex As Threading.ThreadAbortException
                objPerformanceTrace.Exception(tex) 'Can happen when calling Response.End
                Throw

            Catch ex As Exception
                objPerformanceTrace.Exception(ex)
                Throw New ApplicationException("clsDbSaleDemographic.Insert: Error inserting record to table ""SaleDemographic"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Key-generating row insert on a caller-owned connection; the generated key is written into
    ''' drRow, as in the self-connecting version.
    ''' </summary>
    Friend Shared Sub InsertAutoKeys(scConnection As SqlConnection, drRow As clsDbSaleDemographic.clsDrSaleDemographic)

        Using objPerformanceTrace As New TraceObject()

            Try
                Dim strSQL As String = "INSERT INTO [SaleDemographic] ([SaleID], [IsGroup], [Gender], [Age]) VALUES (@SaleID, @IsGroup, @Gender, @Age)"

                Using scCommand As New SqlCommand(strSQL, scConnection)

                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@SaleID", SqlDbType.BigInt).Value = drRow(FieldNameSaleID)
                    scCommand.Parameters.Add("@IsGroup", SqlDbType.Bit).Value = drRow(FieldNameIsGroup)
                    scCommand.Parameters.Add("@Gender", SqlDbType.NVarChar).Value = drRow(FieldNameGender)
                    scCommand.Parameters.Add("@Age", SqlDbType.NVarChar).Value = drRow(FieldNameAge)

                    scCommand.ExecuteNonQuery()

                End Using

                Using scCommand As New SqlCommand("SELECT @@Identity", scConnection)

                    scCommand.CommandTimeout = 60

                    drRow(FieldNameSaleDemographicID) = scCommand.ExecuteScalar()

                End Using

            Catch tex As Threading.ThreadAbortException
                objPerformanceTrace.Exception(tex) 'Can happen when calling Response.End
                Throw

            Catch ex As Exception
                objPerformanceTrace.Exception(ex)
                Throw New ApplicationException("clsDbSaleDemographic.InsertAutoKeys: Error inserting record to table ""SaleDemographic"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Manual-key row insert on a caller-owned open connection; drRow is only read and the
    ''' connection is left open.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(scConnection As SqlConnection, drRow As clsDbSaleDemographic.clsDrSaleDemographic)

        Using objPerformanceTrace As New TraceObject()

            Try
                Dim strSQL As String = "INSERT INTO [SaleDemographic] ([SaleDemographicID], [SaleID], [IsGroup], [Gender], [Age]) VALUES (@SaleDemographicID, @SaleID, @IsGroup, @Gender, @Age)"

                Using scCommand As New SqlCommand(strSQL, scConnection)

                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@SaleDemographicID", SqlDbType.Int).Value = drRow(FieldNameSaleDemographicID)
                    scCommand.Parameters.Add("@SaleID", SqlDbType.BigInt).Value = drRow(FieldNameSaleID)
                    scCommand.Parameters.Add("@IsGroup", SqlDbType.Bit).Value = drRow(FieldNameIsGroup)
                    scCommand.Parameters.Add("@Gender", SqlDbType.NVarChar).Value = drRow(FieldNameGender)
                    scCommand.Parameters.Add("@Age", SqlDbType.NVarChar).Value = drRow(FieldNameAge)

                    scCommand.ExecuteNonQuery()

                End Using

            Catch tex As Threading.ThreadAbortException
                objPerformanceTrace.Exception(tex) 'Can happen when calling Response.End
                Throw

            Catch ex As Exception
                objPerformanceTrace.Exception(ex)
                Throw New ApplicationException("clsDbSaleDemographic.Insert: Error inserting record to table ""SaleDemographic"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Transactional form: both the insert and the identity query are enlisted in stTransaction,
    ''' which SqlCommand requires whenever the connection has a pending local transaction. Commit
    ''' and rollback stay with the caller. After a rollback, the returned key names a row that no
    ''' longer exists.
    ''' </summary>
    Friend Shared Function Insert(scConnection As SqlConnection, stTransaction As SqlTransaction, lngSaleID As Long, blnIsGroup As Boolean, strGender As String, strAge As String) As Integer

        Using objPerformanceTrace As New TraceObject()

            Try
                Dim strSQL As String = "INSERT INTO [SaleDemographic] ([SaleID], [IsGroup], [Gender], [Age]) VALUES (@SaleID, @IsGroup, @Gender, @Age)"

                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)

                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@SaleID", SqlDbType.BigInt).Value = lngSaleID
                    scCommand.Parameters.Add("@IsGroup", SqlDbType.Bit).Value = blnIsGroup
                    scCommand.Parameters.Add("@Gender", SqlDbType.NVarChar).Value = strGender
                    scCommand.Parameters.Add("@Age", SqlDbType.NVarChar).Value = strAge

                    scCommand.ExecuteNonQuery()

                End Using

                ' The transaction must be passed here too; without it SqlClient refuses to run a
                ' command on a connection that has an open transaction.
                Using scCommand As New SqlCommand("SELECT @@Identity", scConnection, stTransaction)

                    scCommand.CommandTimeout = 60

                    Insert = CInt(scCommand.ExecuteScalar())

                End Using

            Catch tex As Threading.ThreadAbortException
                objPerformanceTrace.Exception(tex) 'Can happen when calling Response.End
                Throw

            Catch ex As Exception
                objPerformanceTrace.Exception(ex)
                Throw New ApplicationException("clsDbSaleDemographic.Insert: Error inserting record to table ""SaleDemographic"": " & ex.Message, ex)

            End Try

        End Using

    End Function

    ''' <summary>
    ''' Manual-key insert inside the caller's transaction; the row becomes permanent only when the
    ''' caller commits.
    ''' </summary>
    Friend Shared Sub Insert(scConnection As SqlConnection, stTransaction As SqlTransaction, intSaleDemographicID As Integer, lngSaleID As Long, blnIsGroup As Boolean, strGender As String, strAge As String)

        Using objPerformanceTrace As New TraceObject()

            Try
                Dim strSQL As String = "INSERT INTO [SaleDemographic] ([SaleDemographicID], [SaleID], [IsGroup], [Gender], [Age]) VALUES (@SaleDemographicID, @SaleID, @IsGroup, @Gender, @Age)"

                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)

                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@SaleDemographicID", SqlDbType.Int).Value = intSaleDemographicID
                    scCommand.Parameters.Add("@SaleID", SqlDbType.BigInt).Value = lngSaleID
                    scCommand.Parameters.Add("@IsGroup", SqlDbType.Bit).Value = blnIsGroup
                    scCommand.Parameters.Add("@Gender", SqlDbType.NVarChar).Value = strGender
                    scCommand.Parameters.Add("@Age", SqlDbType.NVarChar).Value = strAge

                    scCommand.ExecuteNonQuery()

                End Using

            Catch tex As Threading.ThreadAbortException
                objPerformanceTrace.Exception(tex) 'Can happen when calling Response.End
                Throw

            Catch ex As Exception
                objPerformanceTrace.Exception(ex)
                Throw New ApplicationException("clsDbSaleDemographic.Insert: Error inserting record to table ""SaleDemographic"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Row-based key-generating insert inside the caller's transaction. drRow receives the key at
    ''' once, before any commit, so a later rollback leaves the row holding a key with no matching
    ''' table row.
    ''' </summary>
    Friend Shared Sub InsertAutoKeys(scConnection As SqlConnection, stTransaction As SqlTransaction, drRow As clsDbSaleDemographic.clsDrSaleDemographic)

        Using objPerformanceTrace As New TraceObject()

            Try
                Dim strSQL As String = "INSERT INTO [SaleDemographic] ([SaleID], [IsGroup], [Gender], [Age]) VALUES (@SaleID, @IsGroup, @Gender, @Age)"

                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)

                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@SaleID", SqlDbType.BigInt).Value = drRow(FieldNameSaleID)
                    scCommand.Parameters.Add("@IsGroup", SqlDbType.Bit).Value = drRow(FieldNameIsGroup)
                    scCommand.Parameters.Add("@Gender", SqlDbType.NVarChar).Value = drRow(FieldNameGender)
                    scCommand.Parameters.Add("@Age", SqlDbType.NVarChar).Value = drRow(FieldNameAge)

                    scCommand.ExecuteNonQuery()

                End Using

                Using scCommand As New SqlCommand("SELECT @@Identity", scConnection, stTransaction)

                    scCommand.CommandTimeout = 60

                    ' Enlisted in the same transaction and connection as the insert, so @@Identity
                    ' refers to the row that insert just created.
                    drRow(FieldNameSaleDemographicID) = scCommand.ExecuteScalar()

                End Using

            Catch tex As Threading.ThreadAbortException
                objPerformanceTrace.Exception(tex) 'Can happen when calling Response.End
                Throw

            Catch ex As Exception
                objPerformanceTrace.Exception(ex)
                Throw New ApplicationException("clsDbSaleDemographic.InsertAutoKeys: Error inserting record to table ""SaleDemographic"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Row-based manual-key insert inside the caller's transaction; nothing is written back to
    ''' drRow.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(scConnection As SqlConnection, stTransaction As SqlTransaction, drRow As clsDbSaleDemographic.clsDrSaleDemographic)

        Using objPerformanceTrace As New TraceObject()

            Try
                Dim strSQL As String = "INSERT INTO [SaleDemographic] ([SaleDemographicID], [SaleID], [IsGroup], [Gender], [Age]) VALUES (@SaleDemographicID, @SaleID, @IsGroup, @Gender, @Age)"

                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)

                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@SaleDemographicID", SqlDbType.Int).Value = drRow(FieldNameSaleDemographicID)
                    scCommand.Parameters.Add("@SaleID", SqlDbType.BigInt).Value = drRow(FieldNameSaleID)
                    scCommand.Parameters.Add("@IsGroup", SqlDbType.Bit).Value = drRow(FieldNameIsGroup)
                    scCommand.Parameters.Add("@Gender", SqlDbType.NVarChar).Value = drRow(FieldNameGender)
                    scCommand.Parameters.Add("@Age", SqlDbType.NVarChar).Value = drRow(FieldNameAge)

                    scCommand.ExecuteNonQuery()

                End Using

            Catch tex As Threading.ThreadAbortException
                objPerformanceTrace.Exception(tex) 'Can happen when calling Response.End
                Throw

            Catch ex As Exception
                objPerformanceTrace.Exception(ex)
                Throw New ApplicationException("clsDbSaleDemographic.Insert: Error inserting record to table ""SaleDemographic"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Overwrites SaleID, IsGroup, Gender and Age on the row whose SaleDemographicID equals
    ''' intSaleDemographicID, using a connection it opens itself. The affected-row count from
    ''' ExecuteNonQuery is ignored, so an ID that matches no row changes nothing and raises no
    ''' error. Example: Update(7, 1001, False, ...) rewrites the row with key 7 and leaves its key
    ''' unchanged.
    ''' </summary>
    Friend Shared Sub Update(intSaleDemographicID As Integer, lngSaleID As Long, blnIsGroup As Boolean, strGender As String, strAge As String)

        Using objPerformanceTrace As New TraceObject()

            Try
                ' The key appears only in the WHERE clause, so this statement can never change a
                ' row's SaleDemographicID.
                Dim strSQL As String = "UPDATE [SaleDemographic] SET [SaleID] = @SaleID, [IsGroup] = @IsGroup, [Gender] = @Gender, [Age] = @Age WHERE [SaleDemographicID] = @SaleDemographicID"

                Using scConnection As New SqlConnection(g_strConnectionString)

                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSQL, scConnection)

                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.Add("@SaleDemographicID", SqlDbType.Int).Value = intSaleDemographicID
                        scCommand.Parameters.Add("@SaleID", SqlDbType.BigInt).Value = lngSaleID
                        scCommand.Parameters.Add("@IsGroup", SqlDbType.Bit).Value = blnIsGroup
                        scCommand.Parameters.Add("@Gender", SqlDbType.NVarChar).Value = strGender
                        scCommand.Parameters.Add("@Age", SqlDbType.NVarChar).Value = strAge

                        ' Every column except the key is set from the arguments, so callers must
                        ' pass current values for any field they do not mean to change.
                        scCommand.ExecuteNonQuery()

                    End Using

                    scConnection.Close()

                End Using

            Catch tex As Threading.ThreadAbortException
                objPerformanceTrace.Exception(tex) 'Can happen when calling Response.End
                Throw

            Catch ex As Exception
                objPerformanceTrace.Exception(ex)
                ' Failures are wrapped the same way as in the inserts, with a message that names
                ' Update and the table.
                Throw New ApplicationException("clsDbSaleDemographic.Update: Error updating record in table ""SaleDemographic"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

End Class
