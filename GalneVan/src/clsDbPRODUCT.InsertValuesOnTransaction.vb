Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPRODUCT

#Region " Insert "

    ''' <summary>
    ''' Insert record To &quot;PRODUCT&quot; table
    ''' </summary>
    Friend Shared Sub Insert(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal strfldProductCode As String, ByVal lngfldProductEANBarcode As Long, ByVal strfldProductGeneralStatement As String, ByVal strfldProductDescription As String, ByVal decfldProductFixWeight As Nullable(Of Decimal), ByVal decfldProductMinWeight As Nullable(Of Decimal), ByVal decfldProductMaxWeight As Nullable(Of Decimal), ByVal shtfldProductMSAGrade As Nullable(Of Short), ByVal strfldProductHungStyle As String, ByVal lngfldMSAGrillGradeID As Long, ByVal lngfldMSACornGradeID As Long, ByVal lngfldMSARoastGradeID As Long, ByVal lngfldMSAStirFryGradeID As Long, ByVal lngfldMSASlowCookGradeID As Long, ByVal lngfldMSAThinSliceGradeID As Long, ByVal blnfldProductActive As Nullable(Of Boolean), ByVal blnfldProductEnterPieces As Boolean, ByVal decfldProductPrice As Nullable(Of Decimal), ByVal blnfldProductUseExpiry As Boolean, ByVal decfldProductTareWeight As Nullable(Of Decimal), ByVal intfldProductTypeID As Nullable(Of Integer), ByVal blnfldProductTax As Nullable(Of Boolean), ByVal blnfldProductWeightBase As Nullable(Of Boolean), ByVal shtfldSpecieCode As Nullable(Of Short), ByVal strfldProductPackage As String, ByVal strfldProductGrade As String, ByVal strfldProductAccountingCode As String, ByVal decfldProductMinLevel As Nullable(Of Decimal), ByVal decfldProductValue As Nullable(Of Decimal), ByVal decfldProductLevel As Nullable(Of Decimal), ByVal intfldProductPieces As Nullable(Of Integer), ByVal decfldProductLevelWeight As Nullable(Of Decimal), ByVal decfldProductMaxLevel2 As Nullable(Of Decimal), ByVal dtfldProductLastWarning As Nullable(Of Date), ByVal blnfldProductTriger As Nullable(Of Boolean), ByVal blnfldProductNonInventory As Nullable(Of Boolean), ByVal dtfldProductLastPrint As Nullable(Of Date), ByVal strfldProductLevelDays2 As String, ByVal strfldProductLevelDays As String, ByVal decfldProductMaxLevel As Nullable(Of Decimal), ByVal decfldProductMinLevel2 As Nullable(Of Decimal), ByVal blnfldProductCounter As Nullable(Of Boolean), ByVal intfldProductShelfSize As Nullable(Of Integer), ByVal intfldProductPicked As Nullable(Of Integer), ByVal lngfldProductLocationID As Nullable(Of Long), ByVal strfldProductCustCode As String, ByVal decfldProductPackets As Nullable(Of Decimal), ByVal decfldProductPacked As Nullable(Of Decimal), ByVal strfldProductNutritionAllergens As String, ByVal strfldProductNutritionIngredients As String, ByVal decfldProductNutritionPotassium As Nullable(Of Decimal), ByVal decfldProductNutritionSodium As Nullable(Of Decimal), ByVal decfldProductNutritionSugars As Nullable(Of Decimal), ByVal decfldProductNutritionCarbTotal As Nullable(Of Decimal), ByVal decfldProductNutritionFat As Nullable(Of Decimal), ByVal decfldProductNutritionProtein As Nullable(Of Decimal), ByVal decfldProductNutritionEnergy As Nullable(Of Decimal), ByVal decfldProductNutritionSize As Nullable(Of Decimal), ByVal decfldProductNutritionServes As Nullable(Of Decimal), ByVal lngfldProductCategoryID As Nullable(Of Long), ByVal decfldProductNutritionFatTotal As Nullable(Of Decimal), ByVal strfldProductCustom3 As String, ByVal strfldProductCustom2 As String, ByVal strfldProductCustom1 As String, ByVal strfldProductCustomText2 As String, ByVal strfldProductCustomText1 As String, ByVal decfldProductPackedWeight As Nullable(Of Decimal), ByVal decfldPriceRetailCost As Nullable(Of Decimal), ByVal decfldPriceRetailPrice1 As Nullable(Of Decimal), ByVal decfldPriceRetailPrice2 As Nullable(Of Decimal), ByVal decfldPriceRetailPrice3 As Nullable(Of Decimal), ByVal decfldPriceRetailPrice4 As Nullable(Of Decimal), ByVal decfldPriceRetailPrice5 As Nullable(Of Decimal), ByVal decfldPriceRetailPrice6 As Nullable(Of Decimal), ByVal strfldProductRetailReadyDescription As String, ByVal strfldProductRetailReadyPackage As String, ByVal intfldProductPickedTarget As Nullable(Of Integer), ByVal decfldProductPickedTargetWeight As Nullable(Of Decimal), ByVal decfldProductRetailReadyFixWeight As Nullable(Of Decimal), ByVal blnfldProductPiecesDependent As Nullable(Of Boolean), ByVal decfldPriceRetailPrice7 As Nullable(Of Decimal), ByVal decfldPriceRetailPrice8 As Nullable(Of Decimal), ByVal decfldPriceRetailPrice9 As Nullable(Of Decimal), ByVal decfldPriceRetailPrice10 As Nullable(Of Decimal), ByVal blnfldProductHideReplenishment As Nullable(Of Boolean), ByVal intfldProductWarningDays As Nullable(Of Integer), ByVal blnfldProductFrozen As Nullable(Of Boolean), ByVal blnfldProductExport As Nullable(Of Boolean), ByVal lngfldMSAShabuShabuGradeID As Long, ByVal lngfldMSAYakinikuGradeID As Long, ByVal blnProductIsSynch As Nullable(Of Boolean), ByVal strProductLabel As String, ByVal decProductMinPrice As Nullable(Of Decimal), ByVal decProductPrice2 As Nullable(Of Decimal), ByVal strfldProductCustom4 As String, ByVal strfldProductCustom5 As String, ByVal strProductPosForeColor As String, ByVal strProductPosBackColor As String, ByVal intProductPosSortOrder As Nullable(Of Integer))

    ' The trace object spans the whole method, including both Catch blocks. An exception is
    ' therefore recorded before the trace is disposed. One call writes exactly one PRODUCT row.
    ' Apart from mapping Nothing to NULL, no value is checked or changed here.
    Using objTracer = New modPerformance.TraceObject()

      ' Building the SQL text, binding every parameter and running ExecuteNonQuery all sit inside
      ' this Try, so a failure in parameter binding and a failure reported by the server both
      ' reach the same two handlers. The command's Using block ends before either Catch runs, so
      ' the command is already disposed by the time the exception is passed to the tracer.
      Try

        ' The SQL text is built only from fixed literals, and every value reaches the server as a
        ' parameter. The column list and the VALUES list are matched by position. Each @name is
        ' matched by name to a Parameters.Add below. Adding, removing or reordering a column means
        ' changing all three places together, or values land in the wrong columns.
        Dim strSQLCommand As String = "INSERT INTO [PRODUCT] (" & _
                "[fldProductCode], " & _
                "[fldProductEANBarcode], " & _
                "[fldProductGeneralStatement], " & _
                "[fldProductDescription], " & _
                "[fldProductFixWeight], " & _
                "[fldProductMinWeight], " & _
                "[fldProductMaxWeight], " & _
                "[fldProductMSAGrade], " & _
                "[fldProductHungStyle], " & _
                "[fldMSAGrillGradeID], " & _
                "[fldMSACornGradeID], " & _
                "[fldMSARoastGradeID], " & _
                "[fldMSAStirFryGradeID], " & _
                "[fldMSASlowCookGradeID], " & _
                "[fldMSAThinSliceGradeID], " & _
                "[fldProductActive], " & _
                "[fldProductEnterPieces], " & _
                "[fldProductPrice], " & _
                "[fldProductUseExpiry], " & _
                "[fldProductTareWeight], " & _
                "[fldProductTypeID], " & _
                "[fldProductTax], " & _
                "[fldProductWeightBase], " & _
                "[fldSpecieCode], " & _
                "[fldProductPackage], " & _
                "[fldProductGrade], " & _
                "[fldProductAccountingCode], " & _
                "[fldProductMinLevel], " & _
                "[fldProductValue], " & _
                "[fldProductLevel], " & _
                "[fldProductPieces], " & _
                "[fldProductLevelWeight], " & _
                "[fldProductMaxLevel2], " & _
                "[fldProductLastWarning], " & _
                "[fldProductTriger], " & _
                "[fldProductNonInventory], " & _
                "[fldProductLastPrint], " & _
                "[fldProductLevelDays2], " & _
                "[fldProductLevelDays], " & _
                "[fldProductMaxLevel], " & _
                "[fldProductMinLevel2], " & _
                "[fldProductCounter], " & _
                "[fldProductShelfSize], " & _
                "[fldProductPicked], " & _
                "[fldProductLocationID], " & _
                "[fldProductCustCode], " & _
                "[fldProductPackets], " & _
                "[fldProductPacked], " & _
                "[fldProductNutritionAllergens], " & _
                "[fldProductNutritionIngredients], " & _
                "[fldProductNutritionPotassium], " & _
                "[fldProductNutritionSodium], " & _
                "[fldProductNutritionSugars], " & _
                "[fldProductNutritionCarbTotal], " & _
                "[fldProductNutritionFat], " & _
                "[fldProductNutritionProtein], " & _
                "[fldProductNutritionEnergy], " & _
                "[fldProductNutritionSize], " & _
                "[fldProductNutritionServes], " & _
                "[fldProductCategoryID], " & _
                "[fldProductNutritionFatTotal], " & _
                "[fldProductCustom3], " & _
                "[fldProductCustom2], " & _
                "[fldProductCustom1], " & _
                "[fldProductCustomText2], " & _
                "[fldProductCustomText1], " & _
                "[fldProductPackedWeight], " & _
                "[fldPriceRetailCost], " & _
                "[fldPriceRetailPrice1], " & _
                "[fldPriceRetailPrice2], " & _
                "[fldPriceRetailPrice3], " & _
                "[fldPriceRetailPrice4], " & _
                "[fldPriceRetailPrice5], " & _
                "[fldPriceRetailPrice6], " & _
                "[fldProductRetailReadyDescription], " & _
                "[fldProductRetailReadyPackage], " & _
                "[fldProductPickedTarget], " & _
                "[fldProductPickedTargetWeight], " & _
                "[fldProductRetailReadyFixWeight], " & _
                "[fldProductPiecesDependent], " & _
                "[fldPriceRetailPrice7], " & _
                "[fldPriceRetailPrice8], " & _
                "[fldPriceRetailPrice9], " & _
                "[fldPriceRetailPrice10], " & _
                "[fldProductHideReplenishment], " & _
                "[fldProductWarningDays], " & _
                "[fldProductFrozen], " & _
                "[fldProductExport], " & _
                "[fldMSAShabuShabuGradeID], " & _
                "[fldMSAYakinikuGradeID], " & _
                "[ProductIsSynch], " & _
                "[ProductLabel], " & _
                "[ProductMinPrice], " & _
                "[ProductPrice2], " & _
                "[fldProductCustom4], " & _
                "[fldProductCustom5], " & _
                "[ProductPosForeColor], " & _
                "[ProductPosBackColor], " & _
                "[ProductPosSortOrder]" & _
            ") VALUES (" & _
                "@fldProductCode, " & _
                "@fldProductEANBarcode, " & _
                "@fldProductGeneralStatement, " & _
                "@fldProductDescription, " & _
                "@fldProductFixWeight, " & _
                "@fldProductMinWeight, " & _
                "@fldProductMaxWeight, " & _
                "@fldProductMSAGrade, " & _
                "@fldProductHungStyle, " & _
                "@fldMSAGrillGradeID, " & _
                "@fldMSACornGradeID, " & _
                "@fldMSARoastGradeID, " & _
                "@fldMSAStirFryGradeID, " & _
                "@fldMSASlowCookGradeID, " & _
                "@fldMSAThinSliceGradeID, " & _
                "@fldProductActive, " & _
                "@fldProductEnterPieces, " & _
                "@fldProductPrice, " & _
                "@fldProductUseExpiry, " & _
                "@fldProductTareWeight, " & _
                "@fldProductTypeID, " & _
                "@fldProductTax, " & _
                "@fldProductWeightBase, " & _
                "@fldSpecieCode, " & _
                "@fldProductPackage, " & _
                "@fldProductGrade, " & _
                "@fldProductAccountingCode, " & _
                "@fldProductMinLevel, " & _
                "@fldProductValue, " & _
                "@fldProductLevel, " & _
                "@fldProductPieces, " & _
                "@fldProductLevelWeight, " & _
                "@fldProductMaxLevel2, " & _
                "@fldProductLastWarning, " & _
                "@fldProductTriger, " & _
                "@fldProductNonInventory, " & _
                "@fldProductLastPrint, " & _
                "@fldProductLevelDays2, " & _
                "@fldProductLevelDays, " & _
                "@fldProductMaxLevel, " & _
                "@fldProductMinLevel2, " & _
                "@fldProductCounter, " & _
                "@fldProductShelfSize, " & _
                "@fldProductPicked, " & _
                "@fldProductLocationID, " & _
                "@fldProductCustCode, " & _
                "@fldProductPackets, " & _
                "@fldProductPacked, " & _
                "@fldProductNutritionAllergens, " & _
                "@fldProductNutritionIngredients, " & _
                "@fldProductNutritionPotassium, " & _
                "@fldProductNutritionSodium, " & _
                "@fldProductNutritionSugars, " & _
                "@fldProductNutritionCarbTotal, " & _
                "@fldProductNutritionFat, " & _
                "@fldProductNutritionProtein, " & _
                "@fldProductNutritionEnergy, " & _
                "@fldProductNutritionSize, " & _
                "@fldProductNutritionServes, " & _
                "@fldProductCategoryID, " & _
                "@fldProductNutritionFatTotal, " & _
                "@fldProductCustom3, " & _
                "@fldProductCustom2, " & _
                "@fldProductCustom1, " & _
                "@fldProductCustomText2, " & _
                "@fldProductCustomText1, " & _
                "@fldProductPackedWeight, " & _
                "@fldPriceRetailCost, " & _
                "@fldPriceRetailPrice1, " & _
                "@fldPriceRetailPrice2, " & _
                "@fldPriceRetailPrice3, " & _
                "@fldPriceRetailPrice4, " & _
                "@fldPriceRetailPrice5, " & _
                "@fldPriceRetailPrice6, " & _
                "@fldProductRetailReadyDescription, " & _
                "@fldProductRetailReadyPackage, " & _
                "@fldProductPickedTarget, " & _
                "@fldProductPickedTargetWeight, " & _
                "@fldProductRetailReadyFixWeight, " & _
                "@fldProductPiecesDependent, " & _
                "@fldPriceRetailPrice7, " & _
                "@fldPriceRetailPrice8, " & _
                "@fldPriceRetailPrice9, " & _
                "@fldPriceRetailPrice10, " & _
                "@fldProductHideReplenishment, " & _
                "@fldProductWarningDays, " & _
                "@fldProductFrozen, " & _
                "@fldProductExport, " & _
                "@fldMSAShabuShabuGradeID, " & _
                "@fldMSAYakinikuGradeID, " & _
                "@ProductIsSynch, " & _
                "@ProductLabel, " & _
                "@ProductMinPrice, " & _
                "@ProductPrice2, " & _
                "@fldProductCustom4, " & _
                "@fldProductCustom5, " & _
                "@ProductPosForeColor, " & _
                "@ProductPosBackColor, " & _
                "@ProductPosSortOrder" & _
            ")"
        ' The command joins the caller's transaction. scConnection must already be open, and
        ' stTransaction must belong to it, or execution fails. Nothing here commits or rolls back.
        ' When this method throws, the transaction stays open and the caller decides its fate.
        Using objCommand As New SqlCommand(strSQLCommand, scConnection, stTransaction)
          ' The timeout is 5 seconds, not the SqlClient default of 30. An insert that waits on a
          ' lock held by another transaction fails after 5 seconds with a SqlException. That
          ' exception is then wrapped by the general handler below, and the row is not written.
          objCommand.CommandTimeout = 5
          ' These three strings have no Nothing check, unlike the optional strings further down. A
          ' parameter whose Value is Nothing is not sent, so SqlClient rejects the command for a
          ' missing parameter. Callers must always pass a string here. An empty string is stored
          ' as empty text, not as NULL.
          objCommand.Parameters.Add("@fldProductCode", SqlDbType.VarChar).Value = strfldProductCode
          ' The barcode is held as a number, so any leading zeros are not kept. For example, a
          ' code entered with two leading zeros is stored without them. Any code that needs those
          ' digits must restore them when read back.
          objCommand.Parameters.Add("@fldProductEANBarcode", SqlDbType.BigInt).Value = lngfldProductEANBarcode
          ' GeneralStatement is bound with no Nothing branch, like the product code above. No Size
          ' is given for this VarChar parameter, and this method does no length check. The
          ' column's declared size on the server decides whether a long statement is accepted.
          objCommand.Parameters.Add("@fldProductGeneralStatement", SqlDbType.VarChar).Value = strfldProductGeneralStatement
          ' Description is the last of the values bound without a branch. The Add calls follow the
          ' column list, but a text command binds parameters by name. Their order here only makes
          ' the list easier to check against the SQL. A misspelt name, not a misplaced line, is
          ' what breaks the insert.
          objCommand.Parameters.Add("@fldProductDescription", SqlDbType.VarChar).Value = strfldProductDescription

          ' Every optional value follows this pattern. A Nullable that is Nothing boxes to a null
          ' reference, and a parameter with a null Value counts as not supplied. DBNull.Value is
          ' what writes SQL NULL. When set, the Nullable boxes to its plain Decimal.
          If (decfldProductFixWeight Is Nothing) Then
            ' The SqlDbType is given on the NULL branch too, so the NULL goes out as a typed money
            ' parameter. If the column does not allow NULL, the server rejects the row, and the
            ' general handler wraps that error.
            objCommand.Parameters.Add("@fldProductFixWeight", SqlDbType.Money).Value = DBNull.Value
          Else
            ' Money keeps four decimal places. A weight of 1.23456 therefore cannot be stored in
            ' full, and no more than four decimals survive in any Money column here. A value
            ' outside the Money range fails the whole insert.
            objCommand.Parameters.Add("@fldProductFixWeight", SqlDbType.Money).Value = decfldProductFixWeight
          End If

          ' Min, fixed and max weights are tested one by one. Nothing checks that the minimum is
          ' not above the maximum, so a call with min 5.0 and max 2.0 stores both values as given.
          If (decfldProductMinWeight Is Nothing) Then
            ' The minimum weight becomes NULL whenever its own argument is Nothing, whatever the
            ' fixed and maximum weights hold.
            objCommand.Parameters.Add("@fldProductMinWeight", SqlDbType.Money).Value = DBNull.Value
          Else
            ' Negative values are not rejected here. A minimum weight of -0.5 is passed to the
            ' server unchanged.
            objCommand.Parameters.Add("@fldProductMinWeight", SqlDbType.Money).Value = decfldProductMinWeight
          End If

          ' Because each weight is tested on its own, the three columns can end up in any mix. For
          ' example, the fixed weight can be NULL while min is 1.5 and max is 2.0.
          If (decfldProductMaxWeight Is Nothing) Then
            objCommand.Parameters.Add("@fldProductMaxWeight", SqlDbType.Money).Value = DBNull.Value
          Else
            ' The maximum is stored as passed, with no comparison against the fixed weight.
            objCommand.Parameters.Add("@fldProductMaxWeight", SqlDbType.Money).Value = decfldProductMaxWeight
          End If

          ' SmallInt matches Short, so the Short parameter type already limits the value to -32768
          ' to 32767.
          If (shtfldProductMSAGrade Is Nothing) Then
            ' The NULL branch uses SmallInt as well, so the parameter type is the same whichever
            ' branch runs.
            objCommand.Parameters.Add("@fldProductMSAGrade", SqlDbType.SmallInt).Value = DBNull.Value
          Else
            ' The boxed Short is sent unchanged. No list of permitted grade values is checked in
            ' this method.
            objCommand.Parameters.Add("@fldProductMSAGrade", SqlDbType.SmallInt).Value = shtfldProductMSAGrade
          End If

          ' Only Nothing becomes NULL. An empty string is stored as an empty string, so "no value"
          ' and "blank" stay distinct in this column and in every optional string below.
          If (strfldProductHungStyle Is Nothing) Then
            ' NULL here only means the argument was Nothing. A caller that wants blank input
            ' treated as missing must turn it into Nothing before calling.
            objCommand.Parameters.Add("@fldProductHungStyle", SqlDbType.VarChar).Value = DBNull.Value
          Else
            ' The string is stored exactly as given, with leading and trailing spaces kept.
            ' Nothing is trimmed or cased.
            objCommand.Parameters.Add("@fldProductHungStyle", SqlDbType.VarChar).Value = strfldProductHungStyle
          End If

          ' The MSA grade IDs are plain Long, not Nullable. Every call writes a number into these
          ' six columns, and this method can never store NULL in them.
          objCommand.Parameters.Add("@fldMSAGrillGradeID", SqlDbType.BigInt).Value = lngfldMSAGrillGradeID
          ' A Long that the caller left at its default of 0 is written as 0. This method does not
          ' check whether a grade ID matches any existing grade row.
          objCommand.Parameters.Add("@fldMSACornGradeID", SqlDbType.BigInt).Value = lngfldMSACornGradeID
          ' All six grade IDs share the type Long. If two arguments are swapped at the call site,
          ' the values land in the wrong columns with no error from the compiler or from this
          ' method.
          objCommand.Parameters.Add("@fldMSARoastGradeID", SqlDbType.BigInt).Value = lngfldMSARoastGradeID
          objCommand.Parameters.Add("@fldMSAStirFryGradeID", SqlDbType.BigInt).Value = lngfldMSAStirFryGradeID
          objCommand.Parameters.Add("@fldMSASlowCookGradeID", SqlDbType.BigInt).Value = lngfldMSASlowCookGradeID
          ' The thin-slice grade is the last of the first six Long IDs. The other two grade IDs
          ' are bound much further down, after the export flag.
          objCommand.Parameters.Add("@fldMSAThinSliceGradeID", SqlDbType.BigInt).Value = lngfldMSAThinSliceGradeID

          ' Active is nullable, unlike EnterPieces below, so a row can be stored with this flag
          ' NULL.
          If (blnfldProductActive Is Nothing) Then
            ' Passing Nothing for Active stores NULL rather than True or False. Code that reads
            ' the row must handle that third state.
            objCommand.Parameters.Add("@fldProductActive", SqlDbType.Bit).Value = DBNull.Value
          Else
            ' True is sent as bit 1 and False as bit 0.
            objCommand.Parameters.Add("@fldProductActive", SqlDbType.Bit).Value = blnfldProductActive
          End If

          ' EnterPieces and UseExpiry are plain Boolean, so they are always written as 1 or 0,
          ' never NULL.
          objCommand.Parameters.Add("@fldProductEnterPieces", SqlDbType.Bit).Value = blnfldProductEnterPieces

          If (decfldProductPrice Is Nothing) Then
            ' A missing price is stored as NULL. A price of 0 is different: it takes the Else
            ' branch and is stored as 0.
            objCommand.Parameters.Add("@fldProductPrice", SqlDbType.Money).Value = DBNull.Value
          Else
            ' No rounding is done here. A price of 12.345 is sent as given, and its three decimals
            ' fit within Money.
            objCommand.Parameters.Add("@fldProductPrice", SqlDbType.Money).Value = decfldProductPrice
          End If
          ' UseExpiry takes a plain Boolean, so it has no NULL branch.
          objCommand.Parameters.Add("@fldProductUseExpiry", SqlDbType.Bit).Value = blnfldProductUseExpiry

          If (decfldProductTareWeight Is Nothing) Then
            ' A missing tare is stored as NULL, not as zero. Any later arithmetic on this column
            ' has to handle NULL on its own.
            objCommand.Parameters.Add("@fldProductTareWeight", SqlDbType.Money).Value = DBNull.Value
          Else
            ' The tare is not compared with the product weights. A tare larger than the fixed
            ' weight is stored as given.
            objCommand.Parameters.Add("@fldProductTareWeight", SqlDbType.Money).Value = decfldProductTareWeight
          End If

          If (intfldProductTypeID Is Nothing) Then
            ' Int matches Integer, so any Integer value fits the parameter. No lookup in this
            ' method confirms that the type ID exists.
            objCommand.Parameters.Add("@fldProductTypeID", SqlDbType.Int).Value = DBNull.Value
          Else
            objCommand.Parameters.Add("@fldProductTypeID", SqlDbType.Int).Value = intfldProductTypeID
          End If

          If (blnfldProductTax Is Nothing) Then
            ' A Nothing tax flag is stored as NULL, not as False. Readers cannot assume this
            ' column holds only 0 or 1.
            objCommand.Parameters.Add("@fldProductTax", SqlDbType.Bit).Value = DBNull.Value
          Else
            objCommand.Parameters.Add("@fldProductTax", SqlDbType.Bit).Value = blnfldProductTax
          End If

          If (blnfldProductWeightBase Is Nothing) Then
            ' WeightBase is not compared with EnterPieces or PiecesDependent. Any combination of
            ' these flags is written as passed.
            objCommand.Parameters.Add("@fldProductWeightBase", SqlDbType.Bit).Value = DBNull.Value
          Else
            objCommand.Parameters.Add("@fldProductWeightBase", SqlDbType.Bit).Value = blnfldProductWeightBase
          End If

          If (shtfldSpecieCode Is Nothing) Then
            ' SpecieCode follows the same SmallInt pattern as the MSA grade. Nothing becomes NULL,
            ' and a set Short is sent unchanged.
            objCommand.Parameters.Add("@fldSpecieCode", SqlDbType.SmallInt).Value = DBNull.Value
          Else
            objCommand.Parameters.Add("@fldSpecieCode", SqlDbType.SmallInt).Value = shtfldSpecieCode
          End If

          If (strfldProductPackage Is Nothing) Then
            ' The package text is stored on its own. Nothing here links it to the retail-ready
            ' package bound further down.
            objCommand.Parameters.Add("@fldProductPackage", SqlDbType.VarChar).Value = DBNull.Value
          Else
            objCommand.Parameters.Add("@fldProductPackage", SqlDbType.VarChar).Value = strfldProductPackage
          End If

          If (strfldProductGrade Is Nothing) Then
            ' This text grade is separate from the numeric MSA grade bound earlier. Neither value
            ' is derived from the other in this method.
            objCommand.Parameters.Add("@fldProductGrade", SqlDbType.VarChar).Value = DBNull.Value
          Else
            objCommand.Parameters.Add("@fldProductGrade", SqlDbType.VarChar).Value = strfldProductGrade
          End If

          If (strfldProductAccountingCode Is Nothing) Then
            ' The accounting code is stored as passed. Its format is not checked here.
            objCommand.Parameters.Add("@fldProductAccountingCode", SqlDbType.VarChar).Value = DBNull.Value
          Else
            objCommand.Parameters.Add("@fldProductAccountingCode", SqlDbType.VarChar).Value = strfldProductAccountingCode
          End If

          If (decfldProductMinLevel Is Nothing) Then
            ' MinLevel, MaxLevel and the second pair, MinLevel2 and MaxLevel2, are all written
            ' independently. No check keeps a minimum below its maximum, so MinLevel 10 with
            ' MaxLevel 4 is stored as given.
            objCommand.Parameters.Add("@fldProductMinLevel", SqlDbType.Money).Value = DBNull.Value
          Else
            objCommand.Parameters.Add("@fldProductMinLevel", SqlDbType.Money).Value = decfldProductMinLevel
          End If

          If (decfldProductValue Is Nothing) Then
            ' Value is another Money column with its own Nothing test. It is not calculated from
            ' the price or level here.
            objCommand.Parameters.Add("@fldProductValue", SqlDbType.Money).Value = DBNull.Value
          Else
            objCommand.Parameters.Add("@fldProductValue", SqlDbType.Money).Value = decfldProductValue
          End If

          If (decfldProductLevel Is Nothing) Then
            ' Level is sent as Money, so a fractional value such as 12.5 keeps its fraction
            ' instead of being rounded to a whole number.
            objCommand.Parameters.Add("@fldProductLevel", SqlDbType.Money).Value = DBNull.Value
          Else
            objCommand.Parameters.Add("@fldProductLevel", SqlDbType.Money).Value = decfldProductLevel
          End If

          If (intfldProductPieces Is Nothing) Then
            ' Pieces is Int, so the Integer argument already rules out fractional counts. Negative
            ' counts are not rejected here.
            objCommand.Parameters.Add("@fldProductPieces", SqlDbType.Int).Value = DBNull.Value
          Else
            objCommand.Parameters.Add("@fldProductPieces", SqlDbType.Int).Value = intfldProductPieces
          End If

          If (decfldProductLevelWeight Is Nothing) Then
            ' LevelWeight is not derived from Level or Pieces. All three columns take only what
            ' the caller passes.
            objCommand.Parameters.Add("@fldProductLevelWeight", SqlDbType.Money).Value = DBNull.Value
          Else
            objCommand.Parameters.Add("@fldProductLevelWeight", SqlDbType.Money).Value = decfldProductLevelWeight
          End If

          If (decfldProductMaxLevel2 Is Nothing) Then
            objCommand.Parameters.Add("@fldProductMaxLevel2", SqlDbType.Money).Value = DBNull.Value
          Else
            ' MaxLevel2 is bound before its partner MinLevel2, but binding by name makes that
            ' order irrelevant.
            objCommand.Parameters.Add("@fldProductMaxLevel2", SqlDbType.Money).Value = decfldProductMaxLevel2
          End If

          ' A Date that is set, even a very old one, takes the Else branch. Only Nothing avoids
          ' sending a date to the server.
          If (dtfldProductLastWarning Is Nothing) Then
            ' SqlDbType.DateTime covers a narrower range than .NET Date, and it stores time to
            ' roughly 3 ms steps. A default Date, such as Date.MinValue, falls outside that range
            ' and makes the insert fail. Pass Nothing when there is no date.
            objCommand.Parameters.Add("@fldProductLastWarning", SqlDbType.DateTime).Value = DBNull.Value
          Else
            ' No time-zone conversion is made. The Date's clock value is sent as it stands,
            ' whatever its Kind.
            objCommand.Parameters.Add("@fldProductLastWarning", SqlDbType.DateTime).Value = dtfldProductLastWarning
          End If

          If (blnfldProductTriger Is Nothing) Then
            ' The parameter name here must match the VALUES entry character for character. If they
            ' differ, the VALUES entry has no value, and the command fails.
            objCommand.Parameters.Add("@fldProductTriger", SqlDbType.Bit).Value = DBNull.Value
          Else
            objCommand.Parameters.Add("@fldProductTriger", SqlDbType.Bit).Value = blnfldProductTriger
          End If

          If (blnfldProductNonInventory Is Nothing) Then
            ' NonInventory is a nullable Bit like the other optional flags, so it can be stored as
            ' NULL, 0 or 1.
            objCommand.Parameters.Add("@fldProductNonInventory", SqlDbType.Bit).Value = DBNull.Value
          Else
            objCommand.Parameters.Add("@fldProductNonInventory", SqlDbType.Bit).Value = blnfldProductNonInventory
          End If

          If (dtfldProductLastPrint Is Nothing) Then
            ' LastPrint is handled like LastWarning. Nothing becomes NULL, and a set Date must
            ' fall within the DateTime range.
            objCommand.Parameters.Add("@fldProductLastPrint", SqlDbType.DateTime).Value = DBNull.Value
          Else
            ' Both dates come from the caller. This method never fills in the current time.
            objCommand.Parameters.Add("@fldProductLastPrint", SqlDbType.DateTime).Value = dtfldProductLastPrint
          End If

          ' The level-days values are stored as text exactly as passed. No format is checked here.
          If (strfldProductLevelDays2 Is Nothing) Then
            ' LevelDays2 is bound before LevelDays, following the column list. Each one is tested
            ' for Nothing on its own.
            objCommand.Parameters.Add("@fldProductLevelDays2", SqlDbType.VarChar).Value = DBNull.Value
          Else
            objCommand.Parameters.Add("@fldProductLevelDays2", SqlDbType.VarChar).Value = strfldProductLevelDays2
          End If

          If (strfldProductLevelDays Is Nothing) Then
            ' Text such as a list of day names is stored unparsed, so whatever reads this column
            ' must do the parsing.
            objCommand.Parameters.Add("@fldProductLevelDays", SqlDbType.VarChar).Value = DBNull.Value
          Else
            objCommand.Parameters.Add("@fldProductLevelDays", SqlDbType.VarChar).Value = strfldProductLevelDays
          End If

          If (decfldProductMaxLevel Is Nothing) Then
            objCommand.Parameters.Add("@fldProductMaxLevel", SqlDbType.Money).Value = DBNull.Value
          Else
            ' MaxLevel is written as given and is not compared with MinLevel, which was bound
            ' earlier.
            objCommand.Parameters.Add("@fldProductMaxLevel", SqlDbType.Money).Value = decfldProductMaxLevel
          End If

          If (decfldProductMinLevel2 Is Nothing) Then
            objCommand.Parameters.Add("@fldProductMinLevel2", SqlDbType.Money).Value = DBNull.Value
          Else
            ' MinLevel2 completes the second level pair. Like the first pair, it is not checked
            ' against its maximum.
            objCommand.Parameters.Add("@fldProductMinLevel2", SqlDbType.Money).Value = decfldProductMinLevel2
          End If

          If (blnfldProductCounter Is Nothing) Then
            ' Counter is a nullable Bit. Nothing stores NULL, distinct from False.
            objCommand.Parameters.Add("@fldProductCounter", SqlDbType.Bit).Value = DBNull.Value
          Else
            objCommand.Parameters.Add("@fldProductCounter", SqlDbType.Bit).Value = blnfldProductCounter
          End If

          If (intfldProductShelfSize Is Nothing) Then
            ' ShelfSize is an Int, so a value of 0 is stored as 0, not NULL.
            objCommand.Parameters.Add("@fldProductShelfSize", SqlDbType.Int).Value = DBNull.Value
          Else
            objCommand.Parameters.Add("@fldProductShelfSize", SqlDbType.Int).Value = intfldProductShelfSize
          End If

          If (intfldProductPicked Is Nothing) Then
            ' Picked is an Int count and is separate from PickedTarget further down. Neither is
            ' updated from the other here.
            objCommand.Parameters.Add("@fldProductPicked", SqlDbType.Int).Value = DBNull.Value
          Else
            objCommand.Parameters.Add("@fldProductPicked", SqlDbType.Int).Value = intfldProductPicked
          End If

          ' LocationID and CategoryID are BigInt, matching the Long parameters.
          If (lngfldProductLocationID Is Nothing) Then
            ' A missing location is stored as NULL. No check confirms that a given location ID
            ' exists.
            objCommand.Parameters.Add("@fldProductLocationID", SqlDbType.BigInt).Value = DBNull.Value
          Else
            objCommand.Parameters.Add("@fldProductLocationID", SqlDbType.BigInt).Value = lngfldProductLocationID
          End If

          If (strfldProductCustCode Is Nothing) Then
            ' The customer code is stored as given. This method does not check it for uniqueness.
            objCommand.Parameters.Add("@fldProductCustCode", SqlDbType.VarChar).Value = DBNull.Value
          Else
            objCommand.Parameters.Add("@fldProductCustCode", SqlDbType.VarChar).Value = strfldProductCustCode
          End If

          If (decfldProductPackets Is Nothing) Then
            ' Packets and Packed are Money rather than Int, so fractional values such as 2.5 are
            ' kept.
            objCommand.Parameters.Add("@fldProductPackets", SqlDbType.Money).Value = DBNull.Value
          Else
            objCommand.Parameters.Add("@fldProductPackets", SqlDbType.Money).Value = decfldProductPackets
          End If

          If (decfldProductPacked Is Nothing) Then
            objCommand.Parameters.Add("@fldProductPacked", SqlDbType.Money).Value = DBNull.Value
          Else
            objCommand.Parameters.Add("@fldProductPacked", SqlDbType.Money).Value = decfldProductPacked
          End If

          If (strfldProductNutritionAllergens Is Nothing) Then
            ' Allergen text is stored as one string. Any list inside it is kept verbatim and not
            ' split here.
            objCommand.Parameters.Add("@fldProductNutritionAllergens", SqlDbType.VarChar).Value = DBNull.Value
          Else
            objCommand.Parameters.Add("@fldProductNutritionAllergens", SqlDbType.VarChar).Value = strfldProductNutritionAllergens
          End If

          If (strfldProductNutritionIngredients Is Nothing) Then
            ' Ingredients, like allergens, go through VarChar, so this text is non-Unicode when it
            ' reaches the server.
            objCommand.Parameters.Add("@fldProductNutritionIngredients", SqlDbType.VarChar).Value = DBNull.Value
          Else
            objCommand.Parameters.Add("@fldProductNutritionIngredients", SqlDbType.VarChar).Value = strfldProductNutritionIngredients
          End If

          If (decfldProductNutritionPotassium Is Nothing) Then
            ' Each nutrition value from potassium through serves is independent. A call can set
            ' sodium and leave every other nutrient NULL.
            objCommand.Parameters.Add("@fldProductNutritionPotassium", SqlDbType.Money).Value = DBNull.Value
          Else
            objCommand.Parameters.Add("@fldProductNutritionPotassium", SqlDbType.Money).Value = decfldProductNutritionPotassium
          End If

          If (decfldProductNutritionSodium Is Nothing) Then
            objCommand.Parameters.Add("@fldProductNutritionSodium", SqlDbType.Money).Value = DBNull.Value
          Else
            objCommand.Parameters.Add("@fldProductNutritionSodium", SqlDbType.Money).Value = decfldProductNutritionSodium
          End If

          If (decfldProductNutritionSugars Is Nothing) Then
            objCommand.Parameters.Add("@fldProductNutritionSugars", SqlDbType.Money).Value = DBNull.Value
          Else
            objCommand.Parameters.Add("@fldProductNutritionSugars", SqlDbType.Money).Value = decfldProductNutritionSugars
          End If

          If (decfldProductNutritionCarbTotal Is Nothing) Then
            objCommand.Parameters.Add("@fldProductNutritionCarbTotal", SqlDbType.Money).Value = DBNull.Value
          Else
            objCommand.Parameters.Add("@fldProductNutritionCarbTotal", SqlDbType.Money).Value = decfldProductNutritionCarbTotal
          End If

          If (decfldProductNutritionFat Is Nothing) Then
            ' Fat and FatTotal are bound from separate arguments. This method does not check that
            ' they agree.
            objCommand.Parameters.Add("@fldProductNutritionFat", SqlDbType.Money).Value = DBNull.Value
          Else
            objCommand.Parameters.Add("@fldProductNutritionFat", SqlDbType.Money).Value = decfldProductNutritionFat
          End If

          If (decfldProductNutritionProtein Is Nothing) Then
            objCommand.Parameters.Add("@fldProductNutritionProtein", SqlDbType.Money).Value = DBNull.Value
          Else
            objCommand.Parameters.Add("@fldProductNutritionProtein", SqlDbType.Money).Value = decfldProductNutritionProtein
          End If

          If (decfldProductNutritionEnergy Is Nothing) Then
            ' Energy is stored as given. It is not computed here from fat, protein or
            ' carbohydrate.
            objCommand.Parameters.Add("@fldProductNutritionEnergy", SqlDbType.Money).Value = DBNull.Value
          Else
            objCommand.Parameters.Add("@fldProductNutritionEnergy", SqlDbType.Money).Value = decfldProductNutritionEnergy
          End If

          If (decfldProductNutritionSize Is Nothing) Then
            objCommand.Parameters.Add("@fldProductNutritionSize", SqlDbType.Money).Value = DBNull.Value
          Else
            objCommand.Parameters.Add("@fldProductNutritionSize", SqlDbType.Money).Value = decfldProductNutritionSize
          End If

          If (decfldProductNutritionServes Is Nothing) Then
            ' Serves is Money, so a fractional serving count such as 2.5 is kept.
            objCommand.Parameters.Add("@fldProductNutritionServes", SqlDbType.Money).Value = DBNull.Value
          Else
            objCommand.Parameters.Add("@fldProductNutritionServes", SqlDbType.Money).Value = decfldProductNutritionServes
          End If

          If (lngfldProductCategoryID Is Nothing) Then
            ' CategoryID sits among the nutrition values in the parameter list, but it is sent as
            ' BigInt to match its Long argument.
            objCommand.Parameters.Add("@fldProductCategoryID", SqlDbType.BigInt).Value = DBNull.Value
          Else
            objCommand.Parameters.Add("@fldProductCategoryID", SqlDbType.BigInt).Value = lngfldProductCategoryID
          End If

          If (decfldProductNutritionFatTotal Is Nothing) Then
            ' FatTotal sits apart from the other nutrition columns in both lists. Binding by name
            ' still puts it in its own column.
            objCommand.Parameters.Add("@fldProductNutritionFatTotal", SqlDbType.Money).Value = DBNull.Value
          Else
            objCommand.Parameters.Add("@fldProductNutritionFatTotal", SqlDbType.Money).Value = decfldProductNutritionFatTotal
          End If

          If (strfldProductCustom3 Is Nothing) Then
            ' Custom3, 2 and 1 come in that order in the signature, but each is bound by name. The
            ' descending order has no effect on which column a value reaches.
            objCommand.Parameters.Add("@fldProductCustom3", SqlDbType.VarChar).Value = DBNull.Value
          Else
            objCommand.Parameters.Add("@fldProductCustom3", SqlDbType.VarChar).Value = strfldProductCustom3
          End If

          If (strfldProductCustom2 Is Nothing) Then
            objCommand.Parameters.Add("@fldProductCustom2", SqlDbType.VarChar).Value = DBNull.Value
          Else
            objCommand.Parameters.Add("@fldProductCustom2", SqlDbType.VarChar).Value = strfldProductCustom2
          End If

          If (strfldProductCustom1 Is Nothing) Then
            objCommand.Parameters.Add("@fldProductCustom1", SqlDbType.VarChar).Value = DBNull.Value
          Else
            objCommand.Parameters.Add("@fldProductCustom1", SqlDbType.VarChar).Value = strfldProductCustom1
          End If

          If (strfldProductCustomText2 Is Nothing) Then
            ' CustomText2 comes before CustomText1, and the same name-based binding applies, so
            ' the two cannot be crossed here.
            objCommand.Parameters.Add("@fldProductCustomText2", SqlDbType.VarChar).Value = DBNull.Value
          Else
            objCommand.Parameters.Add("@fldProductCustomText2", SqlDbType.VarChar).Value = strfldProductCustomText2
          End If

          If (strfldProductCustomText1 Is Nothing) Then
            objCommand.Parameters.Add("@fldProductCustomText1", SqlDbType.VarChar).Value = DBNull.Value
          Else
            objCommand.Parameters.Add("@fldProductCustomText1", SqlDbType.VarChar).Value = strfldProductCustomText1
          End If

          If (decfldProductPackedWeight Is Nothing) Then
            ' PackedWeight is separate from the Packed quantity above. The two are not checked
            ' against each other.
            objCommand.Parameters.Add("@fldProductPackedWeight", SqlDbType.Money).Value = DBNull.Value
          Else
            objCommand.Parameters.Add("@fldProductPackedWeight", SqlDbType.Money).Value = decfldProductPackedWeight
          End If

          If (decfldPriceRetailCost Is Nothing) Then
            ' Cost is not compared with any retail price. A price below cost is stored without
            ' complaint.
            objCommand.Parameters.Add("@fldPriceRetailCost", SqlDbType.Money).Value = DBNull.Value
          Else
            objCommand.Parameters.Add("@fldPriceRetailCost", SqlDbType.Money).Value = decfldPriceRetailCost
          End If

          If (decfldPriceRetailPrice1 Is Nothing) Then
            ' Retail prices 1 to 10 are each optional on their own. Price 3 can be NULL while
            ' prices 2 and 4 are set.
            objCommand.Parameters.Add("@fldPriceRetailPrice1", SqlDbType.Money).Value = DBNull.Value
          Else
            objCommand.Parameters.Add("@fldPriceRetailPrice1", SqlDbType.Money).Value = decfldPriceRetailPrice1
          End If

          If (decfldPriceRetailPrice2 Is Nothing) Then
            objCommand.Parameters.Add("@fldPriceRetailPrice2", SqlDbType.Money).Value = DBNull.Value
          Else
            objCommand.Parameters.Add("@fldPriceRetailPrice2", SqlDbType.Money).Value = decfldPriceRetailPrice2
          End If

          If (decfldPriceRetailPrice3 Is Nothing) Then
            objCommand.Parameters.Add("@fldPriceRetailPrice3", SqlDbType.Money).Value = DBNull.Value
          Else
            objCommand.Parameters.Add("@fldPriceRetailPrice3", SqlDbType.Money).Value = decfldPriceRetailPrice3
          End If

          If (decfldPriceRetailPrice4 Is Nothing) Then
            objCommand.Parameters.Add("@fldPriceRetailPrice4", SqlDbType.Money).Value = DBNull.Value
          Else
            objCommand.Parameters.Add("@fldPriceRetailPrice4", SqlDbType.Money).Value = decfldPriceRetailPrice4
          End If

          If (decfldPriceRetailPrice5 Is Nothing) Then
            objCommand.Parameters.Add("@fldPriceRetailPrice5", SqlDbType.Money).Value = DBNull.Value
          Else
            objCommand.Parameters.Add("@fldPriceRetailPrice5", SqlDbType.Money).Value = decfldPriceRetailPrice5
          End If

          If (decfldPriceRetailPrice6 Is Nothing) Then
            objCommand.Parameters.Add("@fldPriceRetailPrice6", SqlDbType.Money).Value = DBNull.Value
          Else
            ' Price 6 is the last of the first price block. Prices 7 to 10 are bound further down,
            ' after PiecesDependent.
            objCommand.Parameters.Add("@fldPriceRetailPrice6", SqlDbType.Money).Value = decfldPriceRetailPrice6
          End If

          If (strfldProductRetailReadyDescription Is Nothing) Then
            ' The retail-ready description is separate from the main description. Nothing here
            ' copies one into the other.
            objCommand.Parameters.Add("@fldProductRetailReadyDescription", SqlDbType.VarChar).Value = DBNull.Value
          Else
            objCommand.Parameters.Add("@fldProductRetailReadyDescription", SqlDbType.VarChar).Value = strfldProductRetailReadyDescription
          End If

          If (strfldProductRetailReadyPackage Is Nothing) Then
            ' A missing retail-ready package is stored as NULL, whatever the main package column
            ' holds.
            objCommand.Parameters.Add("@fldProductRetailReadyPackage", SqlDbType.VarChar).Value = DBNull.Value
          Else
            objCommand.Parameters.Add("@fldProductRetailReadyPackage", SqlDbType.VarChar).Value = strfldProductRetailReadyPackage
          End If

          If (intfldProductPickedTarget Is Nothing) Then
            ' The picked target is a whole-number count. Its weight counterpart, bound next, is
            ' Money, and the two are not checked against each other.
            objCommand.Parameters.Add("@fldProductPickedTarget", SqlDbType.Int).Value = DBNull.Value
          Else
            objCommand.Parameters.Add("@fldProductPickedTarget", SqlDbType.Int).Value = intfldProductPickedTarget
          End If

          If (decfldProductPickedTargetWeight Is Nothing) Then
            objCommand.Parameters.Add("@fldProductPickedTargetWeight", SqlDbType.Money).Value = DBNull.Value
          Else
            objCommand.Parameters.Add("@fldProductPickedTargetWeight", SqlDbType.Money).Value = decfldProductPickedTargetWeight
          End If

          If (decfldProductRetailReadyFixWeight Is Nothing) Then
            ' The retail-ready fixed weight is separate from the fixed weight bound near the top.
            ' Both are optional on their own.
            objCommand.Parameters.Add("@fldProductRetailReadyFixWeight", SqlDbType.Money).Value = DBNull.Value
          Else
            objCommand.Parameters.Add("@fldProductRetailReadyFixWeight", SqlDbType.Money).Value = decfldProductRetailReadyFixWeight
          End If

          If (blnfldProductPiecesDependent Is Nothing) Then
            ' PiecesDependent is a nullable Bit. It is not tied to EnterPieces, which is always
            ' written as 0 or 1.
            objCommand.Parameters.Add("@fldProductPiecesDependent", SqlDbType.Bit).Value = DBNull.Value
          Else
            objCommand.Parameters.Add("@fldProductPiecesDependent", SqlDbType.Bit).Value = blnfldProductPiecesDependent
          End If

          If (decfldPriceRetailPrice7 Is Nothing) Then
            ' Prices 7 to 10 come later in the signature than 1 to 6. Because binding is by name,
            ' their position does not change which column they fill.
            objCommand.Parameters.Add("@fldPriceRetailPrice7", SqlDbType.Money).Value = DBNull.Value
          Else
            objCommand.Parameters.Add("@fldPriceRetailPrice7", SqlDbType.Money).Value = decfldPriceRetailPrice7
          End If

          If (decfldPriceRetailPrice8 Is Nothing) Then
            objCommand.Parameters.Add("@fldPriceRetailPrice8", SqlDbType.Money).Value = DBNull.Value
          Else
            objCommand.Parameters.Add("@fldPriceRetailPrice8", SqlDbType.Money).Value = decfldPriceRetailPrice8
          End If

          If (decfldPriceRetailPrice9 Is Nothing) Then
            objCommand.Parameters.Add("@fldPriceRetailPrice9", SqlDbType.Money).Value = DBNull.Value
          Else
            objCommand.Parameters.Add("@fldPriceRetailPrice9", SqlDbType.Money).Value = decfldPriceRetailPrice9
          End If

          If (decfldPriceRetailPrice10 Is Nothing) Then
            objCommand.Parameters.Add("@fldPriceRetailPrice10", SqlDbType.Money).Value = DBNull.Value
          Else
            objCommand.Parameters.Add("@fldPriceRetailPrice10", SqlDbType.Money).Value = decfldPriceRetailPrice10
          End If

          If (blnfldProductHideReplenishment Is Nothing) Then
            ' HideReplenishment is stored as NULL, 0 or 1, exactly as the caller passes it.
            objCommand.Parameters.Add("@fldProductHideReplenishment", SqlDbType.Bit).Value = DBNull.Value
          Else
            objCommand.Parameters.Add("@fldProductHideReplenishment", SqlDbType.Bit).Value = blnfldProductHideReplenishment
          End If

          If (intfldProductWarningDays Is Nothing) Then
            ' WarningDays is Int, so a negative number of days is not rejected here.
            objCommand.Parameters.Add("@fldProductWarningDays", SqlDbType.Int).Value = DBNull.Value
          Else
            objCommand.Parameters.Add("@fldProductWarningDays", SqlDbType.Int).Value = intfldProductWarningDays
          End If

          If (blnfldProductFrozen Is Nothing) Then
            ' Frozen and Export are independent flags, and any combination is written as passed.
            objCommand.Parameters.Add("@fldProductFrozen", SqlDbType.Bit).Value = DBNull.Value
          Else
            objCommand.Parameters.Add("@fldProductFrozen", SqlDbType.Bit).Value = blnfldProductFrozen
          End If

          If (blnfldProductExport Is Nothing) Then
            objCommand.Parameters.Add("@fldProductExport", SqlDbType.Bit).Value = DBNull.Value
          Else
            objCommand.Parameters.Add("@fldProductExport", SqlDbType.Bit).Value = blnfldProductExport
          End If

          ' These two grade IDs are plain Long like the ones above. They are always written as a
          ' number, never NULL.
          objCommand.Parameters.Add("@fldMSAShabuShabuGradeID", SqlDbType.BigInt).Value = lngfldMSAShabuShabuGradeID
          ' Like the other grade IDs, an unset Long here is stored as 0.
          objCommand.Parameters.Add("@fldMSAYakinikuGradeID", SqlDbType.BigInt).Value = lngfldMSAYakinikuGradeID

          ' IsSynch is nullable, so three states can be stored: NULL, 0 or 1.
          If (blnProductIsSynch Is Nothing) Then
            objCommand.Parameters.Add("@ProductIsSynch", SqlDbType.Bit).Value = DBNull.Value
          Else
            ' A set value is sent as bit 1 or bit 0.
            objCommand.Parameters.Add("@ProductIsSynch", SqlDbType.Bit).Value = blnProductIsSynch
          End If

          If (strProductLabel Is Nothing) Then
            ' ProductLabel is the only NVarChar parameter. The other text parameters are VarChar,
            ' which is non-Unicode, so characters outside the column's code page may not survive
            ' there. Only this column holds any character.
            objCommand.Parameters.Add("@ProductLabel", SqlDbType.NVarChar).Value = DBNull.Value
          Else
            ' No Size is set, so the label is sent at its own length as Unicode text.
            objCommand.Parameters.Add("@ProductLabel", SqlDbType.NVarChar).Value = strProductLabel
          End If

          ' ProductMinPrice and ProductPrice2 use Decimal, not Money, unlike the other prices. No
          ' Precision or Scale is set, so SqlClient takes them from the value sent. The server
          ' then converts the value to the column's type, and it can fail on overflow.
          If (decProductMinPrice Is Nothing) Then
            ' A minimum price is not compared with any other price. A minimum above the main price
            ' is stored as given.
            objCommand.Parameters.Add("@ProductMinPrice", SqlDbType.Decimal).Value = DBNull.Value
          Else
            ' The scale follows the value: 9.99 goes out with scale 2 and 9.999 with scale 3. The
            ' server then fits the value to the column's own precision and scale.
            objCommand.Parameters.Add("@ProductMinPrice", SqlDbType.Decimal).Value = decProductMinPrice
          End If

          If (decProductPrice2 Is Nothing) Then
            objCommand.Parameters.Add("@ProductPrice2", SqlDbType.Decimal).Value = DBNull.Value
          Else
            ' ProductPrice2 is a different column from fldPriceRetailPrice2. They are bound from
            ' different arguments, and nothing here keeps them equal.
            objCommand.Parameters.Add("@ProductPrice2", SqlDbType.Decimal).Value = decProductPrice2
          End If

          If (strfldProductCustom4 Is Nothing) Then
            ' Custom4 and Custom5 come after the columns without the fld prefix, but they follow
            ' the same Nothing-to-NULL rule as Custom1 to 3.
            objCommand.Parameters.Add("@fldProductCustom4", SqlDbType.VarChar).Value = DBNull.Value
          Else
            objCommand.Parameters.Add("@fldProductCustom4", SqlDbType.VarChar).Value = strfldProductCustom4
          End If

          If (strfldProductCustom5 Is Nothing) Then
            objCommand.Parameters.Add("@fldProductCustom5", SqlDbType.VarChar).Value = DBNull.Value
          Else
            objCommand.Parameters.Add("@fldProductCustom5", SqlDbType.VarChar).Value = strfldProductCustom5
          End If

          If (strProductPosForeColor Is Nothing) Then
            ' The colours use Char, a fixed-length type. No Size is set, so the length sent
            ' follows the string passed in. Nothing becomes NULL, and an empty string is sent as
            ' it is.
            objCommand.Parameters.Add("@ProductPosForeColor", SqlDbType.Char).Value = DBNull.Value
          Else
            ' The colour text is not parsed or checked, so any string is passed to the server as
            ' given.
            objCommand.Parameters.Add("@ProductPosForeColor", SqlDbType.Char).Value = strProductPosForeColor
          End If

          If (strProductPosBackColor Is Nothing) Then
            objCommand.Parameters.Add("@ProductPosBackColor", SqlDbType.Char).Value = DBNull.Value
          Else
            ' Fore and back colours are tested separately, so either can be NULL while the other
            ' is set.
            objCommand.Parameters.Add("@ProductPosBackColor", SqlDbType.Char).Value = strProductPosBackColor
          End If

          ' The sort order is stored as passed. Nothing here keeps it unique among products.
          If (intProductPosSortOrder Is Nothing) Then
            ' Nothing stores NULL, which is distinct from a sort order of 0.
            objCommand.Parameters.Add("@ProductPosSortOrder", SqlDbType.Int).Value = DBNull.Value
          Else
            objCommand.Parameters.Add("@ProductPosSortOrder", SqlDbType.Int).Value = intProductPosSortOrder
          End If

          ' The affected-row count is not read, and no generated key is returned. A caller that
          ' needs the new row's identity must query for it within the same transaction.
          objCommand.ExecuteNonQuery()
        End Using

      Catch e As System.Threading.ThreadAbortException
        ' ThreadAbortException gets its own handler ahead of the general one because VB tests
        ' Catch clauses in order. It is logged and rethrown unchanged with Throw, which keeps its
        ' stack. It is never wrapped in an ApplicationException. The runtime would re-raise it at
        ' the end of the Catch block in any case.
        objTracer.Exception(e)
        ' In VB only one Catch clause of a Try runs. Once this clause rethrows, the general
        ' Exception clause below does not see the same exception.
        Throw
      Catch e As Exception
        ' The tracer is called before wrapping, so objTracer.Exception receives the original
        ' exception and not the ApplicationException built below.
        objTracer.Exception(e)
        ' Every other failure is wrapped with the original kept as InnerException. That covers a
        ' timeout, a duplicate key, a value out of range for its column, and a missing parameter.
        ' Callers that need SqlException details, such as its Number, must read InnerException.
        Throw New ApplicationException("clsDbPRODUCT.Insert: Error inserting record to table ""PRODUCT"": " & e.Message, e)
      End Try
    End Using

  End Sub

#End Region

End Class
