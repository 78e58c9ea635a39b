' Builds typed SqlParameter objects for Product columns and loads Product rows into lookup
' dictionaries keyed by EAN barcode; it also decrements stock levels. Each Param function turns a
' missing value into SQL NULL. Each LikeParam function turns text into a "contains" pattern for
' LIKE. GetBarcodeToProductCodeDictionary and RemoveItemFromStockByProductCode run on a connection
' the caller has already opened. The weight, taxable and cost dictionary loaders open their own
' connection from g_strConnectionString. The stock update retries itself when SQL Server picks it
' as a deadlock victim.
Imports GalneVan.modHelpers

Partial Public NotInheritable Class clsDbPRODUCT

#Region "Parameters"

#End Region

#Region "Methods"


#Region "Parameters"

	''' <summary>
	''' parameter for fldPriceRetailPrice4
	''' </summary>
	Friend Shared Function ParamfldPriceRetailPrice4(decfldPriceRetailPrice4 As System.Nullable(Of Decimal)) As SqlClient.SqlParameter
		' Each call creates a fresh parameter. A SqlParameter can belong to only one command's
		' Parameters collection at a time, so every command needs its own call.
		Dim pm = New SqlClient.SqlParameter
		pm.ParameterName = "@fldPriceRetailPrice4"

		' The type is set explicitly rather than left to be inferred from Value, because a DBNull
		' value gives the provider nothing to infer a type from.
		pm.SqlDbType = SqlDbType.Money
		' A Nothing argument becomes DBNull.Value, not Nothing. ADO.NET treats a parameter whose
		' Value is Nothing as not supplied, rather than as SQL NULL.
		If decfldPriceRetailPrice4 Is Nothing Then
			pm.Value = DBNull.Value
		Else
			' Assigning the Nullable boxes its underlying Decimal, so Value holds a plain Decimal
			' such as 12.5, not a Nullable wrapper.
			pm.Value = decfldPriceRetailPrice4
		End If

		Return pm
	End Function

	''' <summary>
	''' parameter for fldPriceRetailPrice5
	''' </summary>
	Friend Shared Function ParamfldPriceRetailPrice5(decfldPriceRetailPrice5 As System.Nullable(Of Decimal)) As SqlClient.SqlParameter
		Dim pm = New SqlClient.SqlParameter
		pm.ParameterName = "@fldPriceRetailPrice5"

		pm.SqlDbType = SqlDbType.Money
		If decfldPriceRetailPrice5 Is Nothing Then
			pm.Value = DBNull.Value
		Else
			pm.Value = decfldPriceRetailPrice5
		End If

		Return pm
	End Function

	''' <summary>
	''' parameter for fldPriceRetailPrice6
	''' </summary>
	Friend Shared Function ParamfldPriceRetailPrice6(decfldPriceRetailPrice6 As System.Nullable(Of Decimal)) As SqlClient.SqlParameter
		Dim pm = New SqlClient.SqlParameter
		pm.ParameterName = "@fldPriceRetailPrice6"

		pm.SqlDbType = SqlDbType.Money
		If decfldPriceRetailPrice6 Is Nothing Then
			pm.Value = DBNull.Value
		Else
			pm.Value = decfldPriceRetailPrice6
		End If

		Return pm
	End Function

	''' <summary>
	''' parameter for fldProductRetailReadyDescription
	''' </summary>
	Friend Shared Function ParamfldProductRetailReadyDescription(strfldProductRetailReadyDescription As String) As SqlClient.SqlParameter
		Dim pm = New SqlClient.SqlParameter
		pm.ParameterName = "@fldProductRetailReadyDescription"

		' No Size is set, so the provider takes the length from the string at execution time.
		pm.SqlDbType = SqlDbType.VarChar
		If strfldProductRetailReadyDescription Is Nothing Then
			pm.Value = DBNull.Value
		Else
			pm.Value = strfldProductRetailReadyDescription
		End If

		Return pm
	End Function

	''' <summary>
	''' Like parameter for fldProductRetailReadyDescription
	''' </summary>
	Friend Shared Function LikeParamfldProductRetailReadyDescription(strfldProductRetailReadyDescription As String) As SqlClient.SqlParameter
		Dim pm = New SqlClient.SqlParameter
		' This shares its parameter name with ParamfldProductRetailReadyDescription. Only one of
		' the two can sit on a given command.
		pm.ParameterName = "@fldProductRetailReadyDescription"

		pm.SqlDbType = SqlDbType.VarChar
		' Wraps the text in % so it matches anywhere in the column. Each literal % becomes [%],
		' which LIKE reads as a plain percent sign, so "50%" becomes "%50[%]%". A Nothing argument
		' throws NullReferenceException at Replace, so callers must pass a string.
		pm.Value = "%" + strfldProductRetailReadyDescription.Replace("%", "[%]") + "%"

		Return pm
	End Function

	''' <summary>
	''' parameter for fldProductRetailReadyPackage
	''' </summary>
	Friend Shared Function ParamfldProductRetailReadyPackage(strfldProductRetailReadyPackage As String) As SqlClient.SqlParameter
		Dim pm = New SqlClient.SqlParameter
		pm.ParameterName = "@fldProductRetailReadyPackage"

		pm.SqlDbType = SqlDbType.VarChar
		If strfldProductRetailReadyPackage Is Nothing Then
			pm.Value = DBNull.Value
		Else
			pm.Value = strfldProductRetailReadyPackage
		End If

		Return pm
	End Function

	''' <summary>
	''' Like parameter for fldProductRetailReadyPackage
	''' </summary>
	Friend Shared Function LikeParamfldProductRetailReadyPackage(strfldProductRetailReadyPackage As String) As SqlClient.SqlParameter
		Dim pm = New SqlClient.SqlParameter
		pm.ParameterName = "@fldProductRetailReadyPackage"

		pm.SqlDbType = SqlDbType.VarChar
		' Same contains pattern as the description variant: "box" becomes "%box%", and "1%"
		' becomes "%1[%]%".
		pm.Value = "%" + strfldProductRetailReadyPackage.Replace("%", "[%]") + "%"

		Return pm
	End Function

	''' <summary>
	''' parameter for fldProductPickedTarget
	''' </summary>
	Friend Shared Function ParamfldProductPickedTarget(intfldProductPickedTarget As System.Nullable(Of Integer)) As SqlClient.SqlParameter
		Dim pm = New SqlClient.SqlParameter
		pm.ParameterName = "@fldProductPickedTarget"

		' An Integer with a value is sent as SQL int; a Nothing argument is sent as NULL.
		pm.SqlDbType = SqlDbType.Int
		If intfldProductPickedTarget Is Nothing Then
			pm.Value = DBNull.Value
		Else
			pm.Value = intfldProductPickedTarget
		End If

		Return pm
	End Function

	''' <summary>
	''' parameter for fldProductPickedTargetWeight
	''' </summary>
	Friend Shared Function ParamfldProductPickedTargetWeight(decfldProductPickedTargetWeight As System.Nullable(Of Decimal)) As SqlClient.SqlParameter
		Dim pm = New SqlClient.SqlParameter
		pm.ParameterName = "@fldProductPickedTargetWeight"

		' This is typed Money like the price parameters even though it holds a weight. SQL money
		' stores four decimal places.
		pm.SqlDbType = SqlDbType.Money
		If decfldProductPickedTargetWeight Is Nothing Then
			pm.Value = DBNull.Value
		Else
			pm.Value = decfldProductPickedTargetWeight
		End If

		Return pm
	End Function

	''' <summary>
	''' parameter for fldProductRetailReadyFixWeight
	''' </summary>
	Friend Shared Function ParamfldProductRetailReadyFixWeight(decfldProductRetailReadyFixWeight As System.Nullable(Of Decimal)) As SqlClient.SqlParameter
		Dim pm = New SqlClient.SqlParameter
		pm.ParameterName = "@fldProductRetailReadyFixWeight"

		pm.SqlDbType = SqlDbType.Money
		If decfldProductRetailReadyFixWeight Is Nothing Then
			pm.Value = DBNull.Value
		Else
			pm.Value = decfldProductRetailReadyFixWeight
		End If

		Return pm
	End Function

	''' <summary>
	''' parameter for fldProductPiecesDependent
	''' </summary>
	Friend Shared Function ParamfldProductPiecesDependent(blnfldProductPiecesDependent As System.Nullable(Of Boolean)) As SqlClient.SqlParameter
		Dim pm = New SqlClient.SqlParameter
		pm.ParameterName = "@fldProductPiecesDependent"

		' A Boolean with a value is sent as bit 1 for True and 0 for False; a Nothing argument is
		' sent as NULL.
		pm.SqlDbType = SqlDbType.Bit
		If blnfldProductPiecesDependent Is Nothing Then
			pm.Value = DBNull.Value
		Else
			pm.Value = blnfldProductPiecesDependent
		End If

		Return pm
	End Function

	''' <summary>
	''' parameter for fldPriceRetailPrice7
	''' </summary>
	Friend Shared Function ParamfldPriceRetailPrice7(decfldPriceRetailPrice7 As System.Nullable(Of Decimal)) As SqlClient.SqlParameter
		Dim pm = New SqlClient.SqlParameter
		pm.ParameterName = "@fldPriceRetailPrice7"

		pm.SqlDbType = SqlDbType.Money
		If decfldPriceRetailPrice7 Is Nothing Then
			pm.Value = DBNull.Value
		Else
			pm.Value = decfldPriceRetailPrice7
		End If

		Return pm
	End Function

	''' <summary>
	''' parameter for fldPriceRetailPrice8
	''' </summary>
	Friend Shared Function ParamfldPriceRetailPrice8(decfldPriceRetailPrice8 As System.Nullable(Of Decimal)) As SqlClient.SqlParameter
		Dim pm = New SqlClient.SqlParameter
		pm.ParameterName = "@fldPriceRetailPrice8"

		pm.SqlDbType = SqlDbType.Money
		If decfldPriceRetailPrice8 Is Nothing Then
			pm.Value = DBNull.Value
		Else
			pm.Value = decfldPriceRetailPrice8
		End If

		Return pm
	End Function

	''' <summary>
	''' parameter for fldPriceRetailPrice9
	''' </summary>
	Friend Shared Function ParamfldPriceRetailPrice9(decfldPriceRetailPrice9 As System.Nullable(Of Decimal)) As SqlClient.SqlParameter
		Dim pm = New SqlClient.SqlParameter
		pm.ParameterName = "@fldPriceRetailPrice9"

		pm.SqlDbType = SqlDbType.Money
		If decfldPriceRetailPrice9 Is Nothing Then
			pm.Value = DBNull.Value
		Else
			pm.Value = decfldPriceRetailPrice9
		End If

		Return pm
	End Function

	''' <summary>
	''' parameter for fldPriceRetailPrice10
	''' </summary>
	Friend Shared Function ParamfldPriceRetailPrice10(decfldPriceRetailPrice10 As System.Nullable(Of Decimal)) As SqlClient.SqlParameter
		Dim pm = New SqlClient.SqlParameter
		pm.ParameterName = "@fldPriceRetailPrice10"

		pm.SqlDbType = SqlDbType.Money
		If decfldPriceRetailPrice10 Is Nothing Then
			pm.Value = DBNull.Value
		Else
			pm.Value = decfldPriceRetailPrice10
		End If

		Return pm
	End Function

	''' <summary>
	''' parameter for fldProductHideReplenishment
	''' </summary>
	Friend Shared Function ParamfldProductHideReplenishment(blnfldProductHideReplenishment As System.Nullable(Of Boolean)) As SqlClient.SqlParameter
		Dim pm = New SqlClient.SqlParameter
		pm.ParameterName = "@fldProductHideReplenishment"

		pm.SqlDbType = SqlDbType.Bit
		If blnfldProductHideReplenishment Is Nothing Then
			pm.Value = DBNull.Value
		Else
			pm.Value = blnfldProductHideReplenishment
		End If

		Return pm
	End Function

	''' <summary>
	''' parameter for fldProductWarningDays
	''' </summary>
	Friend Shared Function ParamfldProductWarningDays(intfldProductWarningDays As System.Nullable(Of Integer)) As SqlClient.SqlParameter
		Dim pm = New SqlClient.SqlParameter
		pm.ParameterName = "@fldProductWarningDays"

		pm.SqlDbType = SqlDbType.Int
		If intfldProductWarningDays Is Nothing Then
			pm.Value = DBNull.Value
		Else
			pm.Value = intfldProductWarningDays
		End If

		Return pm
	End Function

	''' <summary>
	''' parameter for fldProductFrozen
	''' </summary>
	Friend Shared Function ParamfldProductFrozen(blnfldProductFrozen As System.Nullable(Of Boolean)) As SqlClient.SqlParameter
		Dim pm = New SqlClient.SqlParameter
		pm.ParameterName = "@fldProductFrozen"

		pm.SqlDbType = SqlDbType.Bit
		If blnfldProductFrozen Is Nothing Then
			pm.Value = DBNull.Value
		Else
			pm.Value = blnfldProductFrozen
		End If

		Return pm
	End Function

	''' <summary>
	''' parameter for fldProductExport
	''' </summary>
	Friend Shared Function ParamfldProductExport(blnfldProductExport As System.Nullable(Of Boolean)) As SqlClient.SqlParameter
		Dim pm = New SqlClient.SqlParameter
		pm.ParameterName = "@fldProductExport"

		pm.SqlDbType = SqlDbType.Bit
		If blnfldProductExport Is Nothing Then
			pm.Value = DBNull.Value
		Else
			pm.Value = blnfldProductExport
		End If

		Return pm
	End Function

	''' <summary>
	''' parameter for fldMSAShabuShabuGradeID
	''' </summary>
	Friend Shared Function ParamfldMSAShabuShabuGradeID(lngfldMSAShabuShabuGradeID As Long) As SqlClient.SqlParameter
		Dim pm = New SqlClient.SqlParameter
		pm.ParameterName = "@fldMSAShabuShabuGradeID"

		' The argument is a plain Long, not a Nullable, so this parameter always carries a value
		' and never NULL; 0 is sent as 0.
		pm.SqlDbType = SqlDbType.BigInt
		pm.Value = lngfldMSAShabuShabuGradeID

		Return pm
	End Function

	''' <summary>
	''' parameter for fldMSAYakinikuGradeID
	''' </summary>
	Friend Shared Function ParamfldMSAYakinikuGradeID(lngfldMSAYakinikuGradeID As Long) As SqlClient.SqlParameter
		Dim pm = New SqlClient.SqlParameter
		pm.ParameterName = "@fldMSAYakinikuGradeID"

		pm.SqlDbType = SqlDbType.BigInt
		pm.Value = lngfldMSAYakinikuGradeID

		Return pm
	End Function

	''' <summary>
	''' parameter for ProductIsSynch
	''' </summary>
	Friend Shared Function ParamProductIsSynch(blnProductIsSynch As System.Nullable(Of Boolean)) As SqlClient.SqlParameter
		Dim pm = New SqlClient.SqlParameter
		pm.ParameterName = "@ProductIsSynch"

		pm.SqlDbType = SqlDbType.Bit
		If blnProductIsSynch Is Nothing Then
			pm.Value = DBNull.Value
		Else
			pm.Value = blnProductIsSynch
		End If

		Return pm
	End Function

	''' <summary>
	''' parameter for ProductLabel
	''' </summary>
	Friend Shared Function ParamProductLabel(strProductLabel As String) As SqlClient.SqlParameter
		Dim pm = New SqlClient.SqlParameter
		pm.ParameterName = "@ProductLabel"

		' NVarChar sends the label as Unicode, unlike the VarChar columns above.
		pm.SqlDbType = SqlDbType.NVarChar
		If strProductLabel Is Nothing Then
			pm.Value = DBNull.Value
		Else
			pm.Value = strProductLabel
		End If

		Return pm
	End Function

	''' <summary>
	''' Like parameter for ProductLabel
	''' </summary>
	Friend Shared Function LikeParamProductLabel(strProductLabel As String) As SqlClient.SqlParameter
		Dim pm = New SqlClient.SqlParameter
		pm.ParameterName = "@ProductLabel"

		pm.SqlDbType = SqlDbType.NVarChar
		' Same contains pattern as the other LikeParam functions, typed NVarChar to match
		' ParamProductLabel. A Nothing argument throws at Replace.
		pm.Value = "%" + strProductLabel.Replace("%", "[%]") + "%"

		Return pm
	End Function

	''' <summary>
	''' parameter for ProductMinPrice
	''' </summary>
	Friend Shared Function ParamProductMinPrice(decProductMinPrice As System.Nullable(Of Decimal)) As SqlClient.SqlParameter
		Dim pm = New SqlClient.SqlParameter
		pm.ParameterName = "@ProductMinPrice"

		' Typed Decimal rather than Money, unlike the fldPriceRetailPrice parameters. Precision
		' and Scale are left unset here.
		pm.SqlDbType = SqlDbType.Decimal
		If decProductMinPrice Is Nothing Then
			pm.Value = DBNull.Value
		Else
			pm.Value = decProductMinPrice
		End If

		Return pm
	End Function

	''' <summary>
	''' parameter for ProductPrice2
	''' </summary>
	Friend Shared Function ParamProductPrice2(decProductPrice2 As System.Nullable(Of Decimal)) As SqlClient.SqlParameter
		Dim pm = New SqlClient.SqlParameter
		pm.ParameterName = "@ProductPrice2"

		pm.SqlDbType = SqlDbType.Decimal
		If decProductPrice2 Is Nothing Then
			pm.Value = DBNull.Value
		Else
			pm.Value = decProductPrice2
		End If

		Return pm
	End Function

	''' <summary>
	''' parameter for fldProductCustom4
	''' </summary>
	Friend Shared Function ParamfldProductCustom4(strfldProductCustom4 As String) As SqlClient.SqlParameter
		Dim pm = New SqlClient.SqlParameter
		pm.ParameterName = "@fldProductCustom4"

		pm.SqlDbType = SqlDbType.VarChar
		If strfldProductCustom4 Is Nothing Then
			pm.Value = DBNull.Value
		Else
			pm.Value = strfldProductCustom4
		End If

		Return pm
	End Function

	''' <summary>
	''' Like parameter for fldProductCustom4
	''' </summary>
	Friend Shared Function LikeParamfldProductCustom4(strfldProductCustom4 As String) As SqlClient.SqlParameter
		Dim pm = New SqlClient.SqlParameter
		pm.ParameterName = "@fldProductCustom4"

		pm.SqlDbType = SqlDbType.VarChar
		pm.Value = "%" + strfldProductCustom4.Replace("%", "[%]") + "%"

		Return pm
	End Function

	''' <summary>
	''' parameter for fldProductCustom5
	''' </summary>
	Friend Shared Function ParamfldProductCustom5(strfldProductCustom5 As String) As SqlClient.SqlParameter
		Dim pm = New SqlClient.SqlParameter
		pm.ParameterName = "@fldProductCustom5"

		pm.SqlDbType = SqlDbType.VarChar
		If strfldProductCustom5 Is Nothing Then
			pm.Value = DBNull.Value
		Else
			pm.Value = strfldProductCustom5
		End If

		Return pm
	End Function

	''' <summary>
	''' Like parameter for fldProductCustom5
	''' </summary>
	Friend Shared Function LikeParamfldProductCustom5(strfldProductCustom5 As String) As SqlClient.SqlParameter
		Dim pm = New SqlClient.SqlParameter
		pm.ParameterName = "@fldProductCustom5"

		pm.SqlDbType = SqlDbType.VarChar
		pm.Value = "%" + strfldProductCustom5.Replace("%", "[%]") + "%"

		Return pm
	End Function

	''' <summary>
	''' parameter for ProductPosForeColor
	''' </summary>
	Friend Shared Function ParamProductPosForeColor(strProductPosForeColor As String) As SqlClient.SqlParameter
		Dim pm = New SqlClient.SqlParameter
		pm.ParameterName = "@ProductPosForeColor"

		' Char is a fixed-length SQL type. No Size is set, so the length comes from the value.
		pm.SqlDbType = SqlDbType.Char
		If strProductPosForeColor Is Nothing Then
			pm.Value = DBNull.Value
		Else
			pm.Value = strProductPosForeColor
		End If

		Return pm
	End Function

	''' <summary>
	''' Like parameter for ProductPosForeColor
	''' </summary>
	Friend Shared Function LikeParamProductPosForeColor(strProductPosForeColor As String) As SqlClient.SqlParameter
		Dim pm = New SqlClient.SqlParameter
		pm.ParameterName = "@ProductPosForeColor"

		pm.SqlDbType = SqlDbType.Char
		pm.Value = "%" + strProductPosForeColor.Replace("%", "[%]") + "%"

		Return pm
	End Function

	''' <summary>
	''' parameter for ProductPosBackColor
	''' </summary>
	Friend Shared Function ParamProductPosBackColor(strProductPosBackColor As String) As SqlClient.SqlParameter
		Dim pm = New SqlClient.SqlParameter
		pm.ParameterName = "@ProductPosBackColor"

		pm.SqlDbType = SqlDbType.Char
		If strProductPosBackColor Is Nothing Then
			pm.Value = DBNull.Value
		Else
			pm.Value = strProductPosBackColor
		End If

		Return pm
	End Function

	''' <summary>
	''' Like parameter for ProductPosBackColor
	''' </summary>
	Friend Shared Function LikeParamProductPosBackColor(strProductPosBackColor As String) As SqlClient.SqlParameter
		Dim pm = New SqlClient.SqlParameter
		pm.ParameterName = "@ProductPosBackColor"

		pm.SqlDbType = SqlDbType.Char
		' The added % signs make the pattern two characters longer than the colour text, e.g.
		' "FF0000" becomes "%FF0000%".
		pm.Value = "%" + strProductPosBackColor.Replace("%", "[%]") + "%"

		Return pm
	End Function

	''' <summary>
	''' parameter for ProductPosSortOrder
	''' </summary>
	Friend Shared Function ParamProductPosSortOrder(intProductPosSortOrder As System.Nullable(Of Integer)) As SqlClient.SqlParameter
		Dim pm = New SqlClient.SqlParameter
		pm.ParameterName = "@ProductPosSortOrder"

		pm.SqlDbType = SqlDbType.Int
		If intProductPosSortOrder Is Nothing Then
			pm.Value = DBNull.Value
		Else
			pm.Value = intProductPosSortOrder
		End If

		Return pm
	End Function

#End Region

#Region "Custom Code"

#End Region


	''' <summary>
	''' Maps each active product's EAN barcode to its product code. The caller must pass a
	''' connection that is already open, because ExecuteReader fails on a closed one.
	''' </summary>
	Friend Shared Function GetBarcodeToProductCodeDictionary(scConnection As SqlClient.SqlConnection) As Dictionary(Of String, String)
		Dim dicBarcodeToProductCode As New Dictionary(Of String, String)
		Try
			' The columns are read by ordinal below, so their order in this SELECT (barcode first,
			' code second) must stay as written.
			Dim strSqlStatement = "SELECT [fldProductEANBarcode], [fldProductCode] FROM [Product] WHERE [fldProductActive] = 1"
			Using cmdSelectProducts As New SqlClient.SqlCommand(strSqlStatement, scConnection)
				' The reader holds the connection until it is disposed. Without MARS, no other
				' command can run on this connection until then.
				Using drData As SqlClient.SqlDataReader = cmdSelectProducts.ExecuteReader()
					While drData.Read()
						' The first row read for a barcode wins, and later rows with the same
						' barcode are skipped. A NULL barcode or code makes CStr throw
						' InvalidCastException, which the outer catch wraps.
						If Not dicBarcodeToProductCode.ContainsKey(CStr(drData(0))) Then
							dicBarcodeToProductCode.Add(CStr(drData(0)), CStr(drData(1)))
						End If
					End While
				End Using
			End Using
		Catch ex As Threading.ThreadAbortException
			' A thread abort is passed on unwrapped, so callers still see ThreadAbortException
			' rather than an ApplicationException.
			Throw
		Catch ex As Exception
			' Any other failure is wrapped with the method name, keeping the original as
			' InnerException.
			Throw New ApplicationException("clsDbProduct.GetBarcodeToProductCodeDictionary: Error retrieving records from table ""Product"": " & ex.Message, ex)
		End Try
		' If no product is active, the result is an empty dictionary, not Nothing.
		Return dicBarcodeToProductCode
	End Function

	''' <summary>
	''' Lowers the stock count and stock weight of the active product with the given code, on a
	''' connection the caller has opened. SqlException deadlocks are retried, and every other error
	''' is traced and wrapped.
	''' </summary>
	Friend Shared Sub RemoveItemFromStockByProductCode(scConnection As SqlClient.SqlConnection, strProductCode As String, intQuantity As Integer, decWeight As Decimal)
		Using tmTrace = New TraceObject
			Try
				' The subtraction happens inside a single UPDATE instead of read-then-write in
				' code, so the new level comes from the row's current value. For example, a level
				' of 10 and a quantity of 3 leave 7, and a weight of 5.00 minus 1.25 leaves 3.75.
				' Nothing here stops a level going below zero.
				Dim strSqlStatement = "UPDATE [Product] SET [fldProductLevel] = [fldProductLevel] - @Quantity, [fldProductLevelWeight] = [fldProductLevelWeight] - @Weight WHERE [fldProductCode] = @fldProductCode AND [fldProductActive] = 1"

				Using cmdUpdateProduct = New SqlClient.SqlCommand(strSqlStatement, scConnection)
					' AddWithValue infers each type from the argument: String as NVarChar, Integer
					' as Int, Decimal as Decimal.
					cmdUpdateProduct.Parameters.AddWithValue("@fldProductCode", strProductCode)
					cmdUpdateProduct.Parameters.AddWithValue("@Quantity", intQuantity)
					cmdUpdateProduct.Parameters.AddWithValue("@Weight", decWeight)

					' The counter caps the retries, and the delay grows after each deadlock.
					Dim intAttempts As Integer = 0
					Dim intSleepTimes As Integer = 10
					While True
						Try
							intAttempts += 1
							' The affected-row count is ignored. A code that matches no active
							' product changes nothing and raises no error.
							cmdUpdateProduct.ExecuteNonQuery()
							Exit While
						Catch ex As SqlClient.SqlException
							' 1205 is the SQL Server error number for a transaction chosen as
							' deadlock victim; only that error is retried.
							If ex.Number = 1205 Then
								' deadlock; sleep and try again
								Threading.Thread.Sleep(intSleepTimes)
								' Rnd returns a value below 1, so Int adds 0 here and the delay
								' doubles. The first deadlock sleeps 10 ms and the second 20 ms.
								' The third sleeps 40 ms and is then rethrown.
								intSleepTimes += intSleepTimes + Int(Rnd(5))
								' The check follows the sleep, so the third failed attempt still
								' waits before the exception leaves the loop.
								If intAttempts >= 3 Then
									Throw
								End If
							Else
								'-- some other sql error; just re-throw
								Throw
							End If
						End Try
					End While

				End Using

			Catch ex As Threading.ThreadAbortException
				' The abort is recorded on the trace object before it is rethrown unchanged.
				tmTrace.Exception(ex)
				Throw
			Catch ex As Exception
				' A deadlock that exhausts its retries, or any other SqlException, reaches here.
				' It is traced and then wrapped in ApplicationException.
				tmTrace.Exception(ex)
				Throw New ApplicationException("clsDbProduct.RemoveItemFromStock: Error updating record in table ""Product"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Maps each barcode in Product, active or not, to whether it is weight based. It opens its own
	''' connection from g_strConnectionString, so it needs no caller connection.
	''' </summary>
	Public Shared Function GetProductWeightBasedDictionary() As Dictionary(Of String, Boolean)
		Try
			' Inactive rows are selected too, so a barcode that exists only on inactive products
			' still gets an entry.
			Dim mstrSqlStatement = "SELECT [fldProductEANBarcode], [fldProductWeightBase], [fldProductActive] FROM [Product]"
			Dim dictProductWeightBased As New Dictionary(Of String, Boolean)

			Using conConnection As New SqlClient.SqlConnection(g_strConnectionString)
				conConnection.Open()

				Using cmdSqlCommand = New SqlClient.SqlCommand(mstrSqlStatement, conConnection)
					Using mdaDataAdapter = New SqlClient.SqlDataAdapter(cmdSqlCommand)
						Using dtData = New DataTable("Product")
							' Fill loads the whole result into memory, so the loop below runs
							' without holding a reader open.
							mdaDataAdapter.Fill(dtData)
							For Each drData As DataRow In dtData.Rows
								' A barcode seen again is overwritten only when the new row is
								' active. Example: an inactive row with the barcode marked weight
								' based, followed by an active row not marked, leaves False. The
								' reverse order keeps the active row's False. The query has no
								' ORDER BY, so the server decides which row comes first.
								If dictProductWeightBased.ContainsKey(CStr(drData(FieldNamefldProductEANBarcode))) Then
									' just assign the value in case the data has been changed; only the weight base-ness of 
									' the main barcode used is used.
									If CBool(drData(FieldNamefldProductActive)) Then
										dictProductWeightBased(CStr(drData(FieldNamefldProductEANBarcode))) = CBool(DefaultIfNull(drData(FieldNamefldProductWeightBase), False))
									End If
								Else
									' The first row for a barcode is added whether or not it is
									' active. A NULL fldProductWeightBase is passed through
									' DefaultIfNull with False before CBool.
									dictProductWeightBased.Add(CStr(drData(FieldNamefldProductEANBarcode)), CBool(DefaultIfNull(drData(FieldNamefldProductWeightBase), False)))
								End If
							Next
						End Using
					End Using
				End Using

				conConnection.Close()
			End Using
			' The connection is disposed before returning; if the table is empty, an empty
			' dictionary comes back.
			Return dictProductWeightBased
		Catch ex As Threading.ThreadAbortException
			Throw
		Catch ex As Exception
			Throw New ApplicationException("clsDbProduct.GetProductWeightBasedDictionary: Error retrieving data from table ""Product"": " & ex.Message, ex)
		End Try
	End Function

	''' <summary>
	''' Same load and duplicate rule as GetProductWeightBasedDictionary, but the values come from
	''' fldProductTax. A NULL there goes through DefaultIfNull with False.
	''' </summary>
	Public Shared Function GetProductTaxableDictionary() As Dictionary(Of String, Boolean)
		Try
			Dim mstrSqlStatement = "SELECT [fldProductEANBarcode], [fldProductTax], [fldProductActive] FROM [Product]"
			Dim dictProductTaxable As New Dictionary(Of String, Boolean)

			Using conConnection As New SqlClient.SqlConnection(g_strConnectionString)
				conConnection.Open()

				Using cmdSqlCommand = New SqlClient.SqlCommand(mstrSqlStatement, conConnection)
					Using mdaDataAdapter = New SqlClient.SqlDataAdapter(cmdSqlCommand)
						Using dtData = New DataTable("Product")
							mdaDataAdapter.Fill(dtData)
							For Each drData As DataRow In dtData.Rows
								' For a repeated barcode, only an active row replaces the stored
								' value; an inactive duplicate leaves the earlier value in place.
								If dictProductTaxable.ContainsKey(CStr(drData(FieldNamefldProductEANBarcode))) Then
									' just assign the value in case the data has been changed; only the Taxable-ness of 
									' the main barcode used is used.
									If CBool(drData(FieldNamefldProductActive)) Then
										dictProductTaxable(CStr(drData(FieldNamefldProductEANBarcode))) = CBool(DefaultIfNull(drData(FieldNamefldProductTax), False))
									End If
								Else
									dictProductTaxable.Add(CStr(drData(FieldNamefldProductEANBarcode)), CBool(DefaultIfNull(drData(FieldNamefldProductTax), False)))
								End If
							Next
						End Using
					End Using
				End Using

				conConnection.Close()
			End Using
			Return dictProductTaxable
		Catch ex As Threading.ThreadAbortException
			Throw
		Catch ex As Exception
			Throw New ApplicationException("clsDbProduct.GetProductTaxableDictionary: Error retrieving data from table ""Product"": " & ex.Message, ex)
		End Try
	End Function

	''' <summary>
	''' Same load and duplicate rule as the other barcode dictionaries, but the values are Decimal
	''' from fldProductValue. A NULL there goes through DefaultIfNull with 0D, so CDec sees 0.
	''' </summary>
	Public Shared Function GetProductCostDictionary() As Dictionary(Of String, Decimal)
		Try
			Dim mstrSqlStatement = "SELECT [fldProductEANBarcode], [fldProductValue], [fldProductActive] FROM [Product]"
			Dim dictByBarcode As New Dictionary(Of String, Decimal)

			Using conConnection As New SqlClient.SqlConnection(g_strConnectionString)
				conConnection.Open()

				Using cmdSqlCommand = New SqlClient.SqlCommand(mstrSqlStatement, conConnection)
					Using mdaDataAdapter = New SqlClient.SqlDataAdapter(cmdSqlCommand)
						Using dtData = New DataTable("Product")
							mdaDataAdapter.Fill(dtData)
							For Each drData As DataRow In dtData.Rows
								' For a repeated barcode, only an active row replaces the stored
								' value; an inactive duplicate leaves the earlier value in place.
								If dictByBarcode.ContainsKey(CStr(drData(FieldNamefldProductEANBarcode))) Then
									If CBool(drData(FieldNamefldProductActive)) Then
										dictByBarcode(CStr(drData(FieldNamefldProductEANBarcode))) = CDec(DefaultIfNull(drData(FieldNamefldProductValue), 0D))
									End If
								Else
									dictByBarcode.Add(CStr(drData(FieldNamefldProductEANBarcode)), CDec(DefaultIfNull(drData(FieldNamefldProductValue), 0D)))
								End If
							Next
						End Using
					End Using
				End Using

				conConnection.Close()
			End Using
			Return dictByBarcode
		Catch ex As Threading.ThreadAbortException
			Throw
		Catch ex As Exception
			' Wrapped like the other loaders, keeping the original exception as InnerException.
			Throw New ApplicationException("clsDbProduct.GetProductCostPriceDictionary: Error retrieving data from table ""Product"": " & ex.Message, ex)
		End Try
	End Function

#End Region

End Class
