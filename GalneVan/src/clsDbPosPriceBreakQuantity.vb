' Writes rows of the PosPriceBreakQuantity table, where each row holds a BreakQuantity, a
' PriceEachIncGst and an Active flag, keyed by PriceBreakQuantityID and linked to a PriceBreakID.
' Each operation is a parameterised INSERT or UPDATE sent with ExecuteNonQuery. Some overloads
' open and close their own connection from g_strConnectionString. Others run on a connection the
' caller supplies, and some of those also take a transaction. Values arrive either as separate
' arguments or are read by column name from a clsDrPosPriceBreakQuantity row. Every method logs
' failures through a TraceObject, passes a ThreadAbortException on unchanged, and rethrows
' anything else as an ApplicationException carrying the table name and the original error.
Imports System.Data.SqlClient
Imports System.Threading

Partial Public NotInheritable Class clsDbPosPriceBreakQuantity

#Region " Field Names and Types "

	''' <summary>
	''' Each FieldName constant is the key the drRow overloads use to read that column from the row
	''' object. The SQL statements below spell the same column names literally, so a rename here
	''' must be mirrored in the SQL text.
	''' </summary>
	Public Const FieldNamePriceBreakQuantityID As String = "PriceBreakQuantityID"
	''' <summary>
	''' The FieldType constants give each column's SqlDbType; the parameters below are declared with
	''' the same types written out directly rather than through these constants.
	''' </summary>
	Public Const FieldTypePriceBreakQuantityID As SqlDbType = SqlDbType.UniqueIdentifier

	Public Const FieldNamePriceBreakID As String = "PriceBreakID"
	Public Const FieldTypePriceBreakID As SqlDbType = SqlDbType.UniqueIdentifier

	Public Const FieldNameBreakQuantity As String = "BreakQuantity"
	Public Const FieldTypeBreakQuantity As SqlDbType = SqlDbType.Decimal

	Public Const FieldNamePriceEachIncGst As String = "PriceEachIncGst"
	Public Const FieldTypePriceEachIncGst As SqlDbType = SqlDbType.Decimal

	Public Const FieldNameActive As String = "Active"
	Public Const FieldTypeActive As SqlDbType = SqlDbType.Bit

#End Region

#Region " Insert "

    ''' <summary>
    ''' Inserts one row on a connection of its own, opened here and closed before returning. The
    ''' insert therefore commits by itself and cannot join a caller's transaction. The caller
    ''' supplies the key, so if the table rejects it (for example as a duplicate), the server's
    ''' error becomes the InnerException of the wrapped exception.
    ''' </summary>
    Friend Shared Sub Insert(ByVal guidPriceBreakQuantityID As Guid, ByVal guidPriceBreakID As Guid, ByVal decBreakQuantity As Decimal, ByVal decPriceEachIncGst As Decimal, ByVal blnActive As Boolean)

        ' A TraceObject is created per call and disposed when the method exits, whether it returns
        ' or throws; both Catch blocks hand the exception to it before rethrowing.
        Using LogThis As New TraceObject()

            Try

                ' Create Sql Statement
                Dim strSql As String = "INSERT INTO [PosPriceBreakQuantity] ([PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active]) VALUES (@PriceBreakQuantityID, @PriceBreakID, @BreakQuantity, @PriceEachIncGst, @Active)"

                ' Create Connection
                Using scConnection As New SqlConnection(g_strConnectionString)
                    ' Opening happens before the command is built. A bad connection string or an
                    ' unreachable server throws here and is wrapped by the general Catch like any
                    ' other failure.
                    scConnection.Open()

                    ' Create Command and add Parameters
                    Using scCommand As New SqlCommand(strSql, scConnection)
                        ' Sixty seconds, against the SqlCommand default of 30. A statement still
                        ' running after that raises a SqlException, which the general Catch wraps.
                        scCommand.CommandTimeout = 60
                        ' Every value travels as a typed parameter rather than being spliced into
                        ' the SQL, so the statement text is the same on every call.
                        scCommand.Parameters.Add("@PriceBreakQuantityID", SqlDbType.UniqueIdentifier).Value = guidPriceBreakQuantityID
                        scCommand.Parameters.Add("@PriceBreakID", SqlDbType.UniqueIdentifier).Value = guidPriceBreakID
                        ' Precision and scale are not set, so they are taken from the Decimal
                        ' value itself; for example 12.50D goes out with scale 2, and the server
                        ' then converts it to the column's own type.
                        scCommand.Parameters.Add("@BreakQuantity", SqlDbType.Decimal).Value = decBreakQuantity
                        scCommand.Parameters.Add("@PriceEachIncGst", SqlDbType.Decimal).Value = decPriceEachIncGst
                        ' The Boolean is sent as a bit: True as 1, False as 0.
                        scCommand.Parameters.Add("@Active", SqlDbType.Bit).Value = blnActive

                        ' Run Command
                        scCommand.ExecuteNonQuery()
                    End Using

                    ' Only reached on success. When an exception is thrown, disposing the
                    ' connection at End Using closes it instead.
                    scConnection.Close()
                End Using

            Catch tex As ThreadAbortException

                ' This Catch must come before the general one, which would also match a
                ' ThreadAbortException and wrap it. Here it is logged and rethrown unchanged.
                LogThis.Exception(tex)
                Throw

            Catch ex As Exception

                ' Any other failure, including a SqlException from the server, is logged and
                ' replaced by an ApplicationException. Its message starts with the method and
                ' table name and ends with the original message, and the original is kept as
                ' InnerException.
                LogThis.Exception(ex)
                Throw New ApplicationException("clsDbPosPriceBreakQuantity.Insert: Error inserting record to table """ & "PosPriceBreakQuantity" & """: " & ex.Message, ex)    'Do not change this error or rewrite posts will fail
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Runs the same INSERT as Insert, but every value, the key included, is read by column name
    ''' from the row object. The row must therefore already hold its PriceBreakQuantityID when this
    ''' is called.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(ByVal drRow As clsDrPosPriceBreakQuantity)

        Using LogThis As New TraceObject()

            Try

                ' Create Sql Statement
                Dim strSql As String = "INSERT INTO [PosPriceBreakQuantity] ([PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active]) VALUES (@PriceBreakQuantityID, @PriceBreakID, @BreakQuantity, @PriceEachIncGst, @Active)"

                ' Create Connection
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    ' Create Command and add Parameters
                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        ' Each value is whatever the row's indexer returns for that name, bound
                        ' without conversion here. A DBNull.Value would reach the server as NULL,
                        ' and a value that cannot convert to the declared SqlDbType fails at
                        ' ExecuteNonQuery.
                        scCommand.Parameters.Add("@PriceBreakQuantityID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePriceBreakQuantityID)
                        scCommand.Parameters.Add("@PriceBreakID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePriceBreakID)
                        scCommand.Parameters.Add("@BreakQuantity", SqlDbType.Decimal).Value = drRow(FieldNameBreakQuantity)
                        scCommand.Parameters.Add("@PriceEachIncGst", SqlDbType.Decimal).Value = drRow(FieldNamePriceEachIncGst)
                        scCommand.Parameters.Add("@Active", SqlDbType.Bit).Value = drRow(FieldNameActive)

                        ' Run Command
                        scCommand.ExecuteNonQuery()
                    End Using

                    scConnection.Close()
                End Using

            Catch tex As ThreadAbortException

                LogThis.Exception(tex)
                Throw

            Catch ex As Exception

                LogThis.Exception(ex)
                Throw New ApplicationException("clsDbPosPriceBreakQuantity.Insert: Error inserting record to table """ & "PosPriceBreakQuantity" & """: " & ex.Message, ex)    'Do not change this error or rewrite posts will fail
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Uses the caller's connection, which must already be open; this method neither opens nor
    ''' closes it, so several calls can share one connection. No transaction is set on the command,
    ''' so if a transaction is pending on that connection, ExecuteNonQuery throws. Use the overload
    ''' that takes the SqlTransaction in that case.
    ''' </summary>
    Friend Shared Sub Insert(ByVal scConnection As SqlConnection, ByVal guidPriceBreakQuantityID As Guid, ByVal guidPriceBreakID As Guid, ByVal decBreakQuantity As Decimal, ByVal decPriceEachIncGst As Decimal, ByVal blnActive As Boolean)

        Using LogThis As New TraceObject()

            Try

                ' Create Sql Statement
                Dim strSql As String = "INSERT INTO [PosPriceBreakQuantity] ([PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active]) VALUES (@PriceBreakQuantityID, @PriceBreakID, @BreakQuantity, @PriceEachIncGst, @Active)"

                ' Create Command and add Parameters
                Using scCommand As New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@PriceBreakQuantityID", SqlDbType.UniqueIdentifier).Value = guidPriceBreakQuantityID
                    scCommand.Parameters.Add("@PriceBreakID", SqlDbType.UniqueIdentifier).Value = guidPriceBreakID
                    scCommand.Parameters.Add("@BreakQuantity", SqlDbType.Decimal).Value = decBreakQuantity
                    scCommand.Parameters.Add("@PriceEachIncGst", SqlDbType.Decimal).Value = decPriceEachIncGst
                    scCommand.Parameters.Add("@Active", SqlDbType.Bit).Value = blnActive

                    ' Run Command
                    scCommand.ExecuteNonQuery()
                End Using

            Catch tex As ThreadAbortException

                LogThis.Exception(tex)
                Throw

            Catch ex As Exception

                LogThis.Exception(ex)
                Throw New ApplicationException("clsDbPosPriceBreakQuantity.Insert: Error inserting record to table """ & "PosPriceBreakQuantity" & """: " & ex.Message, ex)    'Do not change this error or rewrite posts will fail
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Runs the row-based insert on the caller's already open connection, with the same rule as
    ''' above: no transaction may be pending on it.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlConnection, ByVal drRow As clsDrPosPriceBreakQuantity)

        Using LogThis As New TraceObject()

            Try

                ' Create Sql Statement
                Dim strSql As String = "INSERT INTO [PosPriceBreakQuantity] ([PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active]) VALUES (@PriceBreakQuantityID, @PriceBreakID, @BreakQuantity, @PriceEachIncGst, @Active)"

                ' Create Command and add Parameters
                Using scCommand As New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@PriceBreakQuantityID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePriceBreakQuantityID)
                    scCommand.Parameters.Add("@PriceBreakID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePriceBreakID)
                    scCommand.Parameters.Add("@BreakQuantity", SqlDbType.Decimal).Value = drRow(FieldNameBreakQuantity)
                    scCommand.Parameters.Add("@PriceEachIncGst", SqlDbType.Decimal).Value = drRow(FieldNamePriceEachIncGst)
                    scCommand.Parameters.Add("@Active", SqlDbType.Bit).Value = drRow(FieldNameActive)

                    ' Run Command
                    scCommand.ExecuteNonQuery()
                End Using

            Catch tex As ThreadAbortException

                LogThis.Exception(tex)
                Throw

            Catch ex As Exception

                LogThis.Exception(ex)
                Throw New ApplicationException("clsDbPosPriceBreakQuantity.Insert: Error inserting record to table """ & "PosPriceBreakQuantity" & """: " & ex.Message, ex)    'Do not change this error or rewrite posts will fail
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Passing the transaction to the SqlCommand constructor enlists the insert in it, so the row
    ''' is committed or rolled back with the caller's other work. The transaction must belong to
    ''' scConnection.
    ''' </summary>
    Friend Shared Sub Insert(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidPriceBreakQuantityID As Guid, ByVal guidPriceBreakID As Guid, ByVal decBreakQuantity As Decimal, ByVal decPriceEachIncGst As Decimal, ByVal blnActive As Boolean)

        Using LogThis As New TraceObject()

            Try

                ' Create Sql Statement
                Dim strSql As String = "INSERT INTO [PosPriceBreakQuantity] ([PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active]) VALUES (@PriceBreakQuantityID, @PriceBreakID, @BreakQuantity, @PriceEachIncGst, @Active)"

                ' Create Command and add Parameters
                Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@PriceBreakQuantityID", SqlDbType.UniqueIdentifier).Value = guidPriceBreakQuantityID
                    scCommand.Parameters.Add("@PriceBreakID", SqlDbType.UniqueIdentifier).Value = guidPriceBreakID
                    scCommand.Parameters.Add("@BreakQuantity", SqlDbType.Decimal).Value = decBreakQuantity
                    scCommand.Parameters.Add("@PriceEachIncGst", SqlDbType.Decimal).Value = decPriceEachIncGst
                    scCommand.Parameters.Add("@Active", SqlDbType.Bit).Value = blnActive

                    ' Run Command
                    scCommand.ExecuteNonQuery()
                End Using

            Catch tex As ThreadAbortException

                LogThis.Exception(tex)
                Throw

            Catch ex As Exception

                ' The transaction is left untouched here; rolling it back after this exception is
                ' up to the caller.
                LogThis.Exception(ex)
                Throw New ApplicationException("clsDbPosPriceBreakQuantity.Insert: Error inserting record to table """ & "PosPriceBreakQuantity" & """: " & ex.Message, ex)    'Do not change this error or rewrite posts will fail
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Row-based insert enlisted in the caller's transaction, which must belong to scConnection;
    ''' values are read by column name exactly as in the other InsertManualKeys overloads.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal drRow As clsDrPosPriceBreakQuantity)

        Using LogThis As New TraceObject()

            Try

                ' Create Sql Statement
                Dim strSql As String = "INSERT INTO [PosPriceBreakQuantity] ([PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active]) VALUES (@PriceBreakQuantityID, @PriceBreakID, @BreakQuantity, @PriceEachIncGst, @Active)"

                ' Create Command and add Parameters
                Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@PriceBreakQuantityID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePriceBreakQuantityID)
                    scCommand.Parameters.Add("@PriceBreakID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePriceBreakID)
                    scCommand.Parameters.Add("@BreakQuantity", SqlDbType.Decimal).Value = drRow(FieldNameBreakQuantity)
                    scCommand.Parameters.Add("@PriceEachIncGst", SqlDbType.Decimal).Value = drRow(FieldNamePriceEachIncGst)
                    scCommand.Parameters.Add("@Active", SqlDbType.Bit).Value = drRow(FieldNameActive)

                    ' Run Command
                    scCommand.ExecuteNonQuery()
                End Using

            Catch tex As ThreadAbortException

                LogThis.Exception(tex)
                Throw

            Catch ex As Exception

                LogThis.Exception(ex)
                Throw New ApplicationException("clsDbPosPriceBreakQuantity.Insert: Error inserting record to table """ & "PosPriceBreakQuantity" & """: " & ex.Message, ex)    'Do not change this error or rewrite posts will fail
            End Try

        End Using

    End Sub

#End Region

#Region " Update "

    ''' <summary>
    ''' Overwrites the four non-key columns of the row whose PriceBreakQuantityID matches. The key
    ''' appears only in the WHERE clause, so it cannot be changed here. If no row matches, zero rows
    ''' are affected, and because the count from ExecuteNonQuery is discarded, the call returns
    ''' normally with nothing changed.
    ''' </summary>
    Friend Shared Sub Update(ByVal guidPriceBreakQuantityID As Guid, ByVal guidPriceBreakID As Guid, ByVal decBreakQuantity As Decimal, ByVal decPriceEachIncGst As Decimal, ByVal blnActive As Boolean)

        Using LogThis As New TraceObject()

            Try

                ' Create Sql Statement
                Dim strSql As String = "UPDATE [PosPriceBreakQuantity] SET [PriceBreakID] = @PriceBreakID, [BreakQuantity] = @BreakQuantity, [PriceEachIncGst] = @PriceEachIncGst, [Active] = @Active WHERE [PriceBreakQuantityID] = @PriceBreakQuantityID"

                ' Create Connection
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    ' Create Command and add Parameters
                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        ' The key is added first, but SqlClient binds parameters by name, so the
                        ' order of the Add calls need not follow the order of the placeholders in
                        ' the SQL text.
                        scCommand.Parameters.Add("@PriceBreakQuantityID", SqlDbType.UniqueIdentifier).Value = guidPriceBreakQuantityID
                        scCommand.Parameters.Add("@PriceBreakID", SqlDbType.UniqueIdentifier).Value = guidPriceBreakID
                        scCommand.Parameters.Add("@BreakQuantity", SqlDbType.Decimal).Value = decBreakQuantity
                        scCommand.Parameters.Add("@PriceEachIncGst", SqlDbType.Decimal).Value = decPriceEachIncGst
                        scCommand.Parameters.Add("@Active", SqlDbType.Bit).Value = blnActive

                        ' Run Command
                        scCommand.ExecuteNonQuery()
                    End Using

                    scConnection.Close()
                End Using

            Catch tex As ThreadAbortException

                LogThis.Exception(tex)
                Throw

            Catch ex As Exception

                LogThis.Exception(ex)
                Throw New ApplicationException("clsDbPosPriceBreakQuantity.Update: Error updating record in table """ & "PosPriceBreakQuantity" & """: " & ex.Message, ex)    'Do not change this error or rewrite posts will fail
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Runs the same full update with all five values read from the row by column name. The row's
    ''' own PriceBreakQuantityID selects which record is overwritten.
    ''' </summary>
    Friend Shared Sub Update(ByVal drRow As clsDrPosPriceBreakQuantity)

        Using LogThis As New TraceObject()

            Try

                ' Create Sql Statement
                Dim strSql As String = "UPDATE [PosPriceBreakQuantity] SET [PriceBreakID] = @PriceBreakID, [BreakQuantity] = @BreakQuantity, [PriceEachIncGst] = @PriceEachIncGst, [Active] = @Active WHERE [PriceBreakQuantityID] = @PriceBreakQuantityID"

                ' Create Connection
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    ' Create Command and add Parameters
                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.Add("@PriceBreakQuantityID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePriceBreakQuantityID)
                        scCommand.Parameters.Add("@PriceBreakID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePriceBreakID)
                        scCommand.Parameters.Add("@BreakQuantity", SqlDbType.Decimal).Value = drRow(FieldNameBreakQuantity)
                        scCommand.Parameters.Add("@PriceEachIncGst", SqlDbType.Decimal).Value = drRow(FieldNamePriceEachIncGst)
                        scCommand.Parameters.Add("@Active", SqlDbType.Bit).Value = drRow(FieldNameActive)

                        ' Run Command
                        scCommand.ExecuteNonQuery()
                    End Using

                    scConnection.Close()
                End Using

            Catch tex As ThreadAbortException

                LogThis.Exception(tex)
                Throw

            Catch ex As Exception

                LogThis.Exception(ex)
                Throw New ApplicationException("clsDbPosPriceBreakQuantity.Update: Error updating record in table """ & "PosPriceBreakQuantity" & """: " & ex.Message, ex)    'Do not change this error or rewrite posts will fail
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Updates only the columns named by the supplied parameters and leaves every other column of
    ''' the matching row as it is. The parameter names double as column names.
    ''' </summary>
    Friend Shared Sub Update(ByVal guidPriceBreakQuantityID As Guid, ByVal ParamArray aspParams() As SqlParameter)

        Using LogThis As New TraceObject()

            Dim strSql As String
            ' Collects one "[Column] = @Column" fragment per parameter, in argument order.
            Dim colParams As New List(Of String)

            Try

                ' Get the Sql Parameter String
                For Each spParam As SqlParameter In aspParams
                    ' A name without '@' is rejected before any connection is opened. Because this
                    ' Throw sits inside the Try, it reaches the general Catch and comes out
                    ' wrapped with the Update prefix.
                    If spParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' The column is the parameter name with its leading '@' trimmed; for example
                    ' '@Active' yields "[Active] = @Active".
                    colParams.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
                Next

                ' With '@Active' and '@BreakQuantity' passed, this gives "UPDATE
                ' [PosPriceBreakQuantity] SET [Active] = @Active, [BreakQuantity] = @BreakQuantity
                ' WHERE [PriceBreakQuantityID] = @PriceBreakQuantityID". With no parameters the
                ' SET list is empty, so the server rejects the statement and the failure is
                ' wrapped below.
                strSql = "UPDATE [PosPriceBreakQuantity] SET " & String.Join(", ", colParams.ToArray()) & " WHERE [PriceBreakQuantityID] = @PriceBreakQuantityID"

                ' Create Connection
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    ' Create Command and add Parameters
                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        ' The key always goes in under the fixed name @PriceBreakQuantityID to
                        ' fill the WHERE clause. A caller parameter with that same name would
                        ' leave the command holding two parameters of one name.
                        scCommand.Parameters.Add("@PriceBreakQuantityID", SqlDbType.UniqueIdentifier).Value = guidPriceBreakQuantityID
                        ' The caller's parameters are added as built, with their own types, sizes
                        ' and values. A SqlParameter already held by another command's collection
                        ' makes AddRange throw, and that failure is wrapped like any other.
                        scCommand.Parameters.AddRange(aspParams)

                        ' Run Command
                        scCommand.ExecuteNonQuery()
                    End Using

                    scConnection.Close()
                End Using

            Catch tex As ThreadAbortException

                LogThis.Exception(tex)
                Throw

            Catch ex As Exception

                LogThis.Exception(ex)
                Throw New ApplicationException("clsDbPosPriceBreakQuantity.Update: Error updating record in table """ & "PosPriceBreakQuantity" & """: " & ex.Message, ex)    'Do not change this error or rewrite posts will fail
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Full update on the caller's open connection, which is left open. No transaction is set, so
    ''' the connection must have none pending.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal guidPriceBreakQuantityID As Guid, ByVal guidPriceBreakID As Guid, ByVal decBreakQuantity As Decimal, ByVal decPriceEachIncGst As Decimal, ByVal blnActive As Boolean)

        Using LogThis As New TraceObject()

            Try

                ' Create Sql Statement
                Dim strSql As String = "UPDATE [PosPriceBreakQuantity] SET [PriceBreakID] = @PriceBreakID, [BreakQuantity] = @BreakQuantity, [PriceEachIncGst] = @PriceEachIncGst, [Active] = @Active WHERE [PriceBreakQuantityID] = @PriceBreakQuantityID"

                ' Create Command and add Parameters
                Using scCommand As New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@PriceBreakQuantityID", SqlDbType.UniqueIdentifier).Value = guidPriceBreakQuantityID
                    scCommand.Parameters.Add("@PriceBreakID", SqlDbType.UniqueIdentifier).Value = guidPriceBreakID
                    scCommand.Parameters.Add("@BreakQuantity", SqlDbType.Decimal).Value = decBreakQuantity
                    scCommand.Parameters.Add("@PriceEachIncGst", SqlDbType.Decimal).Value = decPriceEachIncGst
                    scCommand.Parameters.Add("@Active", SqlDbType.Bit).Value = blnActive

                    ' Run Command
                    scCommand.ExecuteNonQuery()
                End Using

            Catch tex As ThreadAbortException

                LogThis.Exception(tex)
                Throw

            Catch ex As Exception

                LogThis.Exception(ex)
                ' Same message as the self-connecting Update, so callers cannot tell from the text
                ' which overload failed.
                Throw New ApplicationException("clsDbPosPriceBreakQuantity.Update: Error updating record in table """ & "PosPriceBreakQuantity" & """: " & ex.Message, ex)    'Do not change this error or rewrite posts will fail
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Row-based full update on the caller's open connection. The row's PriceBreakQuantityID picks
    ''' the record, and the other four values come from the row by column name.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal drRow As clsDrPosPriceBreakQuantity)

        Using LogThis As New TraceObject()

            Try

                ' Create Sql Statement
                Dim strSql As String = "UPDATE [PosPriceBreakQuantity] SET [PriceBreakID] = @PriceBreakID, [BreakQuantity] = @BreakQuantity, [PriceEachIncGst] = @PriceEachIncGst, [Active] = @Active WHERE [PriceBreakQuantityID] = @PriceBreakQuantityID"

                ' Create Command and add Parameters
                Using scCommand As New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@PriceBreakQuantityID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePriceBreakQuantityID)
                    scCommand.Parameters.Add("@PriceBreakID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePriceBreakID)
                    scCommand.Parameters.Add("@BreakQuantity", SqlDbType.Decimal).Value = drRow(FieldNameBreakQuantity)
                    scCommand.Parameters.Add("@PriceEachIncGst", SqlDbType.Decimal).Value = drRow(FieldNamePriceEachIncGst)
                    scCommand.Parameters.Add("@Active", SqlDbType.Bit).Value = drRow(FieldNameActive)

                    ' Run Command
                    scCommand.ExecuteNonQuery()
                End Using

            Catch tex As ThreadAbortException

                LogThis.Exception(tex)
                Throw

            Catch ex As Exception

                LogThis.Exception(ex)
                Throw New ApplicationException("clsDbPosPriceBreakQuantity.Update: Error updating record in table """ & "PosPriceBreakQuantity" & """: " & ex.Message, ex)    'Do not change this error or rewrite posts will fail
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Partial update on the caller's open connection. It builds the SET list from the parameters
    ''' exactly as the self-connecting overload does, but never opens or closes the connection.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal guidPriceBreakQuantityID As Guid, ByVal ParamArray aspParams() As SqlParameter)

        Using LogThis As New TraceObject()

            Dim strSql As String
            Dim colParams As New List(Of String)

            Try

                ' Get the Sql Parameter String
                For Each spParam As SqlParameter In aspParams
                    ' Checked in the loop before anything is sent, so one bad name stops the whole
                    ' update.
                    If spParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    colParams.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
                Next

                ' Only the names of the parameters enter the SQL text; their values are always
                ' sent as parameters.
                strSql = "UPDATE [PosPriceBreakQuantity] SET " & String.Join(", ", colParams.ToArray()) & " WHERE [PriceBreakQuantityID] = @PriceBreakQuantityID"

                ' Create Command and add Parameters
                Using scCommand As New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@PriceBreakQuantityID", SqlDbType.UniqueIdentifier).Value = guidPriceBreakQuantityID
                    ' After the fixed key parameter, the caller's parameters fill the SET
                    ' placeholders built above, one per fragment.
                    scCommand.Parameters.AddRange(aspParams)

                    ' Run Command
                    scCommand.ExecuteNonQuery()
                End Using

            Catch tex As ThreadAbortException

                LogThis.Exception(tex)
                Throw

            Catch ex As Exception

                LogThis.Exception(ex)
                Throw New ApplicationException("clsDbPosPriceBreakQuantity.Update: Error updating record in table """ & "PosPriceBreakQuantity" & """: " & ex.Message, ex)    'Do not change this error or rewrite posts will fail
            End Try

        End Using

    End Sub

#End Region

End Class
