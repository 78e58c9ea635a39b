' Builds typed SqlParameter objects for the product columns of clsDbProduct, so that command code
' elsewhere in the class does not repeat name, type and null handling. Each Param method creates a
' fresh parameter named after its column and fixes its SqlDbType. It maps a missing value, an
' empty Nullable or a Nothing string, to DBNull.Value so the database receives SQL NULL. The
' LikeParam methods exist only for text columns; they reuse the same parameter name but carry an
' escaped copy of the text wrapped in percent signs, for substring matching. No state is shared
' between calls, so the methods can be called in any order; the parameter names only have to match
' the placeholders in whatever SQL text the caller attaches them to.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbProduct

#Region " Parameter Helper Methods "

    ''' <summary>
    ''' Sends a Boolean as SQL bit, where True is 1 and False is 0. An empty Nullable means NULL,
    ''' not False, so a caller that wants a false default must pass False explicitly.
    ''' </summary>
    Friend Shared Function ParamfldProductWeightBase(ByVal blnfldProductWeightBase As Nullable(Of Boolean)) As SqlParameter
        ' Every call returns a new object, which matters because a SqlParameter can sit in only
        ' one parameter collection at a time; build one per command rather than caching the
        ' result.
        Dim parameter As New SqlParameter
        parameter.ParameterName = "@fldProductWeightBase"
        parameter.SqlDbType = SqlDbType.Bit
        ' Testing HasValue rather than the value keeps False distinct from missing: a Nullable
        ' holding False still has a value and takes the Else branch.
        If Not blnfldProductWeightBase.HasValue Then
            parameter.Value = DBNull.Value
        Else
            ' Assigning a Nullable that has a value to the Object-typed Value boxes the underlying
            ' Boolean, so the parameter carries a plain Boolean rather than a Nullable wrapper.
            parameter.Value = blnfldProductWeightBase
        End If
        Return parameter
    End Function
    ''' <summary>
    ''' Short maps to SmallInt, which has the same 16-bit range, so every value the argument can
    ''' hold fits the column type; both -32768 and 32767 pass unchanged.
    ''' </summary>
    Friend Shared Function ParamfldSpecieCode(ByVal shtfldSpecieCode As Nullable(Of Short)) As SqlParameter
        Dim parameter As New SqlParameter
        parameter.ParameterName = "@fldSpecieCode"
        parameter.SqlDbType = SqlDbType.SmallInt
        If Not shtfldSpecieCode.HasValue Then
            parameter.Value = DBNull.Value
        Else
            parameter.Value = shtfldSpecieCode
        End If
        Return parameter
    End Function
    ''' <summary>
    ''' Only Nothing becomes NULL; an empty string is sent as an empty string. Callers that want
    ''' blank input stored as NULL must convert it first. No Size is set, so the length comes from
    ''' the value supplied.
    ''' </summary>
    Friend Shared Function ParamfldProductPackage(ByVal strfldProductPackage As String) As SqlParameter
        Dim parameter As New SqlParameter
        parameter.ParameterName = "@fldProductPackage"
        ' VarChar is a non-Unicode type, so characters outside the database's code page may not
        ' survive the round trip; the same holds for every text parameter built here.
        parameter.SqlDbType = SqlDbType.VarChar
        If strfldProductPackage Is Nothing Then
            parameter.Value = DBNull.Value
        Else
            parameter.Value = strfldProductPackage
        End If
        Return parameter
    End Function
    ''' <summary>
    ''' Builds a substring-search pattern: the text is escaped so LIKE metacharacters match
    ''' literally, then wrapped in percent signs. Unlike ParamfldProductPackage there is no Nothing
    ''' check, so the argument must hold a string or Replace throws. The name matches the equality
    ''' version, so the SQL text decides whether the value is compared with = or LIKE.
    ''' </summary>
    Friend Shared Function LikeParamfldProductPackage(ByVal strfldProductPackage As String) As SqlParameter
        Dim likeParameter As New SqlParameter()
        likeParameter.ParameterName = "@fldProductPackage"
        likeParameter.SqlDbType = SqlDbType.VarChar
        ' The order of the Replace calls matters: [ is escaped first because the later
        ' replacements insert [ characters of their own. Tracing "50%_off": the % pass gives
        ' "50[%]_off", the _ pass gives "50[%][_]off", and the wrap yields "%50[%][_]off%". Had [
        ' been escaped last, "[%]" would become "[[]%]" and the pattern would break. A closing ]
        ' needs no escape, since LIKE treats it as literal outside a bracket set.
        likeParameter.Value = ("%" _
                    + (strfldProductPackage.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") + "%"))
        ' An empty argument gives "%%", which matches every non-NULL value in the column; NULL
        ' column values never satisfy a LIKE pattern.
        Return likeParameter
    End Function
    ''' <summary>
    ''' Grade text goes out unchanged; the value is not trimmed or case-folded, so any such matching
    ''' rules are left to the database.
    ''' </summary>
    Friend Shared Function ParamfldProductGrade(ByVal strfldProductGrade As String) As SqlParameter
        Dim parameter As New SqlParameter
        parameter.ParameterName = "@fldProductGrade"
        parameter.SqlDbType = SqlDbType.VarChar
        If strfldProductGrade Is Nothing Then
            parameter.Value = DBNull.Value
        Else
            parameter.Value = strfldProductGrade
        End If
        Return parameter
    End Function
    ''' <summary>
    ''' Same escaping as the package search: "A_1" becomes "%A[_]1%", so the underscore matches only
    ''' an underscore rather than any single character.
    ''' </summary>
    Friend Shared Function LikeParamfldProductGrade(ByVal strfldProductGrade As String) As SqlParameter
        Dim likeParameter As New SqlParameter()
        likeParameter.ParameterName = "@fldProductGrade"
        likeParameter.SqlDbType = SqlDbType.VarChar
        likeParameter.Value = ("%" _
                    + (strfldProductGrade.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") + "%"))
        Return likeParameter
    End Function
    ''' <summary>
    ''' Nothing gives NULL. An empty string is stored as empty text, which a later IS NULL test will
    ''' not find.
    ''' </summary>
    Friend Shared Function ParamfldProductAccountingCode(ByVal strfldProductAccountingCode As String) As SqlParameter
        Dim parameter As New SqlParameter
        parameter.ParameterName = "@fldProductAccountingCode"
        parameter.SqlDbType = SqlDbType.VarChar
        If strfldProductAccountingCode Is Nothing Then
            parameter.Value = DBNull.Value
        Else
            parameter.Value = strfldProductAccountingCode
        End If
        Return parameter
    End Function
    ''' <summary>
    ''' Requires a non-Nothing argument. Wrapping in % on both sides means a code such as "12" also
    ''' finds "512" and "1200", not only an exact match.
    ''' </summary>
    Friend Shared Function LikeParamfldProductAccountingCode(ByVal strfldProductAccountingCode As String) As SqlParameter
        Dim likeParameter As New SqlParameter()
        likeParameter.ParameterName = "@fldProductAccountingCode"
        likeParameter.SqlDbType = SqlDbType.VarChar
        likeParameter.Value = ("%" _
                    + (strfldProductAccountingCode.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") + "%"))
        Return likeParameter
    End Function
    ''' <summary>
    ''' Decimal values are sent as SQL money, which keeps four decimal places and has a narrower
    ''' range than Decimal. Finer fractions are not kept, and a value outside the money range cannot
    ''' be sent.
    ''' </summary>
    Friend Shared Function ParamfldProductMinLevel(ByVal decfldProductMinLevel As Nullable(Of Decimal)) As SqlParameter
        Dim parameter As New SqlParameter
        parameter.ParameterName = "@fldProductMinLevel"
        parameter.SqlDbType = SqlDbType.Money
        ' Zero counts as a value: an empty Nullable gives NULL, while 0D passes the HasValue test
        ' and is stored as 0.0000.
        If Not decfldProductMinLevel.HasValue Then
            parameter.Value = DBNull.Value
        Else
            parameter.Value = decfldProductMinLevel
        End If
        Return parameter
    End Function
    ''' <summary>
    ''' Same money mapping as the other Decimal helpers; 12.34567 cannot keep its fifth decimal
    ''' digit in this column type.
    ''' </summary>
    Friend Shared Function ParamfldProductValue(ByVal decfldProductValue As Nullable(Of Decimal)) As SqlParameter
        Dim parameter As New SqlParameter
        parameter.ParameterName = "@fldProductValue"
        parameter.SqlDbType = SqlDbType.Money
        If Not decfldProductValue.HasValue Then
            parameter.Value = DBNull.Value
        Else
            parameter.Value = decfldProductValue
        End If
        Return parameter
    End Function
    ''' <summary>
    ''' An empty Nullable stores NULL here, which differs from storing 0; code reading the column
    ''' back must handle both.
    ''' </summary>
    Friend Shared Function ParamfldProductLevel(ByVal decfldProductLevel As Nullable(Of Decimal)) As SqlParameter
        Dim parameter As New SqlParameter
        parameter.ParameterName = "@fldProductLevel"
        parameter.SqlDbType = SqlDbType.Money
        If Not decfldProductLevel.HasValue Then
            parameter.Value = DBNull.Value
        Else
            parameter.Value = decfldProductLevel
        End If
        Return parameter
    End Function
    ''' <summary>
    ''' Integer maps to Int with the same 32-bit range, so no value of the argument can overflow the
    ''' column type.
    ''' </summary>
    Friend Shared Function ParamfldProductPieces(ByVal intfldProductPieces As Nullable(Of Integer)) As SqlParameter
        Dim parameter As New SqlParameter
        parameter.ParameterName = "@fldProductPieces"
        parameter.SqlDbType = SqlDbType.Int
        If Not intfldProductPieces.HasValue Then
            parameter.Value = DBNull.Value
        Else
            parameter.Value = intfldProductPieces
        End If
        Return parameter
    End Function
    ''' <summary>
    ''' Follows the same money and null rules as ParamfldProductMinLevel, under its own parameter
    ''' name.
    ''' </summary>
    Friend Shared Function ParamfldProductMinLevel2(ByVal decfldProductMinLevel2 As Nullable(Of Decimal)) As SqlParameter
        Dim parameter As New SqlParameter
        parameter.ParameterName = "@fldProductMinLevel2"
        parameter.SqlDbType = SqlDbType.Money
        If Not decfldProductMinLevel2.HasValue Then
            parameter.Value = DBNull.Value
        Else
            parameter.Value = decfldProductMinLevel2
        End If
        Return parameter
    End Function
    ''' <summary>
    ''' The maximum level is not checked against any minimum here; each value is packaged on its own
    ''' and any ordering rule lies outside these helpers.
    ''' </summary>
    Friend Shared Function ParamfldProductMaxLevel(ByVal decfldProductMaxLevel As Nullable(Of Decimal)) As SqlParameter
        Dim parameter As New SqlParameter
        parameter.ParameterName = "@fldProductMaxLevel"
        parameter.SqlDbType = SqlDbType.Money
        If Not decfldProductMaxLevel.HasValue Then
            parameter.Value = DBNull.Value
        Else
            parameter.Value = decfldProductMaxLevel
        End If
        Return parameter
    End Function
    ''' <summary>
    ''' This value is sent as text, not as a number, so "7" and "07" are distinct values to the
    ''' database.
    ''' </summary>
    Friend Shared Function ParamfldProductLevelDays(ByVal strfldProductLevelDays As String) As SqlParameter
        Dim parameter As New SqlParameter
        parameter.ParameterName = "@fldProductLevelDays"
        parameter.SqlDbType = SqlDbType.VarChar
        If strfldProductLevelDays Is Nothing Then
            parameter.Value = DBNull.Value
        Else
            parameter.Value = strfldProductLevelDays
        End If
        Return parameter
    End Function
    ''' <summary>
    ''' Requires a non-Nothing argument. Because the pattern is unanchored, searching for "1"
    ''' matches every value containing a 1 anywhere.
    ''' </summary>
    Friend Shared Function LikeParamfldProductLevelDays(ByVal strfldProductLevelDays As String) As SqlParameter
        Dim likeParameter As New SqlParameter()
        likeParameter.ParameterName = "@fldProductLevelDays"
        likeParameter.SqlDbType = SqlDbType.VarChar
        likeParameter.Value = ("%" _
                    + (strfldProductLevelDays.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") + "%"))
        Return likeParameter
    End Function
    ''' <summary>
    ''' Nothing maps to NULL; all other strings, including empty ones, are passed as given.
    ''' </summary>
    Friend Shared Function ParamfldProductLevelDays2(ByVal strfldProductLevelDays2 As String) As SqlParameter
        Dim parameter As New SqlParameter
        parameter.ParameterName = "@fldProductLevelDays2"
        parameter.SqlDbType = SqlDbType.VarChar
        If strfldProductLevelDays2 Is Nothing Then
            parameter.Value = DBNull.Value
        Else
            parameter.Value = strfldProductLevelDays2
        End If
        Return parameter
    End Function
    ''' <summary>
    ''' Same escaping and wrapping as LikeParamfldProductLevelDays, but under its own parameter
    ''' name.
    ''' </summary>
    Friend Shared Function LikeParamfldProductLevelDays2(ByVal strfldProductLevelDays2 As String) As SqlParameter
        Dim likeParameter As New SqlParameter()
        likeParameter.ParameterName = "@fldProductLevelDays2"
        likeParameter.SqlDbType = SqlDbType.VarChar
        likeParameter.Value = ("%" _
                    + (strfldProductLevelDays2.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") + "%"))
        Return likeParameter
    End Function
    ''' <summary>
    ''' SQL datetime has a later lower bound than .NET Date and rounds time to about a
    ''' three-hundredth of a second, so Date.MinValue cannot be sent and milliseconds may shift.
    ''' Pass an empty Nullable instead of a sentinel date to store NULL.
    ''' </summary>
    Friend Shared Function ParamfldProductLastPrint(ByVal dtfldProductLastPrint As Nullable(Of Date)) As SqlParameter
        Dim parameter As New SqlParameter
        parameter.ParameterName = "@fldProductLastPrint"
        parameter.SqlDbType = SqlDbType.DateTime
        If Not dtfldProductLastPrint.HasValue Then
            parameter.Value = DBNull.Value
        Else
            ' The date is sent as given, with no conversion between local and universal time; the
            ' caller decides which clock the value represents.
            parameter.Value = dtfldProductLastPrint
        End If
        Return parameter
    End Function
    ''' <summary>
    ''' An empty Nullable stores NULL and False stores 0, so the column can hold three states, and
    ''' readers must treat NULL separately.
    ''' </summary>
    Friend Shared Function ParamfldProductTriger(ByVal blnfldProductTriger As Nullable(Of Boolean)) As SqlParameter
        Dim parameter As New SqlParameter
        parameter.ParameterName = "@fldProductTriger"
        parameter.SqlDbType = SqlDbType.Bit
        If Not blnfldProductTriger.HasValue Then
            parameter.Value = DBNull.Value
        Else
            parameter.Value = blnfldProductTriger
        End If
        Return parameter
    End Function
    ''' <summary>
    ''' Same datetime rules as ParamfldProductLastPrint: empty means NULL, and precision finer than
    ''' datetime allows is rounded.
    ''' </summary>
    Friend Shared Function ParamfldProductLastWarning(ByVal dtfldProductLastWarning As Nullable(Of Date)) As SqlParameter
        Dim parameter As New SqlParameter
        parameter.ParameterName = "@fldProductLastWarning"
        parameter.SqlDbType = SqlDbType.DateTime
        If Not dtfldProductLastWarning.HasValue Then
            parameter.Value = DBNull.Value
        Else
            parameter.Value = dtfldProductLastWarning
        End If
        Return parameter
    End Function
    ''' <summary>
    ''' Sent as money like the other level values; the Decimal is not rounded here, so reducing it
    ''' to four places happens on the database side.
    ''' </summary>
    Friend Shared Function ParamfldProductMaxLevel2(ByVal decfldProductMaxLevel2 As Nullable(Of Decimal)) As SqlParameter
        Dim parameter As New SqlParameter
        parameter.ParameterName = "@fldProductMaxLevel2"
        parameter.SqlDbType = SqlDbType.Money
        If Not decfldProductMaxLevel2.HasValue Then
            parameter.Value = DBNull.Value
        Else
            parameter.Value = decfldProductMaxLevel2
        End If
        Return parameter
    End Function
    ''' <summary>
    ''' Weight travels as money, which has fixed four-place scale; a weight of 1.23456 cannot keep
    ''' all its digits.
    ''' </summary>
    Friend Shared Function ParamfldProductLevelWeight(ByVal decfldProductLevelWeight As Nullable(Of Decimal)) As SqlParameter
        Dim parameter As New SqlParameter
        parameter.ParameterName = "@fldProductLevelWeight"
        parameter.SqlDbType = SqlDbType.Money
        If Not decfldProductLevelWeight.HasValue Then
            parameter.Value = DBNull.Value
        Else
            parameter.Value = decfldProductLevelWeight
        End If
        Return parameter
    End Function
    ''' <summary>
    ''' Another three-state bit: True gives 1, False gives 0, an empty Nullable gives NULL.
    ''' </summary>
    Friend Shared Function ParamfldProductCounter(ByVal blnfldProductCounter As Nullable(Of Boolean)) As SqlParameter
        Dim parameter As New SqlParameter
        parameter.ParameterName = "@fldProductCounter"
        parameter.SqlDbType = SqlDbType.Bit
        If Not blnfldProductCounter.HasValue Then
            parameter.Value = DBNull.Value
        Else
            parameter.Value = blnfldProductCounter
        End If
        Return parameter
    End Function
    ''' <summary>
    ''' Integer to Int; negative values are not rejected here, so any range rule lies outside these
    ''' helpers.
    ''' </summary>
    Friend Shared Function ParamfldProductShelfSize(ByVal intfldProductShelfSize As Nullable(Of Integer)) As SqlParameter
        Dim parameter As New SqlParameter
        parameter.ParameterName = "@fldProductShelfSize"
        parameter.SqlDbType = SqlDbType.Int
        If Not intfldProductShelfSize.HasValue Then
            parameter.Value = DBNull.Value
        Else
            parameter.Value = intfldProductShelfSize
        End If
        Return parameter
    End Function
    ''' <summary>
    ''' Same Int mapping as the shelf size; zero is stored as 0, not NULL.
    ''' </summary>
    Friend Shared Function ParamfldProductPicked(ByVal intfldProductPicked As Nullable(Of Integer)) As SqlParameter
        Dim parameter As New SqlParameter
        parameter.ParameterName = "@fldProductPicked"
        parameter.SqlDbType = SqlDbType.Int
        If Not intfldProductPicked.HasValue Then
            parameter.Value = DBNull.Value
        Else
            parameter.Value = intfldProductPicked
        End If
        Return parameter
    End Function
    ''' <summary>
    ''' Long maps to BigInt, which has the same 64-bit range, so any identifier the argument holds
    ''' fits. An empty Nullable sends NULL rather than 0.
    ''' </summary>
    Friend Shared Function ParamfldProductLocationID(ByVal lngfldProductLocationID As Nullable(Of Long)) As SqlParameter
        Dim parameter As New SqlParameter
        parameter.ParameterName = "@fldProductLocationID"
        parameter.SqlDbType = SqlDbType.BigInt
        If Not lngfldProductLocationID.HasValue Then
            parameter.Value = DBNull.Value
        Else
            parameter.Value = lngfldProductLocationID
        End If
        Return parameter
    End Function
    ''' <summary>
    ''' Nothing maps to NULL; the string is otherwise passed unchanged, with its original case and
    ''' spacing.
    ''' </summary>
    Friend Shared Function ParamfldProductCustCode(ByVal strfldProductCustCode As String) As SqlParameter
        Dim parameter As New SqlParameter
        parameter.ParameterName = "@fldProductCustCode"
        parameter.SqlDbType = SqlDbType.VarChar
        If strfldProductCustCode Is Nothing Then
            parameter.Value = DBNull.Value
        Else
            parameter.Value = strfldProductCustCode
        End If
        Return parameter
    End Function
    ''' <summary>
    ''' Requires a non-Nothing argument. A code typed as "AB[1]" is sent as "%AB[[]1]%", so the
    ''' brackets match literally.
    ''' </summary>
    Friend Shared Function LikeParamfldProductCustCode(ByVal strfldProductCustCode As String) As SqlParameter
        Dim likeParameter As New SqlParameter()
        likeParameter.ParameterName = "@fldProductCustCode"
        likeParameter.SqlDbType = SqlDbType.VarChar
        likeParameter.Value = ("%" _
                    + (strfldProductCustCode.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") + "%"))
        Return likeParameter
    End Function
    ''' <summary>
    ''' Empty means NULL, so a product whose flag was never set stays distinct from one set to
    ''' False.
    ''' </summary>
    Friend Shared Function ParamfldProductNonInventory(ByVal blnfldProductNonInventory As Nullable(Of Boolean)) As SqlParameter
        Dim parameter As New SqlParameter
        parameter.ParameterName = "@fldProductNonInventory"
        parameter.SqlDbType = SqlDbType.Bit
        If Not blnfldProductNonInventory.HasValue Then
            parameter.Value = DBNull.Value
        Else
            parameter.Value = blnfldProductNonInventory
        End If
        Return parameter
    End Function
    ''' <summary>
    ''' Packet counts go out as money, so fractional counts such as 2.5 are kept, to four decimal
    ''' places.
    ''' </summary>
    Friend Shared Function ParamfldProductPackets(ByVal decfldProductPackets As Nullable(Of Decimal)) As SqlParameter
        Dim parameter As New SqlParameter
        parameter.ParameterName = "@fldProductPackets"
        parameter.SqlDbType = SqlDbType.Money
        If Not decfldProductPackets.HasValue Then
            parameter.Value = DBNull.Value
        Else
            parameter.Value = decfldProductPackets
        End If
        Return parameter
    End Function
    ''' <summary>
    ''' Uses the same Decimal to money mapping; zero passes HasValue and is stored as 0.
    ''' </summary>
    Friend Shared Function ParamfldProductPacked(ByVal decfldProductPacked As Nullable(Of Decimal)) As SqlParameter
        Dim parameter As New SqlParameter
        parameter.ParameterName = "@fldProductPacked"
        parameter.SqlDbType = SqlDbType.Money
        If Not decfldProductPacked.HasValue Then
            parameter.Value = DBNull.Value
        Else
            parameter.Value = decfldProductPacked
        End If
        Return parameter
    End Function
    ''' <summary>
    ''' Same money rules; a Nothing-valued weight stores NULL, distinct from a zero weight.
    ''' </summary>
    Friend Shared Function ParamfldProductPackedWeight(ByVal decfldProductPackedWeight As Nullable(Of Decimal)) As SqlParameter
        Dim parameter As New SqlParameter
        parameter.ParameterName = "@fldProductPackedWeight"
        parameter.SqlDbType = SqlDbType.Money
        If Not decfldProductPackedWeight.HasValue Then
            parameter.Value = DBNull.Value
        Else
            parameter.Value = decfldProductPackedWeight
        End If
        Return parameter
    End Function
    ''' <summary>
    ''' Long free text is sent as VarChar with no Size set, so the length follows the value rather
    ''' than a fixed width.
    ''' </summary>
    Friend Shared Function ParamfldProductNutritionAllergens(ByVal strfldProductNutritionAllergens As String) As SqlParameter
        Dim parameter As New SqlParameter
        parameter.ParameterName = "@fldProductNutritionAllergens"
        parameter.SqlDbType = SqlDbType.VarChar
        If strfldProductNutritionAllergens Is Nothing Then
            parameter.Value = DBNull.Value
        Else
            parameter.Value = strfldProductNutritionAllergens
        End If
        Return parameter
    End Function
    ''' <summary>
    ''' Requires a non-Nothing argument. Searching for "milk" yields "%milk%" and matches the word
    ''' anywhere in the stored text.
    ''' </summary>
    Friend Shared Function LikeParamfldProductNutritionAllergens(ByVal strfldProductNutritionAllergens As String) As SqlParameter
        Dim likeParameter As New SqlParameter()
        likeParameter.ParameterName = "@fldProductNutritionAllergens"
        likeParameter.SqlDbType = SqlDbType.VarChar
        likeParameter.Value = ("%" _
                    + (strfldProductNutritionAllergens.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") + "%"))
        Return likeParameter
    End Function
    ''' <summary>
    ''' Nothing maps to NULL; the text is not escaped here, because escaping matters only for LIKE
    ''' patterns.
    ''' </summary>
    Friend Shared Function ParamfldProductNutritionIngredients(ByVal strfldProductNutritionIngredients As String) As SqlParameter
        Dim parameter As New SqlParameter
        parameter.ParameterName = "@fldProductNutritionIngredients"
        parameter.SqlDbType = SqlDbType.VarChar
        If strfldProductNutritionIngredients Is Nothing Then
            parameter.Value = DBNull.Value
        Else
            parameter.Value = strfldProductNutritionIngredients
        End If
        Return parameter
    End Function
    ''' <summary>
    ''' The argument must not be Nothing. The percent sign, underscore and [ are wrapped in
    ''' brackets, so they pass to LIKE as typed.
    ''' </summary>
    Friend Shared Function LikeParamfldProductNutritionIngredients(ByVal strfldProductNutritionIngredients As String) As SqlParameter
        ' Only the wrapping differs from the equality helper: "soy 100%" becomes "%soy 100[%]%",
        ' so the trailing % is the only wildcard.
        Dim likeParameter As New SqlParameter()
        likeParameter.ParameterName = "@fldProductNutritionIngredients"
        likeParameter.SqlDbType = SqlDbType.VarChar
        likeParameter.Value = ("%" _
                    + (strfldProductNutritionIngredients.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") + "%"))
        Return likeParameter
    End Function
    ''' <summary>
    ''' Nutrient amounts travel as money with four decimal places; an empty Nullable stores NULL to
    ''' mean not given, as opposed to zero.
    ''' </summary>
    Friend Shared Function ParamfldProductNutritionPotassium(ByVal decfldProductNutritionPotassium As Nullable(Of Decimal)) As SqlParameter
        Dim parameter As New SqlParameter
        parameter.ParameterName = "@fldProductNutritionPotassium"
        parameter.SqlDbType = SqlDbType.Money
        If Not decfldProductNutritionPotassium.HasValue Then
            parameter.Value = DBNull.Value
        Else
            parameter.Value = decfldProductNutritionPotassium
        End If
        Return parameter
    End Function
    ''' <summary>
    ''' Same mapping as the other nutrient amounts; 0.00005 cannot keep its fifth decimal digit.
    ''' </summary>
    Friend Shared Function ParamfldProductNutritionSodium(ByVal decfldProductNutritionSodium As Nullable(Of Decimal)) As SqlParameter
        Dim parameter As New SqlParameter
        parameter.ParameterName = "@fldProductNutritionSodium"
        parameter.SqlDbType = SqlDbType.Money
        If Not decfldProductNutritionSodium.HasValue Then
            parameter.Value = DBNull.Value
        Else
            parameter.Value = decfldProductNutritionSodium
        End If
        Return parameter
    End Function
    ''' <summary>
    ''' An empty Nullable gives NULL and 0D gives 0, so a zero-sugar product stays distinct from an
    ''' unrecorded one.
    ''' </summary>
    Friend Shared Function ParamfldProductNutritionSugars(ByVal decfldProductNutritionSugars As Nullable(Of Decimal)) As SqlParameter
        Dim parameter As New SqlParameter
        parameter.ParameterName = "@fldProductNutritionSugars"
        parameter.SqlDbType = SqlDbType.Money
        If Not decfldProductNutritionSugars.HasValue Then
            parameter.Value = DBNull.Value
        Else
            parameter.Value = decfldProductNutritionSugars
        End If
        Return parameter
    End Function
    ''' <summary>
    ''' Same money and null handling as the other nutrient helpers, under its own name.
    ''' </summary>
    Friend Shared Function ParamfldProductNutritionCarbTotal(ByVal decfldProductNutritionCarbTotal As Nullable(Of Decimal)) As SqlParameter
        Dim parameter As New SqlParameter
        parameter.ParameterName = "@fldProductNutritionCarbTotal"
        parameter.SqlDbType = SqlDbType.Money
        If Not decfldProductNutritionCarbTotal.HasValue Then
            parameter.Value = DBNull.Value
        Else
            parameter.Value = decfldProductNutritionCarbTotal
        End If
        Return parameter
    End Function
    ''' <summary>
    ''' Separate from ParamfldProductNutritionFatTotal by parameter name only; both use the same
    ''' type and null rules.
    ''' </summary>
    Friend Shared Function ParamfldProductNutritionFat(ByVal decfldProductNutritionFat As Nullable(Of Decimal)) As SqlParameter
        Dim parameter As New SqlParameter
        parameter.ParameterName = "@fldProductNutritionFat"
        parameter.SqlDbType = SqlDbType.Money
        If Not decfldProductNutritionFat.HasValue Then
            parameter.Value = DBNull.Value
        Else
            parameter.Value = decfldProductNutritionFat
        End If
        Return parameter
    End Function
    ''' <summary>
    ''' Money mapping with empty meaning NULL; the total is not computed from other fat values here.
    ''' </summary>
    Friend Shared Function ParamfldProductNutritionFatTotal(ByVal decfldProductNutritionFatTotal As Nullable(Of Decimal)) As SqlParameter
        Dim parameter As New SqlParameter
        parameter.ParameterName = "@fldProductNutritionFatTotal"
        parameter.SqlDbType = SqlDbType.Money
        If Not decfldProductNutritionFatTotal.HasValue Then
            parameter.Value = DBNull.Value
        Else
            parameter.Value = decfldProductNutritionFatTotal
        End If
        Return parameter
    End Function
    ''' <summary>
    ''' Sent as money; negative values are not rejected by this helper.
    ''' </summary>
    Friend Shared Function ParamfldProductNutritionProtein(ByVal decfldProductNutritionProtein As Nullable(Of Decimal)) As SqlParameter
        Dim parameter As New SqlParameter
        parameter.ParameterName = "@fldProductNutritionProtein"
        parameter.SqlDbType = SqlDbType.Money
        If Not decfldProductNutritionProtein.HasValue Then
            parameter.Value = DBNull.Value
        Else
            parameter.Value = decfldProductNutritionProtein
        End If
        Return parameter
    End Function
    ''' <summary>
    ''' Energy is sent as money, with the same four-place scale as the other nutrient figures.
    ''' </summary>
    Friend Shared Function ParamfldProductNutritionEnergy(ByVal decfldProductNutritionEnergy As Nullable(Of Decimal)) As SqlParameter
        Dim parameter As New SqlParameter
        parameter.ParameterName = "@fldProductNutritionEnergy"
        parameter.SqlDbType = SqlDbType.Money
        If Not decfldProductNutritionEnergy.HasValue Then
            parameter.Value = DBNull.Value
        Else
            parameter.Value = decfldProductNutritionEnergy
        End If
        Return parameter
    End Function
    ''' <summary>
    ''' Size is a Decimal sent as money; the helper applies no unit conversion.
    ''' </summary>
    Friend Shared Function ParamfldProductNutritionSize(ByVal decfldProductNutritionSize As Nullable(Of Decimal)) As SqlParameter
        Dim parameter As New SqlParameter
        parameter.ParameterName = "@fldProductNutritionSize"
        parameter.SqlDbType = SqlDbType.Money
        If Not decfldProductNutritionSize.HasValue Then
            parameter.Value = DBNull.Value
        Else
            parameter.Value = decfldProductNutritionSize
        End If
        Return parameter
    End Function
    ''' <summary>
    ''' Serves can be fractional, such as 2.5, since the value is Decimal sent as money.
    ''' </summary>
    Friend Shared Function ParamfldProductNutritionServes(ByVal decfldProductNutritionServes As Nullable(Of Decimal)) As SqlParameter
        Dim parameter As New SqlParameter
        parameter.ParameterName = "@fldProductNutritionServes"
        parameter.SqlDbType = SqlDbType.Money
        If Not decfldProductNutritionServes.HasValue Then
            parameter.Value = DBNull.Value
        Else
            parameter.Value = decfldProductNutritionServes
        End If
        Return parameter
    End Function
    ''' <summary>
    ''' Long to BigInt, same as the location identifier; an empty Nullable stores NULL, not 0.
    ''' </summary>
    Friend Shared Function ParamfldProductCategoryID(ByVal lngfldProductCategoryID As Nullable(Of Long)) As SqlParameter
        Dim parameter As New SqlParameter
        parameter.ParameterName = "@fldProductCategoryID"
        parameter.SqlDbType = SqlDbType.BigInt
        If Not lngfldProductCategoryID.HasValue Then
            parameter.Value = DBNull.Value
        Else
            parameter.Value = lngfldProductCategoryID
        End If
        Return parameter
    End Function
    ''' <summary>
    ''' Nothing maps to NULL; empty strings are stored as empty text.
    ''' </summary>
    Friend Shared Function ParamfldProductCustom1(ByVal strfldProductCustom1 As String) As SqlParameter
        Dim parameter As New SqlParameter
        parameter.ParameterName = "@fldProductCustom1"
        parameter.SqlDbType = SqlDbType.VarChar
        If strfldProductCustom1 Is Nothing Then
            parameter.Value = DBNull.Value
        Else
            parameter.Value = strfldProductCustom1
        End If
        Return parameter
    End Function
    ''' <summary>
    ''' Requires a non-Nothing argument. An empty search string gives "%%", which matches every
    ''' non-NULL value.
    ''' </summary>
    Friend Shared Function LikeParamfldProductCustom1(ByVal strfldProductCustom1 As String) As SqlParameter
        Dim likeParameter As New SqlParameter()
        likeParameter.ParameterName = "@fldProductCustom1"
        likeParameter.SqlDbType = SqlDbType.VarChar
        likeParameter.Value = ("%" _
                    + (strfldProductCustom1.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") + "%"))
        Return likeParameter
    End Function
    ''' <summary>
    ''' Same null and type handling as ParamfldProductCustom1, under its own name.
    ''' </summary>
    Friend Shared Function ParamfldProductCustom2(ByVal strfldProductCustom2 As String) As SqlParameter
        Dim parameter As New SqlParameter
        parameter.ParameterName = "@fldProductCustom2"
        parameter.SqlDbType = SqlDbType.VarChar
        If strfldProductCustom2 Is Nothing Then
            parameter.Value = DBNull.Value
        Else
            parameter.Value = strfldProductCustom2
        End If
        Return parameter
    End Function
    ''' <summary>
    ''' Same escaping as the other LIKE helpers: "x_y" becomes "%x[_]y%".
    ''' </summary>
    Friend Shared Function LikeParamfldProductCustom2(ByVal strfldProductCustom2 As String) As SqlParameter
        Dim likeParameter As New SqlParameter()
        likeParameter.ParameterName = "@fldProductCustom2"
        likeParameter.SqlDbType = SqlDbType.VarChar
        likeParameter.Value = ("%" _
                    + (strfldProductCustom2.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") + "%"))
        Return likeParameter
    End Function
    ''' <summary>
    ''' Nothing maps to NULL; otherwise the string is passed unchanged.
    ''' </summary>
    Friend Shared Function ParamfldProductCustom3(ByVal strfldProductCustom3 As String) As SqlParameter
        Dim parameter As New SqlParameter
        parameter.ParameterName = "@fldProductCustom3"
        parameter.SqlDbType = SqlDbType.VarChar
        If strfldProductCustom3 Is Nothing Then
            parameter.Value = DBNull.Value
        Else
            parameter.Value = strfldProductCustom3
        End If
        Return parameter
    End Function
    ''' <summary>
    ''' Requires a non-Nothing argument; [ is escaped before % and _ for the same reason as in the
    ''' package search.
    ''' </summary>
    Friend Shared Function LikeParamfldProductCustom3(ByVal strfldProductCustom3 As String) As SqlParameter
        Dim likeParameter As New SqlParameter()
        likeParameter.ParameterName = "@fldProductCustom3"
        likeParameter.SqlDbType = SqlDbType.VarChar
        likeParameter.Value = ("%" _
                    + (strfldProductCustom3.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") + "%"))
        Return likeParameter
    End Function
    ''' <summary>
    ''' Passed as VarChar without a Size; the length follows the value.
    ''' </summary>
    Friend Shared Function ParamfldProductCustomText1(ByVal strfldProductCustomText1 As String) As SqlParameter
        Dim parameter As New SqlParameter
        parameter.ParameterName = "@fldProductCustomText1"
        parameter.SqlDbType = SqlDbType.VarChar
        If strfldProductCustomText1 Is Nothing Then
            parameter.Value = DBNull.Value
        Else
            parameter.Value = strfldProductCustomText1
        End If
        Return parameter
    End Function
    ''' <summary>
    ''' Requires a non-Nothing argument; the result always begins and ends with %, so matches are
    ''' substring matches.
    ''' </summary>
    Friend Shared Function LikeParamfldProductCustomText1(ByVal strfldProductCustomText1 As String) As SqlParameter
        Dim likeParameter As New SqlParameter()
        likeParameter.ParameterName = "@fldProductCustomText1"
        likeParameter.SqlDbType = SqlDbType.VarChar
        likeParameter.Value = ("%" _
                    + (strfldProductCustomText1.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") + "%"))
        Return likeParameter
    End Function
    ''' <summary>
    ''' Same handling as ParamfldProductCustomText1 under its own parameter name.
    ''' </summary>
    Friend Shared Function ParamfldProductCustomText2(ByVal strfldProductCustomText2 As String) As SqlParameter
        Dim parameter As New SqlParameter
        parameter.ParameterName = "@fldProductCustomText2"
        parameter.SqlDbType = SqlDbType.VarChar
        If strfldProductCustomText2 Is Nothing Then
            parameter.Value = DBNull.Value
        Else
            parameter.Value = strfldProductCustomText2
        End If
        Return parameter
    End Function
    ''' <summary>
    ''' Requires a non-Nothing argument. "a%b" is sent as "%a[%]b%", so the inner percent sign
    ''' matches only a literal percent.
    ''' </summary>
    Friend Shared Function LikeParamfldProductCustomText2(ByVal strfldProductCustomText2 As String) As SqlParameter
        Dim likeParameter As New SqlParameter()
        likeParameter.ParameterName = "@fldProductCustomText2"
        likeParameter.SqlDbType = SqlDbType.VarChar
        likeParameter.Value = ("%" _
                    + (strfldProductCustomText2.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") + "%"))
        Return likeParameter
    End Function
    ''' <summary>
    ''' Nothing maps to NULL; empty strings stay empty.
    ''' </summary>
    Friend Shared Function ParamfldProductRetailReadyPackage(ByVal strfldProductRetailReadyPackage As String) As SqlParameter
        Dim parameter As New SqlParameter
        parameter.ParameterName = "@fldProductRetailReadyPackage"
        parameter.SqlDbType = SqlDbType.VarChar
        If strfldProductRetailReadyPackage Is Nothing Then
            parameter.Value = DBNull.Value
        Else
            parameter.Value = strfldProductRetailReadyPackage
        End If
        Return parameter
    End Function
    ''' <summary>
    ''' Same escape order and wrapping as the other LIKE helpers; the argument must not be Nothing.
    ''' </summary>
    Friend Shared Function LikeParamfldProductRetailReadyPackage(ByVal strfldProductRetailReadyPackage As String) As SqlParameter
        Dim likeParameter As New SqlParameter()
        likeParameter.ParameterName = "@fldProductRetailReadyPackage"
        likeParameter.SqlDbType = SqlDbType.VarChar
        likeParameter.Value = ("%" _
                    + (strfldProductRetailReadyPackage.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") + "%"))
        Return likeParameter
    End Function
    ''' <summary>
    ''' The price-table values are built with the same money mapping as the product amounts; only
    ''' the name prefix differs.
    ''' </summary>
    Friend Shared Function ParamfldPriceRetailCost(ByVal decfldPriceRetailCost As Nullable(Of Decimal)) As SqlParameter
        Dim parameter As New SqlParameter
        parameter.ParameterName = "@fldPriceRetailCost"
        parameter.SqlDbType = SqlDbType.Money
        If Not decfldPriceRetailCost.HasValue Then
            parameter.Value = DBNull.Value
        Else
            parameter.Value = decfldPriceRetailCost
        End If
        Return parameter
    End Function
    ''' <summary>
    ''' Money with four decimal places; an empty Nullable stores NULL, meaning no price, as opposed
    ''' to a price of zero.
    ''' </summary>
    Friend Shared Function ParamfldPriceRetailPrice1(ByVal decfldPriceRetailPrice1 As Nullable(Of Decimal)) As SqlParameter
        Dim parameter As New SqlParameter
        parameter.ParameterName = "@fldPriceRetailPrice1"
        parameter.SqlDbType = SqlDbType.Money
        If Not decfldPriceRetailPrice1.HasValue Then
            parameter.Value = DBNull.Value
        Else
            parameter.Value = decfldPriceRetailPrice1
        End If
        Return parameter
    End Function
    ''' <summary>
    ''' Same rules as ParamfldPriceRetailPrice1, under its own name; no ordering between the two
    ''' prices is enforced here.
    ''' </summary>
    Friend Shared Function ParamfldPriceRetailPrice2(ByVal decfldPriceRetailPrice2 As Nullable(Of Decimal)) As SqlParameter
        Dim parameter As New SqlParameter
        parameter.ParameterName = "@fldPriceRetailPrice2"
        parameter.SqlDbType = SqlDbType.Money
        If Not decfldPriceRetailPrice2.HasValue Then
            parameter.Value = DBNull.Value
        Else
            parameter.Value = decfldPriceRetailPrice2
        End If
        Return parameter
    End Function

#End Region
End Class
