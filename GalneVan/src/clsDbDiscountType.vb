' Inserts rows into the DiscountType table through ADO.NET parameterised commands and exposes the
' table's column names and SQL types as constants. The overloads come in three groups. The first
' opens and closes its own connection from g_strConnectionString. The second runs on a connection
' the caller supplies and leaves it open. The third also enlists a caller's SqlTransaction. Each
' Insert that takes no key reads the generated key back with SELECT @@Identity on the same
' connection, either returning it or writing it into the row. The overloads that take a key, and
' the InsertManualKeys methods, send the key themselves and read nothing back.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbDiscountType
    ''' <summary>
    ''' Column name and SQL type pairs used to index clsDrDiscountType rows; the parameters below
    ''' repeat the same SqlDbType values as literals, so changing a column type means editing both
    ''' places.
    ''' </summary>
    Public Const FieldNamefldDiscountTypeID As String = "fldDiscountTypeID"
    Public Const FieldTypefldDiscountTypeID As SqlDbType = SqlDbType.BigInt

    Public Const FieldNamefldDiscountTypeDescription As String = "fldDiscountTypeDescription"
    Public Const FieldTypefldDiscountTypeDescription As SqlDbType = SqlDbType.VarChar

    Public Const FieldNamefldDiscountTypeActive As String = "fldDiscountTypeActive"
    Public Const FieldTypefldDiscountTypeActive As SqlDbType = SqlDbType.Bit

    Public Const FieldNamefldDiscountTypePercentage As String = "fldDiscountTypePercentage"
    ''' <summary>
    ''' Money carries four decimal places, so a Decimal percentage with more digits does not survive
    ''' the round trip exactly.
    ''' </summary>
    Public Const FieldTypefldDiscountTypePercentage As SqlDbType = SqlDbType.Money

    ''' <summary>
    ''' This column name lacks the fld prefix the other columns carry and is used exactly as spelt
    ''' here in every SQL statement and row lookup.
    ''' </summary>
    Public Const FieldNameDiscountTypeManagerOnly As String = "DiscountTypeManagerOnly"
    Public Const FieldTypeDiscountTypeManagerOnly As SqlDbType = SqlDbType.Bit

    ''' <summary><p>Insert a record to the table in the dataset.</p><p>1. Inserts a new row to the table in the database.</p><p>2. Retrieves the AutoIncrement Primary Key from database and updates the corresponding dataset record.</p></summary>
    ''' <param name="strfldDiscountTypeDescription">The value allowed.</param>
    ''' <param name="blnfldDiscountTypeActive">The value allowed.</param>
    ''' <param name="decfldDiscountTypePercentage">The value allowed. Can be Nothing. (Default = Nothing)</param>
    ''' <param name="blnDiscountTypeManagerOnly">The value allowed. Can be Nothing. (Default = Nothing)</param>
	Friend Shared Function Insert(ByVal strfldDiscountTypeDescription As String, ByVal blnfldDiscountTypeActive As Boolean, ByVal decfldDiscountTypePercentage As Decimal?, ByVal blnDiscountTypeManagerOnly As Boolean?) As Long
		' The trace object wraps the whole call so both catch blocks can hand it the exception
		' before rethrowing; it is disposed after the Try ends either way.
		Using pt As New TraceObject
			Try
				' The key column is left out so the database assigns it, which is why this
				' overload must query the identity afterwards.
				Dim strSQL As String = "INSERT INTO [DiscountType] " _
							& "([fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage], [DiscountTypeManagerOnly]) " _
							& "VALUES (@fldDiscountTypeDescription, @fldDiscountTypeActive, @fldDiscountTypePercentage, @DiscountTypeManagerOnly)"

				' This overload owns its connection: it is opened here and released when the Using
				' ends, even if a command throws.
				Using cn As New SqlConnection(g_strConnectionString)
					cn.Open()

					Using cm As New SqlCommand(strSQL, cn)
                        ' Sixty seconds, applied to both the insert and the identity query.
                        cm.CommandTimeout = 60
                        ' A Nothing description leaves the parameter value null, which SqlClient
                        ' treats as not supplied, so the insert fails and surfaces as the wrapped
                        ' ApplicationException.
                        cm.Parameters.Add("@fldDiscountTypeDescription", SqlDbType.VarChar).Value = strfldDiscountTypeDescription
                        cm.Parameters.Add("@fldDiscountTypeActive", SqlDbType.Bit).Value = blnfldDiscountTypeActive
                        ' A parameter whose Value is Nothing is not sent at all, so an empty
                        ' Decimal? must be turned into DBNull.Value to store SQL NULL; a value
                        ' such as 10.5 is sent as Money 10.5.
                        If decfldDiscountTypePercentage Is Nothing Then
                            cm.Parameters.Add("@fldDiscountTypePercentage", SqlDbType.Money).Value = DBNull.Value
                        Else
                            cm.Parameters.Add("@fldDiscountTypePercentage", SqlDbType.Money).Value = decfldDiscountTypePercentage
                        End If
                        ' Same Nothing-to-DBNull mapping as the percentage, so an empty Boolean?
                        ' stores NULL rather than False.
                        If blnDiscountTypeManagerOnly Is Nothing Then
                            cm.Parameters.Add("@DiscountTypeManagerOnly", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            cm.Parameters.Add("@DiscountTypeManagerOnly", SqlDbType.Bit).Value = blnDiscountTypeManagerOnly
                        End If

                        ' The row count is ignored; a constraint or type error raises here and
                        ' goes to the catch blocks.
                        cm.ExecuteNonQuery()
					End Using

					' @@Identity is scoped to the session, so it must run on the same open
					' connection as the insert; a new connection would not see the key just
					' generated.
					Using cm As New SqlCommand("SELECT @@Identity", cn)
                        cm.CommandTimeout = 60
						' @@Identity comes back as a numeric value, so CLng narrows it to Long,
						' e.g. numeric 42 becomes 42L; a NULL result makes CLng throw, which is
						' wrapped below.
						Insert = CLng(cm.ExecuteScalar())
					End Using

					' Closes only after the identity has been read, since closing earlier would
					' end the session the key belongs to.
					cn.Close()
				End Using
			Catch ex As System.Threading.ThreadAbortException
				pt.Exception(ex)
				Throw
			Catch ex As Exception
				pt.Exception(ex)
				' Any other failure is wrapped with the method and table named plus the original
				' message, and the original kept as InnerException, e.g. a timeout becomes
				' "clsDbDiscountType.Insert: Error inserting record to table "DiscountType":
				' Timeout expired...".
				Throw New ApplicationException("clsDbDiscountType.Insert: Error inserting record to table ""DiscountType"": " + ex.Message, ex)
			End Try
		End Using
	End Function

	''' <summary>Insert a record to the table in the dataset.</summary>
	''' <param name="lngfldDiscountTypeID">The value allowed.</param>
    ''' <param name="strfldDiscountTypeDescription">The value allowed.</param>
    ''' <param name="blnfldDiscountTypeActive">The value allowed.</param>
    ''' <param name="decfldDiscountTypePercentage">The value allowed. Can be Nothing. (Default = Nothing)</param>
    ''' <param name="blnDiscountTypeManagerOnly">The value allowed. Can be Nothing. (Default = Nothing)</param>
    Friend Shared Sub Insert(ByVal lngfldDiscountTypeID As Long, ByVal strfldDiscountTypeDescription As String, ByVal blnfldDiscountTypeActive As Boolean, ByVal decfldDiscountTypePercentage As Decimal?, ByVal blnDiscountTypeManagerOnly As Boolean?)
		Using pt As New TraceObject
			Try
				' The caller supplies the key here; if the key column generates its own values,
				' SQL Server refuses an explicit value unless IDENTITY_INSERT is on for the table,
				' which this method does not set.
				Dim strSQL As String = "INSERT INTO [DiscountType] " _
							& "([fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage], [DiscountTypeManagerOnly]) " _
							& "VALUES (@fldDiscountTypeID, @fldDiscountTypeDescription, @fldDiscountTypeActive, @fldDiscountTypePercentage, @DiscountTypeManagerOnly)"

				' Owns its connection as the first overload does, opening it here and releasing it
				' at End Using.
				Using cn As New SqlConnection(g_strConnectionString)
					cn.Open()

					Using cm As New SqlCommand(strSQL, cn)
                        cm.CommandTimeout = 60
                        ' Long maps to BigInt, matching FieldTypefldDiscountTypeID.
                        cm.Parameters.Add("@fldDiscountTypeID", SqlDbType.BigInt).Value = lngfldDiscountTypeID
                        cm.Parameters.Add("@fldDiscountTypeDescription", SqlDbType.VarChar).Value = strfldDiscountTypeDescription
                        cm.Parameters.Add("@fldDiscountTypeActive", SqlDbType.Bit).Value = blnfldDiscountTypeActive
                        ' Nullable fields get the same DBNull mapping as the keyless overload so
                        ' that Nothing stores NULL.
                        If decfldDiscountTypePercentage Is Nothing Then
                            cm.Parameters.Add("@fldDiscountTypePercentage", SqlDbType.Money).Value = DBNull.Value
                        Else
                            cm.Parameters.Add("@fldDiscountTypePercentage", SqlDbType.Money).Value = decfldDiscountTypePercentage
                        End If
                        If blnDiscountTypeManagerOnly Is Nothing Then
                            cm.Parameters.Add("@DiscountTypeManagerOnly", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            cm.Parameters.Add("@DiscountTypeManagerOnly", SqlDbType.Bit).Value = blnDiscountTypeManagerOnly
                        End If

                        ' No identity query follows because the key was given by the caller.
                        cm.ExecuteNonQuery()
					End Using

					cn.Close()
				End Using
			Catch ex As System.Threading.ThreadAbortException
				pt.Exception(ex)
				Throw
			Catch ex As Exception
				pt.Exception(ex)
				Throw New ApplicationException("clsDbDiscountType.Insert: Error inserting record to table ""DiscountType"": " + ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary><p>Inserts a new row to the table in the database.</p><p>Retrieves the AutoIncrement Primary Key from database and updates the corresponding dataset record.</p></summary>
	''' <param name="drRow">The clsDrDiscountType record to insert. This will be updated with the new AutoIncrement key from the table.</param>
	Friend Shared Sub InsertAutoKeys(ByVal drRow As clsDbDiscountType.clsDrDiscountType)
		Using pt As New TraceObject
			Try
				' Same statement as the keyless Insert; the row's own ID value is not sent.
				Dim strSQL As String = "INSERT INTO [DiscountType] " _
							& "([fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage], [DiscountTypeManagerOnly]) " _
							& "VALUES (@fldDiscountTypeDescription, @fldDiscountTypeActive, @fldDiscountTypePercentage, @DiscountTypeManagerOnly)"

				' Opens and releases its own connection, and both commands must share it for the
				' identity lookup to work.
				Using cn As New SqlConnection(g_strConnectionString)
					cn.Open()

					Using cm As New SqlCommand(strSQL, cn)
                        cm.CommandTimeout = 60
                        ' Row values are passed exactly as the row returns them, with no
                        ' Nothing-to-DBNull step, so missing values must already be DBNull in the
                        ' row.
                        cm.Parameters.Add("@fldDiscountTypeDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldDiscountTypeDescription)
                        cm.Parameters.Add("@fldDiscountTypeActive", SqlDbType.Bit).Value = drRow(FieldNamefldDiscountTypeActive)
                        cm.Parameters.Add("@fldDiscountTypePercentage", SqlDbType.Money).Value = drRow(FieldNamefldDiscountTypePercentage)
                        cm.Parameters.Add("@DiscountTypeManagerOnly", SqlDbType.Bit).Value = drRow(FieldNameDiscountTypeManagerOnly)

                        cm.ExecuteNonQuery()
					End Using

					Using cm As New SqlCommand("SELECT @@Identity", cn)
                        cm.CommandTimeout = 60
                        ' The raw scalar is written into the row unconverted, unlike the Function
                        ' overloads that apply CLng; the row column receives whatever numeric
                        ' object the query returns.
                        drRow(FieldNamefldDiscountTypeID) = cm.ExecuteScalar()
					End Using

					cn.Close()
				End Using
			Catch ex As System.Threading.ThreadAbortException
				pt.Exception(ex)
				Throw
			Catch ex As Exception
				pt.Exception(ex)
				' Errors are wrapped as elsewhere, with this method's name in the message prefix.
				Throw New ApplicationException("clsDbDiscountType.InsertAutoKeys: Error inserting record to table ""DiscountType"": " + ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>Insert a record in the table in the database.</summary>
	''' <param name="drRow">The clsDrDiscountType record to insert.</param>
	Friend Shared Sub InsertManualKeys(ByVal drRow As clsDbDiscountType.clsDrDiscountType)
		Using pt As New TraceObject
			Try
				' Includes the key column, so the row's ID value must already be set before the
				' call.
				Dim strSQL As String = "INSERT INTO [DiscountType] " _
							& "([fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage], [DiscountTypeManagerOnly]) " _
							& "VALUES (@fldDiscountTypeID, @fldDiscountTypeDescription, @fldDiscountTypeActive, @fldDiscountTypePercentage, @DiscountTypeManagerOnly)"

				Using cn As New SqlConnection(g_strConnectionString)
					cn.Open()

					Using cm As New SqlCommand(strSQL, cn)
                        cm.CommandTimeout = 60
                        ' The key is read from the row rather than passed as an argument; the row
                        ' is not changed by this method.
                        cm.Parameters.Add("@fldDiscountTypeID", SqlDbType.BigInt).Value = drRow(FieldNamefldDiscountTypeID)
                        cm.Parameters.Add("@fldDiscountTypeDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldDiscountTypeDescription)
                        cm.Parameters.Add("@fldDiscountTypeActive", SqlDbType.Bit).Value = drRow(FieldNamefldDiscountTypeActive)
                        cm.Parameters.Add("@fldDiscountTypePercentage", SqlDbType.Money).Value = drRow(FieldNamefldDiscountTypePercentage)
                        cm.Parameters.Add("@DiscountTypeManagerOnly", SqlDbType.Bit).Value = drRow(FieldNameDiscountTypeManagerOnly)

                        ' Nothing is read back, so the row keeps the key the caller put in it.
                        cm.ExecuteNonQuery()
					End Using

					cn.Close()
				End Using
			Catch ex As System.Threading.ThreadAbortException
				pt.Exception(ex)
				Throw
			Catch ex As Exception
				pt.Exception(ex)
				' The message prefix names Insert rather than InsertManualKeys, so search for both
				' when tracing log text.
				Throw New ApplicationException("clsDbDiscountType.Insert: Error inserting record to table ""DiscountType"": " + ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>Insert a record to the table in the dataset.</summary>
	''' <param name="scConnection">The connection to the database to use.</param>
    ''' <param name="strfldDiscountTypeDescription">The value allowed.</param>
    ''' <param name="blnfldDiscountTypeActive">The value allowed.</param>
    ''' <param name="decfldDiscountTypePercentage">The value allowed. Can be Nothing. (Default = Nothing)</param>
    ''' <param name="blnDiscountTypeManagerOnly">The value allowed. Can be Nothing. (Default = Nothing)</param>
	Friend Shared Function Insert(ByVal scConnection As SqlConnection, ByVal strfldDiscountTypeDescription As String, ByVal blnfldDiscountTypeActive As Boolean, ByVal decfldDiscountTypePercentage As Decimal?, ByVal blnDiscountTypeManagerOnly As Boolean?) As Long
		' Uses the caller's connection, which must already be open: the commands run on it
		' directly and it is neither opened nor closed here.
		Using pt As New TraceObject
			Try
				Dim strSQL As String = "INSERT INTO [DiscountType] " _
							& "([fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage], [DiscountTypeManagerOnly]) " _
							& "VALUES (@fldDiscountTypeDescription, @fldDiscountTypeActive, @fldDiscountTypePercentage, @DiscountTypeManagerOnly)"

				' The command is tied to scConnection; if that connection has a pending local
				' transaction, SqlClient rejects a command without it, and the transaction
				' overloads below cover that case.
				Using cm As New SqlCommand(strSQL, scConnection)
                    cm.CommandTimeout = 60
                    cm.Parameters.Add("@fldDiscountTypeDescription", SqlDbType.VarChar).Value = strfldDiscountTypeDescription
                    cm.Parameters.Add("@fldDiscountTypeActive", SqlDbType.Bit).Value = blnfldDiscountTypeActive
                    If decfldDiscountTypePercentage Is Nothing Then
                        cm.Parameters.Add("@fldDiscountTypePercentage", SqlDbType.Money).Value = DBNull.Value
                    Else
                        cm.Parameters.Add("@fldDiscountTypePercentage", SqlDbType.Money).Value = decfldDiscountTypePercentage
                    End If
                    If blnDiscountTypeManagerOnly Is Nothing Then
                        cm.Parameters.Add("@DiscountTypeManagerOnly", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        cm.Parameters.Add("@DiscountTypeManagerOnly", SqlDbType.Bit).Value = blnDiscountTypeManagerOnly
                    End If

                    ' Runs inside the caller's session, so its effects stay visible to later
                    ' commands on the same connection.
                    cm.ExecuteNonQuery()
				End Using

				' The identity query shares scConnection with the insert so @@Identity reflects
				' that insert's session.
				Using cm As New SqlCommand("SELECT @@Identity", scConnection)
                    cm.CommandTimeout = 60
					' Same narrowing as the first overload; the connection stays open afterwards
					' for the caller.
					Insert = CLng(cm.ExecuteScalar())
				End Using

			Catch ex As System.Threading.ThreadAbortException
				pt.Exception(ex)
				Throw
			Catch ex As Exception
				pt.Exception(ex)
				Throw New ApplicationException("clsDbDiscountType.Insert: Error inserting record to table ""DiscountType"": " + ex.Message, ex)
			End Try
		End Using
	End Function

	''' <summary>Insert a record to the table in the dataset.</summary>
	''' <param name="scConnection">The connection to the database to use.</param>
    ''' <param name="lngfldDiscountTypeID">The value allowed.</param>
    ''' <param name="strfldDiscountTypeDescription">The value allowed.</param>
    ''' <param name="blnfldDiscountTypeActive">The value allowed.</param>
    ''' <param name="decfldDiscountTypePercentage">The value allowed. Can be Nothing. (Default = Nothing)</param>
    ''' <param name="blnDiscountTypeManagerOnly">The value allowed. Can be Nothing. (Default = Nothing)</param>
	Friend Shared Sub Insert(ByVal scConnection As SqlConnection, ByVal lngfldDiscountTypeID As Long, ByVal strfldDiscountTypeDescription As String, ByVal blnfldDiscountTypeActive As Boolean, ByVal decfldDiscountTypePercentage As Decimal?, ByVal blnDiscountTypeManagerOnly As Boolean?)
		Using pt As New TraceObject
			Try
				Dim strSQL As String = "INSERT INTO [DiscountType] " _
							& "([fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage], [DiscountTypeManagerOnly]) " _
							& "VALUES (@fldDiscountTypeID, @fldDiscountTypeDescription, @fldDiscountTypeActive, @fldDiscountTypePercentage, @DiscountTypeManagerOnly)"

				' Caller-owned open connection with a caller-supplied key; nothing is returned or
				' read back.
				Using cm As New SqlCommand(strSQL, scConnection)
                    cm.CommandTimeout = 60
                    ' The key goes in as BigInt just as in the self-connecting keyed overload.
                    cm.Parameters.Add("@fldDiscountTypeID", SqlDbType.BigInt).Value = lngfldDiscountTypeID
                    cm.Parameters.Add("@fldDiscountTypeDescription", SqlDbType.VarChar).Value = strfldDiscountTypeDescription
                    cm.Parameters.Add("@fldDiscountTypeActive", SqlDbType.Bit).Value = blnfldDiscountTypeActive
                    If decfldDiscountTypePercentage Is Nothing Then
                        cm.Parameters.Add("@fldDiscountTypePercentage", SqlDbType.Money).Value = DBNull.Value
                    Else
                        cm.Parameters.Add("@fldDiscountTypePercentage", SqlDbType.Money).Value = decfldDiscountTypePercentage
                    End If
                    If blnDiscountTypeManagerOnly Is Nothing Then
                        cm.Parameters.Add("@DiscountTypeManagerOnly", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        cm.Parameters.Add("@DiscountTypeManagerOnly", SqlDbType.Bit).Value = blnDiscountTypeManagerOnly
                    End If

                    ' The connection is left open for the caller after the insert.
                    cm.ExecuteNonQuery()
				End Using

			Catch ex As System.Threading.ThreadAbortException
				pt.Exception(ex)
				Throw
			Catch ex As Exception
				pt.Exception(ex)
				Throw New ApplicationException("clsDbDiscountType.Insert: Error inserting record to table ""DiscountType"": " + ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary><p>Inserts a new row to the table in the database.</p><p>Retrieves the AutoIncrement Primary Key from database and updates the corresponding dataset record.</p></summary>
	''' <param name="scConnection">The connection to the database to use.</param>
	''' <param name="drRow">The clsDrDiscountType record to insert. This will be updated with the new AutoIncrement key from the table.</param>
	Friend Shared Sub InsertAutoKeys(ByVal scConnection As SqlConnection, ByVal drRow As clsDbDiscountType.clsDrDiscountType)
		Using pt As New TraceObject
			Try
				Dim strSQL As String = "INSERT INTO [DiscountType] " _
							& "([fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage], [DiscountTypeManagerOnly]) " _
							& "VALUES (@fldDiscountTypeDescription, @fldDiscountTypeActive, @fldDiscountTypePercentage, @DiscountTypeManagerOnly)"

				' Row-based insert on the caller's open connection; the key is generated by the
				' database and written back below.
				Using cm As New SqlCommand(strSQL, scConnection)
                    cm.CommandTimeout = 60
                    ' Values come straight from the row, so DBNull entries store NULL and the
                    ' Money and Bit types apply as in the other overloads.
                    cm.Parameters.Add("@fldDiscountTypeDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldDiscountTypeDescription)
                    cm.Parameters.Add("@fldDiscountTypeActive", SqlDbType.Bit).Value = drRow(FieldNamefldDiscountTypeActive)
                    cm.Parameters.Add("@fldDiscountTypePercentage", SqlDbType.Money).Value = drRow(FieldNamefldDiscountTypePercentage)
                    cm.Parameters.Add("@DiscountTypeManagerOnly", SqlDbType.Bit).Value = drRow(FieldNameDiscountTypeManagerOnly)

                    cm.ExecuteNonQuery()
				End Using

				' Must follow the insert on the same connection so the session identity belongs to
				' this row.
				Using cm As New SqlCommand("SELECT @@Identity", scConnection)
                    cm.CommandTimeout = 60
                    ' The row is updated in place, so the caller sees the new key through the same
                    ' object it passed in.
                    drRow(FieldNamefldDiscountTypeID) = cm.ExecuteScalar()
				End Using

			Catch ex As System.Threading.ThreadAbortException
				pt.Exception(ex)
				Throw
			Catch ex As Exception
				pt.Exception(ex)
				Throw New ApplicationException("clsDbDiscountType.InsertAutoKeys: Error inserting record to table ""DiscountType"": " + ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>Insert a record in the table in the database.</summary>
	''' <param name="scConnection">The connection to the database to use.</param>
	''' <param name="drRow">The clsDrDiscountType record to insert.</param>
	Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlConnection, ByVal drRow As clsDbDiscountType.clsDrDiscountType)
		Using pt As New TraceObject
			Try
				Dim strSQL As String = "INSERT INTO [DiscountType] " _
							& "([fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage], [DiscountTypeManagerOnly]) " _
							& "VALUES (@fldDiscountTypeID, @fldDiscountTypeDescription, @fldDiscountTypeActive, @fldDiscountTypePercentage, @DiscountTypeManagerOnly)"

				' Row-based insert with the key taken from the row, on the caller's open
				' connection.
				Using cm As New SqlCommand(strSQL, scConnection)
                    cm.CommandTimeout = 60
                    ' A DBNull or unset key in the row reaches the database as NULL for the key
                    ' column.
                    cm.Parameters.Add("@fldDiscountTypeID", SqlDbType.BigInt).Value = drRow(FieldNamefldDiscountTypeID)
                    cm.Parameters.Add("@fldDiscountTypeDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldDiscountTypeDescription)
                    cm.Parameters.Add("@fldDiscountTypeActive", SqlDbType.Bit).Value = drRow(FieldNamefldDiscountTypeActive)
                    cm.Parameters.Add("@fldDiscountTypePercentage", SqlDbType.Money).Value = drRow(FieldNamefldDiscountTypePercentage)
                    cm.Parameters.Add("@DiscountTypeManagerOnly", SqlDbType.Bit).Value = drRow(FieldNameDiscountTypeManagerOnly)

                    ' No identity read and no change to the row; the connection stays open.
                    cm.ExecuteNonQuery()
				End Using

			Catch ex As System.Threading.ThreadAbortException
				pt.Exception(ex)
				Throw
			Catch ex As Exception
				pt.Exception(ex)
				Throw New ApplicationException("clsDbDiscountType.Insert: Error inserting record to table ""DiscountType"": " + ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>Insert a record to the table in the dataset.</summary>
	''' <param name="scConnection">The connection to the database to use.</param>
	''' <param name="stTransaction">The transaction to use.</param>
    ''' <param name="strfldDiscountTypeDescription">The value allowed.</param>
    ''' <param name="blnfldDiscountTypeActive">The value allowed.</param>
    ''' <param name="decfldDiscountTypePercentage">The value allowed. Can be Nothing. (Default = Nothing)</param>
    ''' <param name="blnDiscountTypeManagerOnly">The value allowed. Can be Nothing. (Default = Nothing)</param>
	Friend Shared Function Insert(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal strfldDiscountTypeDescription As String, ByVal blnfldDiscountTypeActive As Boolean, ByVal decfldDiscountTypePercentage As Decimal?, ByVal blnDiscountTypeManagerOnly As Boolean?) As Long
		' The transaction variant: both commands enlist stTransaction, so the insert is committed
		' or rolled back by the caller's transaction, not here.
		Using pt As New TraceObject
			Try
				Dim strSQL As String = "INSERT INTO [DiscountType] " _
							& "([fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage], [DiscountTypeManagerOnly]) " _
							& "VALUES (@fldDiscountTypeDescription, @fldDiscountTypeActive, @fldDiscountTypePercentage, @DiscountTypeManagerOnly)"

				' Passing the transaction is needed whenever the connection has an active local
				' transaction; SqlClient rejects commands on it that omit the transaction.
				Using cm As New SqlCommand(strSQL, scConnection, stTransaction)
                    cm.CommandTimeout = 60
                    cm.Parameters.Add("@fldDiscountTypeDescription", SqlDbType.VarChar).Value = strfldDiscountTypeDescription
                    cm.Parameters.Add("@fldDiscountTypeActive", SqlDbType.Bit).Value = blnfldDiscountTypeActive
                    If decfldDiscountTypePercentage Is Nothing Then
                        cm.Parameters.Add("@fldDiscountTypePercentage", SqlDbType.Money).Value = DBNull.Value
                    Else
                        cm.Parameters.Add("@fldDiscountTypePercentage", SqlDbType.Money).Value = decfldDiscountTypePercentage
                    End If
                    If blnDiscountTypeManagerOnly Is Nothing Then
                        cm.Parameters.Add("@DiscountTypeManagerOnly", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        cm.Parameters.Add("@DiscountTypeManagerOnly", SqlDbType.Bit).Value = blnDiscountTypeManagerOnly
                    End If

                    ' Until the caller commits, the new row is visible only within this
                    ' transaction.
                    cm.ExecuteNonQuery()
				End Using

				' The identity query also carries the transaction, both to satisfy SqlClient and
				' to stay in the session that produced the key.
				Using cm As New SqlCommand("SELECT @@Identity", scConnection, stTransaction)
                    cm.CommandTimeout = 60
					' The key is returned before commit; if the caller rolls back, no row holds
					' this key, though the value is not reused by the rollback.
					Insert = CLng(cm.ExecuteScalar())
				End Using

			Catch ex As System.Threading.ThreadAbortException
				pt.Exception(ex)
				Throw
			Catch ex As Exception
				pt.Exception(ex)
				' Errors are wrapped without touching the transaction, so rollback after a failure
				' is the caller's task.
				Throw New ApplicationException("clsDbDiscountType.Insert: Error inserting record to table ""DiscountType"": " + ex.Message, ex)
			End Try
		End Using
	End Function

	''' <summary>Insert a record to the table in the dataset.</summary>
	''' <param name="scConnection">The connection to the database to use.</param>
	''' <param name="stTransaction">The transaction to use.</param>
    ''' <param name="lngfldDiscountTypeID">The value allowed.</param>
    ''' <param name="strfldDiscountTypeDescription">The value allowed.</param>
    ''' <param name="blnfldDiscountTypeActive">The value allowed.</param>
    ''' <param name="decfldDiscountTypePercentage">The value allowed. Can be Nothing. (Default = Nothing)</param>
    ''' <param name="blnDiscountTypeManagerOnly">The value allowed. Can be Nothing. (Default = Nothing)</param>
	Friend Shared Sub Insert(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal lngfldDiscountTypeID As Long, ByVal strfldDiscountTypeDescription As String, ByVal blnfldDiscountTypeActive As Boolean, ByVal decfldDiscountTypePercentage As Decimal?, ByVal blnDiscountTypeManagerOnly As Boolean?)
		Using pt As New TraceObject
			Try
				Dim strSQL As String = "INSERT INTO [DiscountType] " _
							& "([fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage], [DiscountTypeManagerOnly]) " _
							& "VALUES (@fldDiscountTypeID, @fldDiscountTypeDescription, @fldDiscountTypeActive, @fldDiscountTypePercentage, @DiscountTypeManagerOnly)"

				' Keyed insert inside the caller's transaction, enlisted on the same connection.
				Using cm As New SqlCommand(strSQL, scConnection, stTransaction)
                    cm.CommandTimeout = 60
                    ' The caller-supplied key is sent as BigInt, subject to the same
                    ' identity-column rule as the other keyed overloads.
                    cm.Parameters.Add("@fldDiscountTypeID", SqlDbType.BigInt).Value = lngfldDiscountTypeID
                    cm.Parameters.Add("@fldDiscountTypeDescription", SqlDbType.VarChar).Value = strfldDiscountTypeDescription
                    cm.Parameters.Add("@fldDiscountTypeActive", SqlDbType.Bit).Value = blnfldDiscountTypeActive
                    If decfldDiscountTypePercentage Is Nothing Then
                        cm.Parameters.Add("@fldDiscountTypePercentage", SqlDbType.Money).Value = DBNull.Value
                    Else
                        cm.Parameters.Add("@fldDiscountTypePercentage", SqlDbType.Money).Value = decfldDiscountTypePercentage
                    End If
                    If blnDiscountTypeManagerOnly Is Nothing Then
                        cm.Parameters.Add("@DiscountTypeManagerOnly", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        cm.Parameters.Add("@DiscountTypeManagerOnly", SqlDbType.Bit).Value = blnDiscountTypeManagerOnly
                    End If

                    ' The insert is part of the caller's transaction and is undone if that
                    ' transaction rolls back.
                    cm.ExecuteNonQuery()
				End Using

			Catch ex As System.Threading.ThreadAbortException
				pt.Exception(ex)
				Throw
			Catch ex As Exception
				pt.Exception(ex)
				' Failures are wrapped as in every overload, and the transaction is left for the
				' caller to roll back.
				Throw New ApplicationException("clsDbDiscountType.Insert: Error inserting record to table ""DiscountType"": " + ex.Message, ex)
			End Try
		End Using
	End Sub

End Class
