' Writes new rows to the SQL Server Customer table through ADO.NET, opening a fresh connection for
' every call from g_strConnectionString. Public constants pair each column name with its
' SqlDbType, and each insert method binds one typed parameter per column. Two Insert overloads
' take column values as arguments: one leaves the key to the database and returns the generated
' value, read with SELECT @@Identity on the same connection; the other writes a caller-supplied
' fldCustomerID. InsertAutoKeys reads the values from a clsDrCustomer row by the field-name
' constants and writes the generated key back into that row. Every method reports exceptions to a
' modPerformance.TraceObject and rethrows failures other than thread aborts as an
' ApplicationException naming the method and table.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbCustomer

    ''' <summary>
    ''' Each FieldName constant is the exact column name in Customer, and InsertAutoKeys uses it as
    ''' the key into the clsDrCustomer row. Renaming one changes both the row lookup and the column
    ''' it maps to.
    ''' </summary>
    Public Const FieldNamefldCustomerID As String = "fldCustomerID"
    ''' <summary>
    ''' The FieldType constants record each column's SqlDbType, but the parameter code below repeats
    ''' these types as literals instead of reading the constants. A type change made here must be
    ''' copied into every Parameters.Add call by hand.
    ''' </summary>
    Public Const FieldTypefldCustomerID As SqlDbType = SqlDbType.BigInt
    Public Const FieldNamefldCustomerCode As String = "fldCustomerCode"
    Public Const FieldTypefldCustomerCode As SqlDbType = SqlDbType.VarChar
    Public Const FieldNamefldCustomerName As String = "fldCustomerName"
    Public Const FieldTypefldCustomerName As SqlDbType = SqlDbType.VarChar
    Public Const FieldNamefldCustomerAddress As String = "fldCustomerAddress"
    Public Const FieldTypefldCustomerAddress As SqlDbType = SqlDbType.VarChar
    Public Const FieldNamefldCustomerCity As String = "fldCustomerCity"
    Public Const FieldTypefldCustomerCity As SqlDbType = SqlDbType.VarChar
    Public Const FieldNamefldCustomerState As String = "fldCustomerState"
    Public Const FieldTypefldCustomerState As SqlDbType = SqlDbType.VarChar
    Public Const FieldNamefldCustomerPostcode As String = "fldCustomerPostcode"
    Public Const FieldTypefldCustomerPostcode As SqlDbType = SqlDbType.VarChar
    Public Const FieldNamefldCustomerTel As String = "fldCustomerTel"
    Public Const FieldTypefldCustomerTel As SqlDbType = SqlDbType.VarChar
    Public Const FieldNamefldCustomerFax As String = "fldCustomerFax"
    Public Const FieldTypefldCustomerFax As SqlDbType = SqlDbType.VarChar
    Public Const FieldNamefldCustomerEmail As String = "fldCustomerEmail"
    Public Const FieldTypefldCustomerEmail As SqlDbType = SqlDbType.VarChar
    Public Const FieldNamefldCustomerWeb As String = "fldCustomerWeb"
    Public Const FieldTypefldCustomerWeb As SqlDbType = SqlDbType.VarChar
    Public Const FieldNamefldCustomerABN As String = "fldCustomerABN"
    Public Const FieldTypefldCustomerABN As SqlDbType = SqlDbType.VarChar
    Public Const FieldNamefldCustomerContact1 As String = "fldCustomerContact1"
    Public Const FieldTypefldCustomerContact1 As SqlDbType = SqlDbType.VarChar
    Public Const FieldNamefldCustomerContact2 As String = "fldCustomerContact2"
    Public Const FieldTypefldCustomerContact2 As SqlDbType = SqlDbType.VarChar
    Public Const FieldNamefldCustomerActive As String = "fldCustomerActive"
    Public Const FieldTypefldCustomerActive As SqlDbType = SqlDbType.Bit
    Public Const FieldNamefldCustomerPoints As String = "fldCustomerPoints"
    Public Const FieldTypefldCustomerPoints As SqlDbType = SqlDbType.BigInt
    ''' <summary>
    ''' These three columns have no fld prefix, so their constants and parameter names drop it too.
    ''' The strings must still match the table's real column names exactly.
    ''' </summary>
    Public Const FieldNameIsPosCustomer As String = "IsPosCustomer"
    Public Const FieldTypeIsPosCustomer As SqlDbType = SqlDbType.Bit
    Public Const FieldNamePosDiscountTypeID As String = "PosDiscountTypeID"
    Public Const FieldTypePosDiscountTypeID As SqlDbType = SqlDbType.BigInt
    Public Const FieldNamePosDiscountReasonID As String = "PosDiscountReasonID"
    Public Const FieldTypePosDiscountReasonID As SqlDbType = SqlDbType.BigInt

    ''' <summary>
    ''' The key is produced by the database rather than passed in, so fldCustomerID is absent from
    ''' the column list, and the function returns the key read back after the insert. Code and Name
    ''' are bound without a Nothing check, so callers must supply both. The other strings and all
    ''' nullable values become NULL when they are Nothing or have no value.
    ''' </summary>
    Friend Shared Function Insert( _
		ByVal strfldCustomerCode As String, _
		ByVal strfldCustomerName As String, _
		ByVal strfldCustomerAddress As String, _
		ByVal strfldCustomerCity As String, _
		ByVal strfldCustomerState As String, _
		ByVal strfldCustomerPostcode As String, _
		ByVal strfldCustomerTel As String, _
		ByVal strfldCustomerFax As String, _
		ByVal strfldCustomerEmail As String, _
		ByVal strfldCustomerWeb As String, _
		ByVal strfldCustomerABN As String, _
		ByVal strfldCustomerContact1 As String, _
		ByVal strfldCustomerContact2 As String, _
		ByVal blnfldCustomerActive As Boolean?, _
		ByVal lngfldCustomerPoints As Long?, _
		ByVal blnIsPosCustomer As Boolean?, _
		ByVal lngPosDiscountTypeID As Long?, _
		ByVal lngPosDiscountReasonID As Long? _
	) As Long

        ' The trace object lives for the whole call, so both catch blocks can report to it before
        ' anything leaves the method.
        Using method As New modPerformance.TraceObject()

            Try

                ' This holds the identity read by the second command so it can be returned after
                ' the connection has been closed and disposed.
                Dim lngInsertedID As Long

                ' The columns and the @ placeholders are listed in the same order, and each
                ' placeholder must have exactly one matching Parameters.Add call below, or
                ' SqlClient reports a missing or unused parameter.
                Dim strSql As String _
						 = "INSERT INTO [Customer] ([fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints], [IsPosCustomer], [PosDiscountTypeID], [PosDiscountReasonID]) VALUES (@fldCustomerCode, @fldCustomerName, @fldCustomerAddress, @fldCustomerCity, @fldCustomerState, @fldCustomerPostcode, @fldCustomerTel, @fldCustomerFax, @fldCustomerEmail, @fldCustomerWeb, @fldCustomerABN, @fldCustomerContact1, @fldCustomerContact2, @fldCustomerActive, @fldCustomerPoints, @IsPosCustomer, @PosDiscountTypeID, @PosDiscountReasonID)"

                ' A new connection is opened for each call, and the Using block disposes it on
                ' every exit path, including exceptions.
                Using sqlConnection As New SqlConnection(g_strConnectionString)
                    sqlConnection.Open()
                    Using sqlCommand As New SqlCommand(strSql, sqlConnection)
                        ' The timeout is in seconds and applies only to this command, so the
                        ' identity query below sets its own timeout again.
                        sqlCommand.CommandTimeout = 60

                        ' Code and Name are assigned directly. If either is Nothing, the parameter
                        ' has no value, and SqlClient treats it as not supplied, so
                        ' ExecuteNonQuery fails and the error is wrapped below.
                        sqlCommand.Parameters.Add("@fldCustomerCode", SqlDbType.VarChar).Value = strfldCustomerCode
                        sqlCommand.Parameters.Add("@fldCustomerName", SqlDbType.VarChar).Value = strfldCustomerName
                        ' A Nothing string is mapped to DBNull so the column is stored as NULL. An
                        ' empty string is not Nothing and is stored as an empty string. For
                        ' example, Fax = Nothing gives NULL, while Fax = "" gives ''.
                        If strfldCustomerAddress Is Nothing Then _
								 sqlCommand.Parameters.Add("@fldCustomerAddress", SqlDbType.VarChar).Value = DBNull.Value _
								 Else _
								 sqlCommand.Parameters.Add("@fldCustomerAddress", SqlDbType.VarChar).Value = strfldCustomerAddress
                        If strfldCustomerCity Is Nothing Then _
								 sqlCommand.Parameters.Add("@fldCustomerCity", SqlDbType.VarChar).Value = DBNull.Value _
								 Else _
								 sqlCommand.Parameters.Add("@fldCustomerCity", SqlDbType.VarChar).Value = strfldCustomerCity
                        If strfldCustomerState Is Nothing Then _
								 sqlCommand.Parameters.Add("@fldCustomerState", SqlDbType.VarChar).Value = DBNull.Value _
								 Else _
								 sqlCommand.Parameters.Add("@fldCustomerState", SqlDbType.VarChar).Value = strfldCustomerState
                        If strfldCustomerPostcode Is Nothing Then _
								 sqlCommand.Parameters.Add("@fldCustomerPostcode", SqlDbType.VarChar).Value = DBNull.Value _
								 Else _
								 sqlCommand.Parameters.Add("@fldCustomerPostcode", SqlDbType.VarChar).Value = strfldCustomerPostcode
                        If strfldCustomerTel Is Nothing Then _
								 sqlCommand.Parameters.Add("@fldCustomerTel", SqlDbType.VarChar).Value = DBNull.Value _
								 Else _
								 sqlCommand.Parameters.Add("@fldCustomerTel", SqlDbType.VarChar).Value = strfldCustomerTel
                        If strfldCustomerFax Is Nothing Then _
								 sqlCommand.Parameters.Add("@fldCustomerFax", SqlDbType.VarChar).Value = DBNull.Value _
								 Else _
								 sqlCommand.Parameters.Add("@fldCustomerFax", SqlDbType.VarChar).Value = strfldCustomerFax
                        If strfldCustomerEmail Is Nothing Then _
								 sqlCommand.Parameters.Add("@fldCustomerEmail", SqlDbType.VarChar).Value = DBNull.Value _
								 Else _
								 sqlCommand.Parameters.Add("@fldCustomerEmail", SqlDbType.VarChar).Value = strfldCustomerEmail
                        If strfldCustomerWeb Is Nothing Then _
								 sqlCommand.Parameters.Add("@fldCustomerWeb", SqlDbType.VarChar).Value = DBNull.Value _
								 Else _
								 sqlCommand.Parameters.Add("@fldCustomerWeb", SqlDbType.VarChar).Value = strfldCustomerWeb
                        If strfldCustomerABN Is Nothing Then _
								 sqlCommand.Parameters.Add("@fldCustomerABN", SqlDbType.VarChar).Value = DBNull.Value _
								 Else _
								 sqlCommand.Parameters.Add("@fldCustomerABN", SqlDbType.VarChar).Value = strfldCustomerABN
                        If strfldCustomerContact1 Is Nothing Then _
								 sqlCommand.Parameters.Add("@fldCustomerContact1", SqlDbType.VarChar).Value = DBNull.Value _
								 Else _
								 sqlCommand.Parameters.Add("@fldCustomerContact1", SqlDbType.VarChar).Value = strfldCustomerContact1
                        If strfldCustomerContact2 Is Nothing Then _
								 sqlCommand.Parameters.Add("@fldCustomerContact2", SqlDbType.VarChar).Value = DBNull.Value _
								 Else _
								 sqlCommand.Parameters.Add("@fldCustomerContact2", SqlDbType.VarChar).Value = strfldCustomerContact2
                        ' For a Boolean? the Is Nothing test is true only when the value is
                        ' absent. In that case the Bit column gets NULL; otherwise it gets the
                        ' boxed True or False.
                        If blnfldCustomerActive Is Nothing Then _
								 sqlCommand.Parameters.Add("@fldCustomerActive", SqlDbType.Bit).Value = DBNull.Value _
								 Else _
								 sqlCommand.Parameters.Add("@fldCustomerActive", SqlDbType.Bit).Value = blnfldCustomerActive
                        ' A Points value of 0 has a value, so it is stored as 0. Only an empty
                        ' Long? produces NULL.
                        If lngfldCustomerPoints Is Nothing Then _
								 sqlCommand.Parameters.Add("@fldCustomerPoints", SqlDbType.BigInt).Value = DBNull.Value _
								 Else _
								 sqlCommand.Parameters.Add("@fldCustomerPoints", SqlDbType.BigInt).Value = lngfldCustomerPoints
                        If blnIsPosCustomer Is Nothing Then _
								 sqlCommand.Parameters.Add("@IsPosCustomer", SqlDbType.Bit).Value = DBNull.Value _
								 Else _
								 sqlCommand.Parameters.Add("@IsPosCustomer", SqlDbType.Bit).Value = blnIsPosCustomer
                        If lngPosDiscountTypeID Is Nothing Then _
								 sqlCommand.Parameters.Add("@PosDiscountTypeID", SqlDbType.BigInt).Value = DBNull.Value _
								 Else _
								 sqlCommand.Parameters.Add("@PosDiscountTypeID", SqlDbType.BigInt).Value = lngPosDiscountTypeID
                        If lngPosDiscountReasonID Is Nothing Then _
								 sqlCommand.Parameters.Add("@PosDiscountReasonID", SqlDbType.BigInt).Value = DBNull.Value _
								 Else _
								 sqlCommand.Parameters.Add("@PosDiscountReasonID", SqlDbType.BigInt).Value = lngPosDiscountReasonID

                        ' Runs the INSERT. The command is disposed afterwards, but the connection
                        ' stays open, because the identity read that follows must run on the same
                        ' connection.
                        sqlCommand.ExecuteNonQuery()
                    End Using

                    ' @@Identity is scoped to the connection, so this query has to run on this
                    ' same open connection and after the insert. Moving it onto a new connection
                    ' or running it before the insert would not return this row's key.
                    Using sqlCommand As New SqlCommand("SELECT @@Identity", sqlConnection)
                        sqlCommand.CommandTimeout = 60
                        ' SQL Server returns @@Identity as a numeric value that ExecuteScalar
                        ' boxes as Decimal, and CLng turns it into a Long. For example, a new key
                        ' of 1042 comes back as 1042D and is returned as 1042L. A DBNull result
                        ' would make CLng throw, and the general catch would wrap that.
                        lngInsertedID = CLng(sqlCommand.ExecuteScalar())
                    End Using

                    ' Closes the connection explicitly once both commands are done. The Using
                    ' block then disposes it.
                    sqlConnection.Close()
                End Using

                Return lngInsertedID

            Catch ex As Threading.ThreadAbortException

                ' A thread abort is recorded and rethrown with plain Throw, so it keeps its type
                ' and stack and is not turned into an ApplicationException.
                method.Exception(ex)

                Throw

            Catch ex As Exception

                ' Any other failure, such as opening the connection, a constraint violation or the
                ' identity conversion, is recorded here first.
                method.Exception(ex)

                ' The wrapper adds the method and table name to the message, and it keeps the
                ' original exception as InnerException for callers that need the SQL error
                ' details.
                Throw New ApplicationException("clsDbCustomer.Insert: Error inserting record to table ""Customer"": " & ex.Message, ex)

            End Try

        End Using

    End Function

    ''' <summary>
    ''' This overload writes the key the caller supplies into fldCustomerID and returns nothing, so
    ''' no identity is read back. Null handling matches the returning overload: Code and Name must
    ''' not be Nothing, and the other values become NULL when Nothing or empty.
    ''' </summary>
    Friend Shared Sub Insert( _
		ByVal lngfldCustomerID As Long, _
		ByVal strfldCustomerCode As String, _
		ByVal strfldCustomerName As String, _
		ByVal strfldCustomerAddress As String, _
		ByVal strfldCustomerCity As String, _
		ByVal strfldCustomerState As String, _
		ByVal strfldCustomerPostcode As String, _
		ByVal strfldCustomerTel As String, _
		ByVal strfldCustomerFax As String, _
		ByVal strfldCustomerEmail As String, _
		ByVal strfldCustomerWeb As String, _
		ByVal strfldCustomerABN As String, _
		ByVal strfldCustomerContact1 As String, _
		ByVal strfldCustomerContact2 As String, _
		ByVal blnfldCustomerActive As Boolean?, _
		ByVal lngfldCustomerPoints As Long?, _
		ByVal blnIsPosCustomer As Boolean?, _
		ByVal lngPosDiscountTypeID As Long?, _
		ByVal lngPosDiscountReasonID As Long? _
	)

        Using method As New modPerformance.TraceObject()

            Try

                ' Compared with the returning overload, this statement adds fldCustomerID as the
                ' first column and @fldCustomerID as the first placeholder. Everything else is the
                ' same.
                Dim strSql As String _
						 = "INSERT INTO [Customer] ([fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints], [IsPosCustomer], [PosDiscountTypeID], [PosDiscountReasonID]) VALUES (@fldCustomerID, @fldCustomerCode, @fldCustomerName, @fldCustomerAddress, @fldCustomerCity, @fldCustomerState, @fldCustomerPostcode, @fldCustomerTel, @fldCustomerFax, @fldCustomerEmail, @fldCustomerWeb, @fldCustomerABN, @fldCustomerContact1, @fldCustomerContact2, @fldCustomerActive, @fldCustomerPoints, @IsPosCustomer, @PosDiscountTypeID, @PosDiscountReasonID)"

                ' Only one command runs on this connection, because the key is already known and
                ' nothing has to be read back.
                Using sqlConnection As New SqlConnection(g_strConnectionString)
                    sqlConnection.Open()

                    Using sqlCommand As New SqlCommand(strSql, sqlConnection)
                        sqlCommand.CommandTimeout = 60

                        ' The key is a non-nullable Long, so it is always bound as a BigInt value
                        ' and never as NULL.
                        sqlCommand.Parameters.Add("@fldCustomerID", SqlDbType.BigInt).Value = lngfldCustomerID
                        ' As in the returning overload, Code and Name are bound without a Nothing
                        ' check, so a Nothing here surfaces as a missing-parameter error from
                        ' ExecuteNonQuery.
                        sqlCommand.Parameters.Add("@fldCustomerCode", SqlDbType.VarChar).Value = strfldCustomerCode
                        sqlCommand.Parameters.Add("@fldCustomerName", SqlDbType.VarChar).Value = strfldCustomerName
                        If strfldCustomerAddress Is Nothing Then _
								 sqlCommand.Parameters.Add("@fldCustomerAddress", SqlDbType.VarChar).Value = DBNull.Value _
								 Else _
								 sqlCommand.Parameters.Add("@fldCustomerAddress", SqlDbType.VarChar).Value = strfldCustomerAddress
                        If strfldCustomerCity Is Nothing Then _
								 sqlCommand.Parameters.Add("@fldCustomerCity", SqlDbType.VarChar).Value = DBNull.Value _
								 Else _
								 sqlCommand.Parameters.Add("@fldCustomerCity", SqlDbType.VarChar).Value = strfldCustomerCity
                        If strfldCustomerState Is Nothing Then _
								 sqlCommand.Parameters.Add("@fldCustomerState", SqlDbType.VarChar).Value = DBNull.Value _
								 Else _
								 sqlCommand.Parameters.Add("@fldCustomerState", SqlDbType.VarChar).Value = strfldCustomerState
                        If strfldCustomerPostcode Is Nothing Then _
								 sqlCommand.Parameters.Add("@fldCustomerPostcode", SqlDbType.VarChar).Value = DBNull.Value _
								 Else _
								 sqlCommand.Parameters.Add("@fldCustomerPostcode", SqlDbType.VarChar).Value = strfldCustomerPostcode
                        If strfldCustomerTel Is Nothing Then _
								 sqlCommand.Parameters.Add("@fldCustomerTel", SqlDbType.VarChar).Value = DBNull.Value _
								 Else _
								 sqlCommand.Parameters.Add("@fldCustomerTel", SqlDbType.VarChar).Value = strfldCustomerTel
                        If strfldCustomerFax Is Nothing Then _
								 sqlCommand.Parameters.Add("@fldCustomerFax", SqlDbType.VarChar).Value = DBNull.Value _
								 Else _
								 sqlCommand.Parameters.Add("@fldCustomerFax", SqlDbType.VarChar).Value = strfldCustomerFax
                        If strfldCustomerEmail Is Nothing Then _
								 sqlCommand.Parameters.Add("@fldCustomerEmail", SqlDbType.VarChar).Value = DBNull.Value _
								 Else _
								 sqlCommand.Parameters.Add("@fldCustomerEmail", SqlDbType.VarChar).Value = strfldCustomerEmail
                        If strfldCustomerWeb Is Nothing Then _
								 sqlCommand.Parameters.Add("@fldCustomerWeb", SqlDbType.VarChar).Value = DBNull.Value _
								 Else _
								 sqlCommand.Parameters.Add("@fldCustomerWeb", SqlDbType.VarChar).Value = strfldCustomerWeb
                        If strfldCustomerABN Is Nothing Then _
								 sqlCommand.Parameters.Add("@fldCustomerABN", SqlDbType.VarChar).Value = DBNull.Value _
								 Else _
								 sqlCommand.Parameters.Add("@fldCustomerABN", SqlDbType.VarChar).Value = strfldCustomerABN
                        If strfldCustomerContact1 Is Nothing Then _
								 sqlCommand.Parameters.Add("@fldCustomerContact1", SqlDbType.VarChar).Value = DBNull.Value _
								 Else _
								 sqlCommand.Parameters.Add("@fldCustomerContact1", SqlDbType.VarChar).Value = strfldCustomerContact1
                        If strfldCustomerContact2 Is Nothing Then _
								 sqlCommand.Parameters.Add("@fldCustomerContact2", SqlDbType.VarChar).Value = DBNull.Value _
								 Else _
								 sqlCommand.Parameters.Add("@fldCustomerContact2", SqlDbType.VarChar).Value = strfldCustomerContact2
                        ' The nullable Bit and BigInt parameters follow the same rule as above: an
                        ' empty value becomes DBNull, and a present value, including False or 0,
                        ' is stored as given.
                        If blnfldCustomerActive Is Nothing Then _
								 sqlCommand.Parameters.Add("@fldCustomerActive", SqlDbType.Bit).Value = DBNull.Value _
								 Else _
								 sqlCommand.Parameters.Add("@fldCustomerActive", SqlDbType.Bit).Value = blnfldCustomerActive
                        If lngfldCustomerPoints Is Nothing Then _
								 sqlCommand.Parameters.Add("@fldCustomerPoints", SqlDbType.BigInt).Value = DBNull.Value _
								 Else _
								 sqlCommand.Parameters.Add("@fldCustomerPoints", SqlDbType.BigInt).Value = lngfldCustomerPoints
                        If blnIsPosCustomer Is Nothing Then _
								 sqlCommand.Parameters.Add("@IsPosCustomer", SqlDbType.Bit).Value = DBNull.Value _
								 Else _
								 sqlCommand.Parameters.Add("@IsPosCustomer", SqlDbType.Bit).Value = blnIsPosCustomer
                        If lngPosDiscountTypeID Is Nothing Then _
								 sqlCommand.Parameters.Add("@PosDiscountTypeID", SqlDbType.BigInt).Value = DBNull.Value _
								 Else _
								 sqlCommand.Parameters.Add("@PosDiscountTypeID", SqlDbType.BigInt).Value = lngPosDiscountTypeID
                        If lngPosDiscountReasonID Is Nothing Then _
								 sqlCommand.Parameters.Add("@PosDiscountReasonID", SqlDbType.BigInt).Value = DBNull.Value _
								 Else _
								 sqlCommand.Parameters.Add("@PosDiscountReasonID", SqlDbType.BigInt).Value = lngPosDiscountReasonID

                        ' Any failure of this single INSERT, such as a duplicate key, surfaces
                        ' here and is wrapped by the general catch.
                        sqlCommand.ExecuteNonQuery()
                    End Using

                    sqlConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException

                ' Thread aborts are reported and then rethrown unchanged, exactly as in the
                ' returning overload.
                method.Exception(ex)

                Throw

            Catch ex As Exception

                method.Exception(ex)

                ' The message names Insert for both overloads, so the stack trace or the inner
                ' exception is what tells them apart.
                Throw New ApplicationException("clsDbCustomer.Insert: Error inserting record to table ""Customer"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' This method takes every column value from the row by its field-name constant, inserts the
    ''' row, and writes the generated key back into the row's fldCustomerID field. The caller sees
    ''' the key through the same row object, since nothing is returned.
    ''' </summary>
    Friend Shared Sub InsertAutoKeys(ByVal drRow As clsDrCustomer)

        Using method As New modPerformance.TraceObject()

            Try

                ' This is the same statement as the key-less Insert, so the two must be kept in
                ' step whenever columns are added or reordered.
                Dim strSql As String _
						 = "INSERT INTO [Customer] ([fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints], [IsPosCustomer], [PosDiscountTypeID], [PosDiscountReasonID]) VALUES (@fldCustomerCode, @fldCustomerName, @fldCustomerAddress, @fldCustomerCity, @fldCustomerState, @fldCustomerPostcode, @fldCustomerTel, @fldCustomerFax, @fldCustomerEmail, @fldCustomerWeb, @fldCustomerABN, @fldCustomerContact1, @fldCustomerContact2, @fldCustomerActive, @fldCustomerPoints, @IsPosCustomer, @PosDiscountTypeID, @PosDiscountReasonID)"

                ' The connection stays open across the insert and the identity read, because
                ' @@Identity only reflects inserts made on this connection.
                Using sqlConnection As New SqlConnection(g_strConnectionString)
                    sqlConnection.Open()

                    Using sqlCommand As New SqlCommand(strSql, sqlConnection)
                        sqlCommand.CommandTimeout = 60

                        ' Row values are passed through exactly as the row's indexer returns them,
                        ' with no Nothing-to-DBNull mapping. Whatever the row holds for a column,
                        ' including DBNull, becomes the parameter value.
                        sqlCommand.Parameters.Add("@fldCustomerCode", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerCode)
                        sqlCommand.Parameters.Add("@fldCustomerName", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerName)
                        sqlCommand.Parameters.Add("@fldCustomerAddress", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerAddress)
                        sqlCommand.Parameters.Add("@fldCustomerCity", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerCity)
                        sqlCommand.Parameters.Add("@fldCustomerState", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerState)
                        sqlCommand.Parameters.Add("@fldCustomerPostcode", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerPostcode)
                        sqlCommand.Parameters.Add("@fldCustomerTel", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerTel)
                        sqlCommand.Parameters.Add("@fldCustomerFax", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerFax)
                        sqlCommand.Parameters.Add("@fldCustomerEmail", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerEmail)
                        sqlCommand.Parameters.Add("@fldCustomerWeb", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerWeb)
                        sqlCommand.Parameters.Add("@fldCustomerABN", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerABN)
                        sqlCommand.Parameters.Add("@fldCustomerContact1", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerContact1)
                        sqlCommand.Parameters.Add("@fldCustomerContact2", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerContact2)
                        ' The Bit and BigInt parameters take the row's objects as they are, so the
                        ' values must be convertible to those SQL types when the command executes.
                        ' Otherwise ExecuteNonQuery fails and the error is wrapped below.
                        sqlCommand.Parameters.Add("@fldCustomerActive", SqlDbType.Bit).Value = drRow(FieldNamefldCustomerActive)
                        sqlCommand.Parameters.Add("@fldCustomerPoints", SqlDbType.BigInt).Value = drRow(FieldNamefldCustomerPoints)
                        sqlCommand.Parameters.Add("@IsPosCustomer", SqlDbType.Bit).Value = drRow(FieldNameIsPosCustomer)
                        sqlCommand.Parameters.Add("@PosDiscountTypeID", SqlDbType.BigInt).Value = drRow(FieldNamePosDiscountTypeID)
                        sqlCommand.Parameters.Add("@PosDiscountReasonID", SqlDbType.BigInt).Value = drRow(FieldNamePosDiscountReasonID)

                        ' The key is written back only after this insert succeeds. If it throws,
                        ' the row's fldCustomerID is left untouched.
                        sqlCommand.ExecuteNonQuery()
                    End Using

                    ' The identity must be read on this same connection and straight after the
                    ' insert, for the same reason as in Insert.
                    Using sqlCommand As New SqlCommand("SELECT @@Identity", sqlConnection)
                        sqlCommand.CommandTimeout = 60
                        ' The scalar is stored as ExecuteScalar returns it, without the CLng
                        ' conversion that Insert applies. For example, a new key of 1042 is
                        ' assigned to the row as the boxed Decimal 1042D.
                        drRow(FieldNamefldCustomerID) = sqlCommand.ExecuteScalar()
                    End Using

                    sqlConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException

                ' Thread aborts are reported to the trace object and rethrown without wrapping.
                method.Exception(ex)

                Throw

            Catch ex As Exception

                method.Exception(ex)

                ' Other failures are wrapped with this method's own name, so errors from row-based
                ' inserts can be told apart from those raised by Insert.
                Throw New ApplicationException("clsDbCustomer.InsertAutoKeys: Error inserting record to table ""Customer"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

End Class
