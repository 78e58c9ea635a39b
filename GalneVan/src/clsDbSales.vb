' Inserts one row into the Sales table of a SQL Server database through ADO.NET, and offers two
' overloads of Insert. The Function leaves fldSaleID out of the statement, lets the database
' generate it, and reads it back on the same connection. The Sub writes a fldSaleID that the
' caller supplies. Both overloads open a private connection from g_strConnectionString and bind
' every value as a typed parameter, sending DBNull for a Nothing string or an empty Nullable. On a
' thread abort they log and rethrow; any other failure is logged through TraceObject and rethrown
' wrapped in an ApplicationException. The public constants record each column's name and
' SqlDbType, and the type constants match the SqlDbType each Insert gives that column's parameter.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Threading

Partial Public NotInheritable Class clsDbSales
	''' <summary>
	''' Table field name constants.
	''' </summary>
	Public Const FieldNamefldSaleID As String = "fldSaleID"
	''' <summary>
	''' Insert writes its column names as literals in its SQL text, so renaming a column means
	''' changing both the matching constant here and the bracketed name and @ placeholder in each
	''' overload.
	''' </summary>
	Public Const FieldNamefldSaleDateTime As String = "fldSaleDateTime"
	Public Const FieldNamefldOperatorCode As String = "fldOperatorCode"
	Public Const FieldNamefldCustomerID As String = "fldCustomerID"
	Public Const FieldNamefldSaleMoneyReceived As String = "fldSaleMoneyReceived"
	''' <summary>
	''' The spelling of this name is the column name used verbatim in both INSERT statements and
	''' parameter names, so it must stay exactly as written for the SQL to bind.
	''' </summary>
	Public Const FieldNamefldDiscountResonID As String = "fldDiscountResonID"
	Public Const FieldNamefldDiscountTypeID As String = "fldDiscountTypeID"
	Public Const FieldNamefldSaleDiscount As String = "fldSaleDiscount"
	Public Const FieldNamefldSaleInvoiceNumber As String = "fldSaleInvoiceNumber"
	Public Const FieldNamefldSaleMarkDown As String = "fldSaleMarkDown"
	Public Const FieldNamefldSaleComputerName As String = "fldSaleComputerName"
	Public Const FieldNamefldSalesShiftID As String = "fldSalesShiftID"
	Public Const FieldNamefldSaleGrandTotalEx As String = "fldSaleGrandTotalEx"
	Public Const FieldNamefldSaleHoldComment As String = "fldSaleHoldComment"
	Public Const FieldNamefldSaledHold As String = "fldSaledHold"
	Public Const FieldNamefldSalePostcode As String = "fldSalePostcode"
	Public Const FieldNamefldSaleComplete As String = "fldSaleComplete"
	Public Const FieldNamefldSaleInTender As String = "fldSaleInTender"
	Public Const FieldNamefldSaleTaxTotal As String = "fldSaleTaxTotal"
	Public Const FieldNamefldSaleExported As String = "fldSaleExported"
	''' <summary>
	''' From here on the names drop the fld prefix; the strings are still the exact column names,
	''' and both INSERT statements list these columns after fldSaleExported.
	''' </summary>
	Public Const FieldNameSaleNotes As String = "SaleNotes"
	Public Const FieldNameSaleInTenderTimestampUtc As String = "SaleInTenderTimestampUtc"
	Public Const FieldNameTableID As String = "TableID"
	Public Const FieldNameLoyaltyCardID As String = "LoyaltyCardID"
	Public Const FieldNameLastExportError As String = "LastExportError"
	Public Const FieldNameSmsOrderID As String = "SmsOrderID"

	''' <summary>
	''' Table field type constants.
	''' </summary>
	Public Const FieldTypefldSaleID As SqlDbType = SqlDbType.BigInt
	''' <summary>
	''' SQL Server's DateTime has a narrower range and coarser precision than DateTime2, so values
	''' in this column lose fractional-second detail that SaleInTenderTimestampUtc keeps.
	''' </summary>
	Public Const FieldTypefldSaleDateTime As SqlDbType = SqlDbType.DateTime
	Public Const FieldTypefldOperatorCode As SqlDbType = SqlDbType.SmallInt
	Public Const FieldTypefldCustomerID As SqlDbType = SqlDbType.BigInt
	''' <summary>
	''' Money is a fixed-point SQL type with four decimal places, so a Decimal with more digits
	''' after the point is rounded when it is stored.
	''' </summary>
	Public Const FieldTypefldSaleMoneyReceived As SqlDbType = SqlDbType.Money
	Public Const FieldTypefldDiscountResonID As SqlDbType = SqlDbType.BigInt
	Public Const FieldTypefldDiscountTypeID As SqlDbType = SqlDbType.BigInt
	Public Const FieldTypefldSaleDiscount As SqlDbType = SqlDbType.Money
	''' <summary>
	''' VarChar is non-Unicode text, so characters outside the column's code page may not survive
	''' storage, unlike the NVarChar LastExportError column.
	''' </summary>
	Public Const FieldTypefldSaleInvoiceNumber As SqlDbType = SqlDbType.VarChar
	Public Const FieldTypefldSaleMarkDown As SqlDbType = SqlDbType.Money
	Public Const FieldTypefldSaleComputerName As SqlDbType = SqlDbType.VarChar
	Public Const FieldTypefldSalesShiftID As SqlDbType = SqlDbType.BigInt
	Public Const FieldTypefldSaleGrandTotalEx As SqlDbType = SqlDbType.Money
	Public Const FieldTypefldSaleHoldComment As SqlDbType = SqlDbType.VarChar
	''' <summary>
	''' Bit columns take the Boolean parameters below, with True stored as 1 and False as 0.
	''' </summary>
	Public Const FieldTypefldSaledHold As SqlDbType = SqlDbType.Bit
	Public Const FieldTypefldSalePostcode As SqlDbType = SqlDbType.VarChar
	Public Const FieldTypefldSaleComplete As SqlDbType = SqlDbType.Bit
	''' <summary>
	''' This value is text, not a Bit like the other flags here, and Insert passes it through as a
	''' String.
	''' </summary>
	Public Const FieldTypefldSaleInTender As SqlDbType = SqlDbType.VarChar
	Public Const FieldTypefldSaleTaxTotal As SqlDbType = SqlDbType.Money
	Public Const FieldTypefldSaleExported As SqlDbType = SqlDbType.Bit
	Public Const FieldTypeSaleNotes As SqlDbType = SqlDbType.VarChar
	''' <summary>
	''' DateTime2 gives this column the wider range and finer precision that DateTime lacks.
	''' </summary>
	Public Const FieldTypeSaleInTenderTimestampUtc As SqlDbType = SqlDbType.DateTime2
	''' <summary>
	''' UniqueIdentifier columns receive .NET Guid values directly from the Nullable(Of Guid)
	''' parameters.
	''' </summary>
	Public Const FieldTypeTableID As SqlDbType = SqlDbType.UniqueIdentifier
	Public Const FieldTypeLoyaltyCardID As SqlDbType = SqlDbType.UniqueIdentifier
	''' <summary>
	''' NVarChar keeps Unicode text, so any characters in an error message are stored without
	''' code-page loss.
	''' </summary>
	Public Const FieldTypeLastExportError As SqlDbType = SqlDbType.NVarChar
	''' <summary>
	''' Int is 32-bit, unlike the BigInt ID columns above, which matches the Nullable(Of Integer)
	''' parameter.
	''' </summary>
	Public Const FieldTypeSmsOrderID As SqlDbType = SqlDbType.Int


	''' <summary>
	''' Insert record in Sales table. Uses auto increment field.
	''' </summary>
	''' <param name="dtfldSaleDateTime">New fldSaleDateTime value. Cannot be null.</param>
	''' <param name="shtfldOperatorCode">New fldOperatorCode value. Can be null.</param>
	''' <param name="lngfldCustomerID">New fldCustomerID value. Cannot be null.</param>
	''' <param name="decfldSaleMoneyReceived">New fldSaleMoneyReceived value. Cannot be null.</param>
	''' <param name="lngfldDiscountResonID">New fldDiscountResonID value. Can be null.</param>
	''' <param name="lngfldDiscountTypeID">New fldDiscountTypeID value. Can be null.</param>
	''' <param name="decfldSaleDiscount">New fldSaleDiscount value. Can be null.</param>
	''' <param name="strfldSaleInvoiceNumber">New fldSaleInvoiceNumber value. Can be null.</param>
	''' <param name="decfldSaleMarkDown">New fldSaleMarkDown value. Can be null.</param>
	''' <param name="strfldSaleComputerName">New fldSaleComputerName value. Can be null.</param>
	''' <param name="lngfldSalesShiftID">New fldSalesShiftID value. Can be null.</param>
	''' <param name="decfldSaleGrandTotalEx">New fldSaleGrandTotalEx value. Can be null.</param>
	''' <param name="strfldSaleHoldComment">New fldSaleHoldComment value. Can be null.</param>
	''' <param name="blnfldSaledHold">New fldSaledHold value. Can be null.</param>
	''' <param name="strfldSalePostcode">New fldSalePostcode value. Can be null.</param>
	''' <param name="blnfldSaleComplete">New fldSaleComplete value. Can be null.</param>
	''' <param name="strfldSaleInTender">New fldSaleInTender value. Can be null.</param>
	''' <param name="decfldSaleTaxTotal">New fldSaleTaxTotal value. Can be null.</param>
	''' <param name="blnfldSaleExported">New fldSaleExported value. Can be null.</param>
	''' <returns>Auto increment field fldSaleID value.</returns>
	Friend Shared Function Insert( _
											ByVal dtfldSaleDateTime As DateTime, _
											ByVal shtfldOperatorCode As Nullable(Of Short), _
											ByVal lngfldCustomerID As Long, _
											ByVal decfldSaleMoneyReceived As Decimal, _
											ByVal lngfldDiscountResonID As Nullable(Of Long), _
											ByVal lngfldDiscountTypeID As Nullable(Of Long), _
											ByVal decfldSaleDiscount As Nullable(Of Decimal), _
											ByVal strfldSaleInvoiceNumber As String, _
											ByVal decfldSaleMarkDown As Nullable(Of Decimal), _
											ByVal strfldSaleComputerName As String, _
											ByVal lngfldSalesShiftID As Nullable(Of Long), _
											ByVal decfldSaleGrandTotalEx As Nullable(Of Decimal), _
											ByVal strfldSaleHoldComment As String, _
											ByVal blnfldSaledHold As Nullable(Of Boolean), _
											ByVal strfldSalePostcode As String, _
											ByVal blnfldSaleComplete As Nullable(Of Boolean), _
											ByVal strfldSaleInTender As String, _
											ByVal decfldSaleTaxTotal As Nullable(Of Decimal), _
											ByVal blnfldSaleExported As Nullable(Of Boolean), _
											ByVal strSaleNotes As String, _
											ByVal dtSaleInTenderTimestampUtc As Nullable(Of DateTime), _
											ByVal guidTableID As Nullable(Of Guid), _
											ByVal guidLoyaltyCardID As Nullable(Of Guid), _
											ByVal strLastExportError As String, _
											ByVal intSmsOrderID As Nullable(Of Integer) _
										) As Long
		' objTrace spans the whole call; both catch blocks hand it the exception before
		' rethrowing, and it is disposed when the Using ends, after the return value has been
		' evaluated.
		Using objTrace As New TraceObject
			Dim strSQL As String

			' Starts at 0 and is set only after the identity query succeeds; every failure path
			' throws, so 0 is never returned in place of a failed insert.
			Dim lngReturnValue As Long
			' fldSaleID is left out so the database assigns it. The column list and the VALUES
			' list must stay in the same order, and each @ name must match a parameter added
			' below, or the statement fails or stores values in the wrong columns.
			strSQL = "INSERT INTO [Sales] " & _
							"([fldSaleDateTime], " & _
							"[fldOperatorCode], " & _
							"[fldCustomerID], " & _
							"[fldSaleMoneyReceived], " & _
							"[fldDiscountResonID], " & _
							"[fldDiscountTypeID], " & _
							"[fldSaleDiscount], " & _
							"[fldSaleInvoiceNumber], " & _
							"[fldSaleMarkDown], " & _
							"[fldSaleComputerName], " & _
							"[fldSalesShiftID], " & _
							"[fldSaleGrandTotalEx], " & _
							"[fldSaleHoldComment], " & _
							"[fldSaledHold], " & _
							"[fldSalePostcode], " & _
							"[fldSaleComplete], " & _
							"[fldSaleInTender], " & _
							"[fldSaleTaxTotal], " & _
							"[fldSaleExported], " & _
							"[SaleNotes], " & _
							"[SaleInTenderTimestampUtc], " & _
							"[TableID], " & _
							"[LoyaltyCardID], " & _
							"[LastExportError], " & _
							"[SmsOrderID]) " & _
						"VALUES (@fldSaleDateTime, " & _
								"@fldOperatorCode, " & _
								"@fldCustomerID, " & _
								"@fldSaleMoneyReceived, " & _
								"@fldDiscountResonID, " & _
								"@fldDiscountTypeID, " & _
								"@fldSaleDiscount, " & _
								"@fldSaleInvoiceNumber, " & _
								"@fldSaleMarkDown, " & _
								"@fldSaleComputerName, " & _
								"@fldSalesShiftID, " & _
								"@fldSaleGrandTotalEx, " & _
								"@fldSaleHoldComment, " & _
								"@fldSaledHold, " & _
								"@fldSalePostcode, " & _
								"@fldSaleComplete, " & _
								"@fldSaleInTender, " & _
								"@fldSaleTaxTotal, " & _
								"@fldSaleExported, " & _
								"@SaleNotes, " & _
								"@SaleInTenderTimestampUtc, " & _
								"@TableID, " & _
								"@LoyaltyCardID, " & _
								"@LastExportError, " & _
								"@SmsOrderID)"

			' Everything that touches the database sits inside this Try, so connection, insert and
			' identity errors all reach the same handlers.
			Try
				' A new connection is opened for each call, and the Using closes it even when an
				' exception leaves the block early.
				Using conPOS As New SqlConnection(g_strConnectionString)
					conPOS.Open()

					' Values are bound as typed parameters rather than concatenated into strSQL,
					' so quotes in text such as a hold comment or postcode reach the table as
					' ordinary characters.
					Using cmdInsert As New SqlCommand(strSQL, conPOS)
						'default timeout 60s
						cmdInsert.CommandTimeout = 60

						' The date is not nullable and is always sent; DateTime.MinValue, the
						' default of an unset Date, lies outside SQL Server's DateTime range and
						' makes the insert fail.
						cmdInsert.Parameters.Add("@fldSaleDateTime", SqlDbType.DateTime).Value = dtfldSaleDateTime
						' Each optional value still needs a parameter in both branches, because
						' strSQL names every placeholder; Nothing becomes DBNull.Value and so
						' NULL. For example, an empty shtfldOperatorCode stores NULL, and a value
						' of 7 stores 7.
						If shtfldOperatorCode.HasValue = False Then
							cmdInsert.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = DBNull.Value
						Else
							' Assigning a Nullable that has a value boxes the underlying Short, so
							' the parameter receives a plain number.
							cmdInsert.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = shtfldOperatorCode
						End If
						' The customer ID is not nullable here, so a caller with no customer
						' cannot store NULL; a 0 passed in is stored as 0.
						cmdInsert.Parameters.Add("@fldCustomerID", SqlDbType.BigInt).Value = lngfldCustomerID
						' The amount received is always sent and goes through the four-decimal
						' Money rounding, so 12.34567 is stored as 12.3457.
						cmdInsert.Parameters.Add("@fldSaleMoneyReceived", SqlDbType.Money).Value = decfldSaleMoneyReceived
						' The same HasValue test repeats for each Nullable parameter; only an
						' empty Nullable produces NULL, and a value of 0 is stored as 0.
						If lngfldDiscountResonID.HasValue = False Then
							cmdInsert.Parameters.Add("@fldDiscountResonID", SqlDbType.BigInt).Value = DBNull.Value
						Else
							cmdInsert.Parameters.Add("@fldDiscountResonID", SqlDbType.BigInt).Value = lngfldDiscountResonID
						End If
						If lngfldDiscountTypeID.HasValue = False Then
							cmdInsert.Parameters.Add("@fldDiscountTypeID", SqlDbType.BigInt).Value = DBNull.Value
						Else
							cmdInsert.Parameters.Add("@fldDiscountTypeID", SqlDbType.BigInt).Value = lngfldDiscountTypeID
						End If
						If decfldSaleDiscount.HasValue = False Then
							cmdInsert.Parameters.Add("@fldSaleDiscount", SqlDbType.Money).Value = DBNull.Value
						Else
							cmdInsert.Parameters.Add("@fldSaleDiscount", SqlDbType.Money).Value = decfldSaleDiscount
						End If
						' String parameters test for Nothing only, so an empty string "" is stored
						' as an empty string, not NULL. No trimming or length check happens here,
						' and an overlong value is left to the database to reject.
						If strfldSaleInvoiceNumber Is Nothing Then
							cmdInsert.Parameters.Add("@fldSaleInvoiceNumber", SqlDbType.VarChar).Value = DBNull.Value
						Else
							cmdInsert.Parameters.Add("@fldSaleInvoiceNumber", SqlDbType.VarChar).Value = strfldSaleInvoiceNumber
						End If
						If decfldSaleMarkDown.HasValue = False Then
							cmdInsert.Parameters.Add("@fldSaleMarkDown", SqlDbType.Money).Value = DBNull.Value
						Else
							cmdInsert.Parameters.Add("@fldSaleMarkDown", SqlDbType.Money).Value = decfldSaleMarkDown
						End If
						' The computer name is stored exactly as the caller passes it; nothing
						' here reads the machine name itself.
						If strfldSaleComputerName Is Nothing Then
							cmdInsert.Parameters.Add("@fldSaleComputerName", SqlDbType.VarChar).Value = DBNull.Value
						Else
							cmdInsert.Parameters.Add("@fldSaleComputerName", SqlDbType.VarChar).Value = strfldSaleComputerName
						End If
						' The shift ID is optional, so a sale can be inserted with a NULL
						' fldSalesShiftID.
						If lngfldSalesShiftID.HasValue = False Then
							cmdInsert.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = DBNull.Value
						Else
							cmdInsert.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = lngfldSalesShiftID
						End If
						' Totals arrive already computed by the caller; this method does no
						' arithmetic on discount, mark-down, tax or grand total.
						If decfldSaleGrandTotalEx.HasValue = False Then
							cmdInsert.Parameters.Add("@fldSaleGrandTotalEx", SqlDbType.Money).Value = DBNull.Value
						Else
							cmdInsert.Parameters.Add("@fldSaleGrandTotalEx", SqlDbType.Money).Value = decfldSaleGrandTotalEx
						End If
						If strfldSaleHoldComment Is Nothing Then
							cmdInsert.Parameters.Add("@fldSaleHoldComment", SqlDbType.VarChar).Value = DBNull.Value
						Else
							cmdInsert.Parameters.Add("@fldSaleHoldComment", SqlDbType.VarChar).Value = strfldSaleHoldComment
						End If
						' For a Nullable(Of Boolean), True stores 1, False stores 0, and no value
						' stores NULL, giving the column three distinct states.
						If blnfldSaledHold.HasValue = False Then
							cmdInsert.Parameters.Add("@fldSaledHold", SqlDbType.Bit).Value = DBNull.Value
						Else
							cmdInsert.Parameters.Add("@fldSaledHold", SqlDbType.Bit).Value = blnfldSaledHold
						End If
						If strfldSalePostcode Is Nothing Then
							cmdInsert.Parameters.Add("@fldSalePostcode", SqlDbType.VarChar).Value = DBNull.Value
						Else
							cmdInsert.Parameters.Add("@fldSalePostcode", SqlDbType.VarChar).Value = strfldSalePostcode
						End If
						If blnfldSaleComplete.HasValue = False Then
							cmdInsert.Parameters.Add("@fldSaleComplete", SqlDbType.Bit).Value = DBNull.Value
						Else
							cmdInsert.Parameters.Add("@fldSaleComplete", SqlDbType.Bit).Value = blnfldSaleComplete
						End If
						' Although the name reads like a flag, this value is bound as VarChar
						' text, matching FieldTypefldSaleInTender.
						If strfldSaleInTender Is Nothing Then
							cmdInsert.Parameters.Add("@fldSaleInTender", SqlDbType.VarChar).Value = DBNull.Value
						Else
							cmdInsert.Parameters.Add("@fldSaleInTender", SqlDbType.VarChar).Value = strfldSaleInTender
						End If
						If decfldSaleTaxTotal.HasValue = False Then
							cmdInsert.Parameters.Add("@fldSaleTaxTotal", SqlDbType.Money).Value = DBNull.Value
						Else
							cmdInsert.Parameters.Add("@fldSaleTaxTotal", SqlDbType.Money).Value = decfldSaleTaxTotal
						End If
						' The exported flag and LastExportError further down are written as
						' supplied, so a new row can be inserted already marked exported or
						' carrying an error text.
						If blnfldSaleExported.HasValue = False Then
							cmdInsert.Parameters.Add("@fldSaleExported", SqlDbType.Bit).Value = DBNull.Value
						Else
							cmdInsert.Parameters.Add("@fldSaleExported", SqlDbType.Bit).Value = blnfldSaleExported
						End If
						If strSaleNotes Is Nothing Then
							cmdInsert.Parameters.Add("@SaleNotes", SqlDbType.VarChar).Value = DBNull.Value
						Else
							cmdInsert.Parameters.Add("@SaleNotes", SqlDbType.VarChar).Value = strSaleNotes
						End If
						' The DateTime is stored as passed, whatever its Kind; no conversion to
						' UTC happens in this method.
						If dtSaleInTenderTimestampUtc.HasValue = False Then
							cmdInsert.Parameters.Add("@SaleInTenderTimestampUtc", SqlDbType.DateTime2).Value = DBNull.Value
						Else
							cmdInsert.Parameters.Add("@SaleInTenderTimestampUtc", SqlDbType.DateTime2).Value = dtSaleInTenderTimestampUtc
						End If
						' Guid parameters follow the same HasValue rule, so an empty Nullable(Of
						' Guid) stores NULL rather than Guid.Empty.
						If guidTableID.HasValue = False Then
							cmdInsert.Parameters.Add("@TableID", SqlDbType.UniqueIdentifier).Value = DBNull.Value
						Else
							cmdInsert.Parameters.Add("@TableID", SqlDbType.UniqueIdentifier).Value = guidTableID
						End If
						If guidLoyaltyCardID.HasValue = False Then
							cmdInsert.Parameters.Add("@LoyaltyCardID", SqlDbType.UniqueIdentifier).Value = DBNull.Value
						Else
							cmdInsert.Parameters.Add("@LoyaltyCardID", SqlDbType.UniqueIdentifier).Value = guidLoyaltyCardID
						End If
						' This is the only NVarChar parameter, so a non-Unicode VarChar binding
						' here would alter Unicode characters in the message.
						If strLastExportError Is Nothing Then
							cmdInsert.Parameters.Add("@LastExportError", SqlDbType.NVarChar).Value = DBNull.Value
						Else
							cmdInsert.Parameters.Add("@LastExportError", SqlDbType.NVarChar).Value = strLastExportError
						End If
						' The SMS order ID is 32-bit, so its parameter type is Int rather than
						' BigInt.
						If intSmsOrderID.HasValue = False Then
							cmdInsert.Parameters.Add("@SmsOrderID", SqlDbType.Int).Value = DBNull.Value
						Else
							cmdInsert.Parameters.Add("@SmsOrderID", SqlDbType.Int).Value = intSmsOrderID
						End If

						'execute query
						cmdInsert.ExecuteNonQuery()
					End Using

					'get auto incremented value
					Using cmdAutoValue As New SqlCommand("SELECT @@Identity", conPOS)
						'default timeout 60s
						cmdAutoValue.CommandTimeout = 60

						' @@Identity holds the last identity value generated in this session, so
						' it must run on the same open connection as the insert. It comes back as
						' a SQL numeric, which CLng converts. If no identity was generated it is
						' NULL, CLng cannot convert DBNull, and the resulting exception reaches
						' the general handler below.
						lngReturnValue = CLng(cmdAutoValue.ExecuteScalar())
					End Using

					' The explicit Close runs only on success; when an exception is thrown, the
					' enclosing Using closes the connection instead.
					conPOS.Close()
				End Using
			Catch e As ThreadAbortException
				' This handler must come before the general Exception handler; otherwise a thread
				' abort would be wrapped as an ApplicationException instead of propagating
				' unchanged.
				objTrace.Exception(e)
				' A bare Throw rethrows the original abort with its stack trace intact.
				Throw
			Catch e As Exception
				' Any other failure is logged first, so the trace records the original exception
				' before it is wrapped.
				objTrace.Exception(e)

				' The wrapper keeps the original as InnerException and prefixes its message; a
				' timeout, for example, surfaces as "clsDbSales.Insert: Error inserting record to
				' table "Sales": " followed by the SqlException text.
				Throw New ApplicationException("clsDbSales.Insert: Error inserting record to table ""Sales"": " & e.Message, e)
			End Try
			' Reached only when both commands succeeded, so the value is the generated fldSaleID
			' of the row just inserted.
			Return lngReturnValue
		End Using
	End Function

	''' <summary>
	''' Insert record in Sales table.
	''' </summary>
	''' <param name="lngfldSaleID">New fldSaleID value. Cannot be null.</param>
	''' <param name="dtfldSaleDateTime">New fldSaleDateTime value. Cannot be null.</param>
	''' <param name="shtfldOperatorCode">New fldOperatorCode value. Can be null.</param>
	''' <param name="lngfldCustomerID">New fldCustomerID value. Cannot be null.</param>
	''' <param name="decfldSaleMoneyReceived">New fldSaleMoneyReceived value. Cannot be null.</param>
	''' <param name="lngfldDiscountResonID">New fldDiscountResonID value. Can be null.</param>
	''' <param name="lngfldDiscountTypeID">New fldDiscountTypeID value. Can be null.</param>
	''' <param name="decfldSaleDiscount">New fldSaleDiscount value. Can be null.</param>
	''' <param name="strfldSaleInvoiceNumber">New fldSaleInvoiceNumber value. Can be null.</param>
	''' <param name="decfldSaleMarkDown">New fldSaleMarkDown value. Can be null.</param>
	''' <param name="strfldSaleComputerName">New fldSaleComputerName value. Can be null.</param>
	''' <param name="lngfldSalesShiftID">New fldSalesShiftID value. Can be null.</param>
	''' <param name="decfldSaleGrandTotalEx">New fldSaleGrandTotalEx value. Can be null.</param>
	''' <param name="strfldSaleHoldComment">New fldSaleHoldComment value. Can be null.</param>
	''' <param name="blnfldSaledHold">New fldSaledHold value. Can be null.</param>
	''' <param name="strfldSalePostcode">New fldSalePostcode value. Can be null.</param>
	''' <param name="blnfldSaleComplete">New fldSaleComplete value. Can be null.</param>
	''' <param name="strfldSaleInTender">New fldSaleInTender value. Can be null.</param>
	''' <param name="decfldSaleTaxTotal">New fldSaleTaxTotal value. Can be null.</param>
	''' <param name="blnfldSaleExported">New fldSaleExported value. Can be null.</param>
	Friend Shared Sub Insert( _
											ByVal lngfldSaleID As Long, _
											ByVal dtfldSaleDateTime As DateTime, _
											ByVal shtfldOperatorCode As Nullable(Of Short), _
											ByVal lngfldCustomerID As Long, _
											ByVal decfldSaleMoneyReceived As Decimal, _
											ByVal lngfldDiscountResonID As Nullable(Of Long), _
											ByVal lngfldDiscountTypeID As Nullable(Of Long), _
											ByVal decfldSaleDiscount As Nullable(Of Decimal), _
											ByVal strfldSaleInvoiceNumber As String, _
											ByVal decfldSaleMarkDown As Nullable(Of Decimal), _
											ByVal strfldSaleComputerName As String, _
											ByVal lngfldSalesShiftID As Nullable(Of Long), _
											ByVal decfldSaleGrandTotalEx As Nullable(Of Decimal), _
											ByVal strfldSaleHoldComment As String, _
											ByVal blnfldSaledHold As Nullable(Of Boolean), _
											ByVal strfldSalePostcode As String, _
											ByVal blnfldSaleComplete As Nullable(Of Boolean), _
											ByVal strfldSaleInTender As String, _
											ByVal decfldSaleTaxTotal As Nullable(Of Decimal), _
											ByVal blnfldSaleExported As Nullable(Of Boolean), _
											ByVal strSaleNotes As String, _
											ByVal dtSaleInTenderTimestampUtc As Nullable(Of DateTime), _
											ByVal guidTableID As Nullable(Of Guid), _
											ByVal guidLoyaltyCardID As Nullable(Of Guid), _
											ByVal strLastExportError As String, _
											ByVal intSmsOrderID As Nullable(Of Integer) _
										)
		' Same tracing scope as the identity-returning overload, covering the whole insert and
		' both exception handlers.
		Using objTrace As New TraceObject
			' This overload needs no return variable because the caller already knows the row's
			' key.
			Dim strSQL As String

			' Unlike the Function overload, the statement lists fldSaleID with the other 25
			' columns. If fldSaleID is an identity column, SQL Server accepts an explicit value
			' only while IDENTITY_INSERT is on for the table.
			strSQL = "INSERT INTO [Sales] " & _
							"([fldSaleID], " & _
							"[fldSaleDateTime], " & _
							"[fldOperatorCode], " & _
							"[fldCustomerID], " & _
							"[fldSaleMoneyReceived], " & _
							"[fldDiscountResonID], " & _
							"[fldDiscountTypeID], " & _
							"[fldSaleDiscount], " & _
							"[fldSaleInvoiceNumber], " & _
							"[fldSaleMarkDown], " & _
							"[fldSaleComputerName], " & _
							"[fldSalesShiftID], " & _
							"[fldSaleGrandTotalEx], " & _
							"[fldSaleHoldComment], " & _
							"[fldSaledHold], " & _
							"[fldSalePostcode], " & _
							"[fldSaleComplete], " & _
							"[fldSaleInTender], " & _
							"[fldSaleTaxTotal], " & _
							"[fldSaleExported], " & _
							"[SaleNotes], " & _
							"[SaleInTenderTimestampUtc], " & _
							"[TableID], " & _
							"[LoyaltyCardID], " & _
							"[LastExportError], " & _
							"[SmsOrderID]) " & _
						"VALUES (@fldSaleID, " & _
								"@fldSaleDateTime, " & _
								"@fldOperatorCode, " & _
								"@fldCustomerID, " & _
								"@fldSaleMoneyReceived, " & _
								"@fldDiscountResonID, " & _
								"@fldDiscountTypeID, " & _
								"@fldSaleDiscount, " & _
								"@fldSaleInvoiceNumber, " & _
								"@fldSaleMarkDown, " & _
								"@fldSaleComputerName, " & _
								"@fldSalesShiftID, " & _
								"@fldSaleGrandTotalEx, " & _
								"@fldSaleHoldComment, " & _
								"@fldSaledHold, " & _
								"@fldSalePostcode, " & _
								"@fldSaleComplete, " & _
								"@fldSaleInTender, " & _
								"@fldSaleTaxTotal, " & _
								"@fldSaleExported, " & _
								"@SaleNotes, " & _
								"@SaleInTenderTimestampUtc, " & _
								"@TableID, " & _
								"@LoyaltyCardID, " & _
								"@LastExportError, " & _
								"@SmsOrderID)"

			' Same error boundary as the other overload: connection and insert failures both go to
			' the handlers below.
			Try
				' A separate connection per call; the Using disposes it whether the insert
				' succeeds or throws.
				Using conPOS As New SqlConnection(g_strConnectionString)
					' The connection must be open before ExecuteNonQuery; opening it here, outside
					' the command Using, keeps it available for the whole block.
					conPOS.Open()

					' The command is bound to conPOS and disposed at the end of its own Using,
					' before the connection is closed.
					Using cmdInsert As New SqlCommand(strSQL, conPOS)
						'default timeout 60s
						cmdInsert.CommandTimeout = 60

						' The caller's key is always sent and is never NULL; whether a duplicate
						' key fails depends on constraints defined in the database, not on this
						' code.
						cmdInsert.Parameters.Add("@fldSaleID", SqlDbType.BigInt).Value = lngfldSaleID
						' As in the other overload, the non-nullable date must fall inside SQL
						' Server's DateTime range or the insert fails.
						cmdInsert.Parameters.Add("@fldSaleDateTime", SqlDbType.DateTime).Value = dtfldSaleDateTime
						' The parameter binding from here on matches the Function overload line
						' for line, so any change to a column's type or nullability has to be made
						' in both places.
						If shtfldOperatorCode.HasValue = False Then
							cmdInsert.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = DBNull.Value
						Else
							cmdInsert.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = shtfldOperatorCode
						End If
						cmdInsert.Parameters.Add("@fldCustomerID", SqlDbType.BigInt).Value = lngfldCustomerID
						cmdInsert.Parameters.Add("@fldSaleMoneyReceived", SqlDbType.Money).Value = decfldSaleMoneyReceived
						If lngfldDiscountResonID.HasValue = False Then
							cmdInsert.Parameters.Add("@fldDiscountResonID", SqlDbType.BigInt).Value = DBNull.Value
						Else
							cmdInsert.Parameters.Add("@fldDiscountResonID", SqlDbType.BigInt).Value = lngfldDiscountResonID
						End If
						If lngfldDiscountTypeID.HasValue = False Then
							cmdInsert.Parameters.Add("@fldDiscountTypeID", SqlDbType.BigInt).Value = DBNull.Value
						Else
							cmdInsert.Parameters.Add("@fldDiscountTypeID", SqlDbType.BigInt).Value = lngfldDiscountTypeID
						End If
						If decfldSaleDiscount.HasValue = False Then
							cmdInsert.Parameters.Add("@fldSaleDiscount", SqlDbType.Money).Value = DBNull.Value
						Else
							cmdInsert.Parameters.Add("@fldSaleDiscount", SqlDbType.Money).Value = decfldSaleDiscount
						End If
						' Only Nothing becomes NULL; an empty invoice number string is stored as
						' "".
						If strfldSaleInvoiceNumber Is Nothing Then
							cmdInsert.Parameters.Add("@fldSaleInvoiceNumber", SqlDbType.VarChar).Value = DBNull.Value
						Else
							cmdInsert.Parameters.Add("@fldSaleInvoiceNumber", SqlDbType.VarChar).Value = strfldSaleInvoiceNumber
						End If
						If decfldSaleMarkDown.HasValue = False Then
							cmdInsert.Parameters.Add("@fldSaleMarkDown", SqlDbType.Money).Value = DBNull.Value
						Else
							cmdInsert.Parameters.Add("@fldSaleMarkDown", SqlDbType.Money).Value = decfldSaleMarkDown
						End If
						If strfldSaleComputerName Is Nothing Then
							cmdInsert.Parameters.Add("@fldSaleComputerName", SqlDbType.VarChar).Value = DBNull.Value
						Else
							cmdInsert.Parameters.Add("@fldSaleComputerName", SqlDbType.VarChar).Value = strfldSaleComputerName
						End If
						If lngfldSalesShiftID.HasValue = False Then
							cmdInsert.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = DBNull.Value
						Else
							cmdInsert.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = lngfldSalesShiftID
						End If
						If decfldSaleGrandTotalEx.HasValue = False Then
							cmdInsert.Parameters.Add("@fldSaleGrandTotalEx", SqlDbType.Money).Value = DBNull.Value
						Else
							cmdInsert.Parameters.Add("@fldSaleGrandTotalEx", SqlDbType.Money).Value = decfldSaleGrandTotalEx
						End If
						If strfldSaleHoldComment Is Nothing Then
							cmdInsert.Parameters.Add("@fldSaleHoldComment", SqlDbType.VarChar).Value = DBNull.Value
						Else
							cmdInsert.Parameters.Add("@fldSaleHoldComment", SqlDbType.VarChar).Value = strfldSaleHoldComment
						End If
						' Nothing stores NULL, True stores 1 and False stores 0, the same
						' three-state rule as the other overload.
						If blnfldSaledHold.HasValue = False Then
							cmdInsert.Parameters.Add("@fldSaledHold", SqlDbType.Bit).Value = DBNull.Value
						Else
							cmdInsert.Parameters.Add("@fldSaledHold", SqlDbType.Bit).Value = blnfldSaledHold
						End If
						If strfldSalePostcode Is Nothing Then
							cmdInsert.Parameters.Add("@fldSalePostcode", SqlDbType.VarChar).Value = DBNull.Value
						Else
							cmdInsert.Parameters.Add("@fldSalePostcode", SqlDbType.VarChar).Value = strfldSalePostcode
						End If
						If blnfldSaleComplete.HasValue = False Then
							cmdInsert.Parameters.Add("@fldSaleComplete", SqlDbType.Bit).Value = DBNull.Value
						Else
							cmdInsert.Parameters.Add("@fldSaleComplete", SqlDbType.Bit).Value = blnfldSaleComplete
						End If
						If strfldSaleInTender Is Nothing Then
							cmdInsert.Parameters.Add("@fldSaleInTender", SqlDbType.VarChar).Value = DBNull.Value
						Else
							cmdInsert.Parameters.Add("@fldSaleInTender", SqlDbType.VarChar).Value = strfldSaleInTender
						End If
						If decfldSaleTaxTotal.HasValue = False Then
							cmdInsert.Parameters.Add("@fldSaleTaxTotal", SqlDbType.Money).Value = DBNull.Value
						Else
							cmdInsert.Parameters.Add("@fldSaleTaxTotal", SqlDbType.Money).Value = decfldSaleTaxTotal
						End If
						If blnfldSaleExported.HasValue = False Then
							cmdInsert.Parameters.Add("@fldSaleExported", SqlDbType.Bit).Value = DBNull.Value
						Else
							cmdInsert.Parameters.Add("@fldSaleExported", SqlDbType.Bit).Value = blnfldSaleExported
						End If
						If strSaleNotes Is Nothing Then
							cmdInsert.Parameters.Add("@SaleNotes", SqlDbType.VarChar).Value = DBNull.Value
						Else
							cmdInsert.Parameters.Add("@SaleNotes", SqlDbType.VarChar).Value = strSaleNotes
						End If
						' The timestamp is stored without any time-zone conversion, so the caller
						' supplies a value already in the intended zone.
						If dtSaleInTenderTimestampUtc.HasValue = False Then
							cmdInsert.Parameters.Add("@SaleInTenderTimestampUtc", SqlDbType.DateTime2).Value = DBNull.Value
						Else
							cmdInsert.Parameters.Add("@SaleInTenderTimestampUtc", SqlDbType.DateTime2).Value = dtSaleInTenderTimestampUtc
						End If
						If guidTableID.HasValue = False Then
							cmdInsert.Parameters.Add("@TableID", SqlDbType.UniqueIdentifier).Value = DBNull.Value
						Else
							cmdInsert.Parameters.Add("@TableID", SqlDbType.UniqueIdentifier).Value = guidTableID
						End If
						If guidLoyaltyCardID.HasValue = False Then
							cmdInsert.Parameters.Add("@LoyaltyCardID", SqlDbType.UniqueIdentifier).Value = DBNull.Value
						Else
							cmdInsert.Parameters.Add("@LoyaltyCardID", SqlDbType.UniqueIdentifier).Value = guidLoyaltyCardID
						End If
						' Unicode error text is preserved through the NVarChar binding.
						If strLastExportError Is Nothing Then
							cmdInsert.Parameters.Add("@LastExportError", SqlDbType.NVarChar).Value = DBNull.Value
						Else
							cmdInsert.Parameters.Add("@LastExportError", SqlDbType.NVarChar).Value = strLastExportError
						End If
						' An empty Nullable(Of Integer) stores NULL, and a value of 0 stores 0.
						If intSmsOrderID.HasValue = False Then
							cmdInsert.Parameters.Add("@SmsOrderID", SqlDbType.Int).Value = DBNull.Value
						Else
							cmdInsert.Parameters.Add("@SmsOrderID", SqlDbType.Int).Value = intSmsOrderID
						End If

						'execute query
						cmdInsert.ExecuteNonQuery()
					End Using

					' Closes early on success; on failure the Using still releases the connection
					' before the handlers run.
					conPOS.Close()
				End Using
			Catch e As ThreadAbortException
				' Logged before rethrowing, so the trace records thread aborts as well as ordinary
				' failures.
				objTrace.Exception(e)
				' Rethrown unchanged so the abort keeps propagating, not wrapped.
				Throw
			Catch e As Exception
				' Other failures are recorded, then wrapped with the same message prefix the
				' Function overload uses, so callers cannot tell the two overloads apart from the
				' message text alone.
				objTrace.Exception(e)

				' The original exception is kept as InnerException, so the SqlException details
				' remain available to the caller.
				Throw New ApplicationException("clsDbSales.Insert: Error inserting record to table ""Sales"": " & e.Message, e)
			End Try
			' Reached only after a successful insert; every failure has already left the method
			' through a Throw.
			Return
		End Using
	End Sub
End Class
