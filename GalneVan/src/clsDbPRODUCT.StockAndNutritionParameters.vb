' Builds one named, typed SqlParameter per column so that SQL text can bind product, stock,
' nutrition and price values by name. Each Param factory turns a missing value (Nothing) into
' DBNull.Value, so the column receives SQL NULL, and otherwise stores the argument under a fixed
' SqlDbType. The LikeParam factories for text columns reuse the same parameter name but turn the
' argument into a contains pattern with the LIKE wildcards escaped, so the SQL text decides
' whether @name is compared with = or LIKE. The factories share no state and keep only locals, so
' they can be called in any order.
Imports System
Imports System.Data
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPRODUCT

#Region "Methods"

    ''' <summary>
    ''' Friend Shared, so it is callable without an instance but only from inside the same assembly.
    ''' It builds a Bit parameter where True is sent as 1, False as 0 and an empty Nullable as SQL
    ''' NULL, so the column has three states rather than two.
    ''' </summary>
    Friend Shared Function ParamfldProductTax(ByVal blnfldProductTax As Nullable(Of Boolean)) As SqlParameter
        Dim prmTemp As New SqlParameter
        prmTemp.ParameterName = "@fldProductTax"
        prmTemp.SqlDbType = SqlDbType.Bit
        ' Is Nothing on a Nullable tests HasValue. DBNull.Value is needed because a parameter
        ' whose Value is Nothing is not sent as NULL: the provider treats it as not supplied, so a
        ' stored procedure would report a missing argument instead of storing NULL.
        If blnfldProductTax Is Nothing Then
            prmTemp.Value = DBNull.Value
        Else
            ' Assigning the Nullable boxes only its underlying Boolean, so Value holds a plain
            ' Boolean and not a Nullable wrapper.
            prmTemp.Value = blnfldProductTax
        End If
        ' A new SqlParameter is returned on every call. An SqlParameter can belong to only one
        ' command's parameter collection at a time, so a caller should not cache the result and
        ' share it across commands.
        Return prmTemp
    End Function

    ''' <summary>
    ''' Passing Nothing writes NULL while False writes 0, so a cleared flag and an unknown flag stay
    ''' distinct in the column.
    ''' </summary>
    Friend Shared Function ParamfldProductWeightBase(ByVal blnfldProductWeightBase As Nullable(Of Boolean)) As SqlParameter
        Dim prmTemp As New SqlParameter
        prmTemp.ParameterName = "@fldProductWeightBase"
        prmTemp.SqlDbType = SqlDbType.Bit
        If blnfldProductWeightBase Is Nothing Then
            prmTemp.Value = DBNull.Value
        Else
            prmTemp.Value = blnfldProductWeightBase
        End If
        Return prmTemp
    End Function

    ''' <summary>
    ''' Short matches SmallInt exactly (-32768 to 32767), so no value the caller can pass overflows
    ''' the column type.
    ''' </summary>
    Friend Shared Function ParamfldSpecieCode(ByVal shtfldSpecieCode As Nullable(Of Short)) As SqlParameter
        Dim prmTemp As New SqlParameter
        prmTemp.ParameterName = "@fldSpecieCode"
        prmTemp.SqlDbType = SqlDbType.SmallInt
        If shtfldSpecieCode Is Nothing Then
            prmTemp.Value = DBNull.Value
        Else
            prmTemp.Value = shtfldSpecieCode
        End If
        Return prmTemp
    End Function

    ''' <summary>
    ''' Nothing becomes NULL, while an empty string is sent as an empty VarChar, which SQL treats as
    ''' a value and not as NULL.
    ''' </summary>
    Friend Shared Function ParamfldProductPackage(ByVal strfldProductPackage As String) As SqlParameter
        Dim prmTemp As New SqlParameter
        prmTemp.ParameterName = "@fldProductPackage"
        ' Size is left unset, so the provider infers it from the string length on each call.
        ' VarChar is non-Unicode, so characters outside the database code page may not round-trip.
        prmTemp.SqlDbType = SqlDbType.VarChar
        If strfldProductPackage Is Nothing Then
            prmTemp.Value = DBNull.Value
        Else
            prmTemp.Value = strfldProductPackage
        End If
        Return prmTemp
    End Function
    ''' <summary>
    ''' There is no Nothing check here: Replace runs on the argument directly, so Nothing throws
    ''' NullReferenceException and callers must pass a string. An empty string yields %%, which
    ''' matches every non-NULL value.
    ''' </summary>
    Friend Shared Function LikeParamfldProductPackage(ByVal strfldProductPackage As String) As SqlParameter
           Dim prmTemp As New SqlParameter
        prmTemp.ParameterName = "@fldProductPackage"
        prmTemp.SqlDbType = SqlDbType.VarChar
        ' Brackets are escaped first because the % and _ escapes add brackets of their own;
        ' escaping [ last would turn [%] into [[]%]. Example: 50%_a[b becomes 50%_a[[]b, then
        ' 50[%]_a[[]b, then 50[%][_]a[[]b, and is sent as %50[%][_]a[[]b%, which matches that
        ' literal text anywhere in the column.
        prmTemp.Value = "%" & strfldProductPackage.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"
        Return prmTemp
    End Function

    Friend Shared Function ParamfldProductGrade(ByVal strfldProductGrade As String) As SqlParameter
        Dim prmTemp As New SqlParameter
        prmTemp.ParameterName = "@fldProductGrade"
        prmTemp.SqlDbType = SqlDbType.VarChar
        If strfldProductGrade Is Nothing Then
            prmTemp.Value = DBNull.Value
        Else
            prmTemp.Value = strfldProductGrade
        End If
        Return prmTemp
    End Function
    ''' <summary>
    ''' Only %, _ and [ are bracket-escaped. A lone ] has no special meaning outside a bracket set
    ''' in T-SQL LIKE, so it passes through unchanged; for example, A]1 becomes %A]1%.
    ''' </summary>
    Friend Shared Function LikeParamfldProductGrade(ByVal strfldProductGrade As String) As SqlParameter
           Dim prmTemp As New SqlParameter
        prmTemp.ParameterName = "@fldProductGrade"
        prmTemp.SqlDbType = SqlDbType.VarChar
        ' Whether this match ignores case depends on the column's collation, not on anything done
        ' here.
        prmTemp.Value = "%" & strfldProductGrade.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"
        Return prmTemp
    End Function

    ''' <summary>
    ''' The code is never trimmed or converted, so leading zeros and spaces reach the column as
    ''' typed; for example, " 007" is sent with its space.
    ''' </summary>
    Friend Shared Function ParamfldProductAccountingCode(ByVal strfldProductAccountingCode As String) As SqlParameter
        Dim prmTemp As New SqlParameter
        prmTemp.ParameterName = "@fldProductAccountingCode"
        prmTemp.SqlDbType = SqlDbType.VarChar
        If strfldProductAccountingCode Is Nothing Then
            prmTemp.Value = DBNull.Value
        Else
            prmTemp.Value = strfldProductAccountingCode
        End If
        Return prmTemp
    End Function
    ''' <summary>
    ''' A search for 12 yields %12%, so it also matches 312 or 1200. Callers who want an exact code
    ''' need ParamfldProductAccountingCode instead.
    ''' </summary>
    Friend Shared Function LikeParamfldProductAccountingCode(ByVal strfldProductAccountingCode As String) As SqlParameter
           Dim prmTemp As New SqlParameter
        prmTemp.ParameterName = "@fldProductAccountingCode"
        prmTemp.SqlDbType = SqlDbType.VarChar
        prmTemp.Value = "%" & strfldProductAccountingCode.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"
        Return prmTemp
    End Function

    ''' <summary>
    ''' Money keeps four fractional digits and a range of roughly plus or minus 922 trillion. This
    ''' method only stores the Decimal, so an out-of-range value fails when the command runs, not
    ''' when the parameter is built.
    ''' </summary>
    Friend Shared Function ParamfldProductMinLevel(ByVal decfldProductMinLevel As Nullable(Of Decimal)) As SqlParameter
        Dim prmTemp As New SqlParameter
        prmTemp.ParameterName = "@fldProductMinLevel"
        ' Every Decimal column in this file is sent as Money, so quantities share the currency
        ' scale of four decimal places; for example, 2.5 is stored as 2.5000.
        prmTemp.SqlDbType = SqlDbType.Money
        If decfldProductMinLevel Is Nothing Then
            prmTemp.Value = DBNull.Value
        Else
            prmTemp.Value = decfldProductMinLevel
        End If
        Return prmTemp
    End Function

    ''' <summary>
    ''' Nothing sends NULL while 0D sends a real zero. Callers that read NULL and zero differently
    ''' must keep that distinction when choosing the argument.
    ''' </summary>
    Friend Shared Function ParamfldProductValue(ByVal decfldProductValue As Nullable(Of Decimal)) As SqlParameter
        Dim prmTemp As New SqlParameter
        prmTemp.ParameterName = "@fldProductValue"
        prmTemp.SqlDbType = SqlDbType.Money
        If decfldProductValue Is Nothing Then
            prmTemp.Value = DBNull.Value
        Else
            prmTemp.Value = decfldProductValue
        End If
        Return prmTemp
    End Function

    ''' <summary>
    ''' The level is passed through as given. No clamping against the min or max level happens here,
    ''' so any range rule must be enforced by the caller or the database.
    ''' </summary>
    Friend Shared Function ParamfldProductLevel(ByVal decfldProductLevel As Nullable(Of Decimal)) As SqlParameter
        Dim prmTemp As New SqlParameter
        prmTemp.ParameterName = "@fldProductLevel"
        prmTemp.SqlDbType = SqlDbType.Money
        If decfldProductLevel Is Nothing Then
            prmTemp.Value = DBNull.Value
        Else
            prmTemp.Value = decfldProductLevel
        End If
        Return prmTemp
    End Function

    ''' <summary>
    ''' Integer maps one to one onto SQL Int, so the full 32-bit range, including negatives, is
    ''' accepted without conversion.
    ''' </summary>
    Friend Shared Function ParamfldProductPieces(ByVal intfldProductPieces As Nullable(Of Integer)) As SqlParameter
        Dim prmTemp As New SqlParameter
        prmTemp.ParameterName = "@fldProductPieces"
        prmTemp.SqlDbType = SqlDbType.Int
        If intfldProductPieces Is Nothing Then
            prmTemp.Value = DBNull.Value
        Else
            prmTemp.Value = intfldProductPieces
        End If
        Return prmTemp
    End Function

    ''' <summary>
    ''' 12.34567 has more fractional digits than Money holds, so its last digit will not survive the
    ''' trip.
    ''' </summary>
    Friend Shared Function ParamfldProductLevelWeight(ByVal decfldProductLevelWeight As Nullable(Of Decimal)) As SqlParameter
        Dim prmTemp As New SqlParameter
        prmTemp.ParameterName = "@fldProductLevelWeight"
        prmTemp.SqlDbType = SqlDbType.Money
        If decfldProductLevelWeight Is Nothing Then
            prmTemp.Value = DBNull.Value
        Else
            prmTemp.Value = decfldProductLevelWeight
        End If
        Return prmTemp
    End Function

    ''' <summary>
    ''' Nothing ties this value to ParamfldProductMaxLevel, so the two can be set or set to NULL
    ''' separately.
    ''' </summary>
    Friend Shared Function ParamfldProductMaxLevel2(ByVal decfldProductMaxLevel2 As Nullable(Of Decimal)) As SqlParameter
        Dim prmTemp As New SqlParameter
        prmTemp.ParameterName = "@fldProductMaxLevel2"
        prmTemp.SqlDbType = SqlDbType.Money
        If decfldProductMaxLevel2 Is Nothing Then
            prmTemp.Value = DBNull.Value
        Else
            prmTemp.Value = decfldProductMaxLevel2
        End If
        Return prmTemp
    End Function

    ''' <summary>
    ''' SQL DateTime has a narrower range than .NET DateTime (DateTime.MinValue lies outside it) and
    ''' rounds times to about a three-hundredth of a second, so a value read back may differ
    ''' slightly from the one sent.
    ''' </summary>
    Friend Shared Function ParamfldProductLastWarning(ByVal dtfldProductLastWarning As Nullable(Of DateTime)) As SqlParameter
        Dim prmTemp As New SqlParameter
        prmTemp.ParameterName = "@fldProductLastWarning"
        prmTemp.SqlDbType = SqlDbType.DateTime
        If dtfldProductLastWarning Is Nothing Then
            prmTemp.Value = DBNull.Value
        Else
            ' Unlike the non-date factories, this one unwraps with .Value explicitly; both styles
            ' leave a plain DateTime in Value. .Value is safe to read here only because the Is
            ' Nothing test has already ruled out the empty case.
            prmTemp.Value = dtfldProductLastWarning.Value
        End If
        Return prmTemp
    End Function

    ''' <summary>
    ''' The server receives 1, 0 or NULL, depending on True, False or an empty Nullable.
    ''' </summary>
    Friend Shared Function ParamfldProductTriger(ByVal blnfldProductTriger As Nullable(Of Boolean)) As SqlParameter
        Dim prmTemp As New SqlParameter
        prmTemp.ParameterName = "@fldProductTriger"
        prmTemp.SqlDbType = SqlDbType.Bit
        If blnfldProductTriger Is Nothing Then
            prmTemp.Value = DBNull.Value
        Else
            prmTemp.Value = blnfldProductTriger
        End If
        Return prmTemp
    End Function

    ''' <summary>
    ''' Pass Nothing for an unknown state. Passing False stores 0, which reads back as a definite
    ''' no.
    ''' </summary>
    Friend Shared Function ParamfldProductNonInventory(ByVal blnfldProductNonInventory As Nullable(Of Boolean)) As SqlParameter
        Dim prmTemp As New SqlParameter
        prmTemp.ParameterName = "@fldProductNonInventory"
        prmTemp.SqlDbType = SqlDbType.Bit
        If blnfldProductNonInventory Is Nothing Then
            prmTemp.Value = DBNull.Value
        Else
            prmTemp.Value = blnfldProductNonInventory
        End If
        Return prmTemp
    End Function

    ''' <summary>
    ''' The DateTime Kind is not sent with SqlDbType.DateTime, so local and UTC values are stored as
    ''' they are, with no conversion between them.
    ''' </summary>
    Friend Shared Function ParamfldProductLastPrint(ByVal dtfldProductLastPrint As Nullable(Of DateTime)) As SqlParameter
        Dim prmTemp As New SqlParameter
        prmTemp.ParameterName = "@fldProductLastPrint"
        prmTemp.SqlDbType = SqlDbType.DateTime
        If dtfldProductLastPrint Is Nothing Then
            prmTemp.Value = DBNull.Value
        Else
            prmTemp.Value = dtfldProductLastPrint.Value
        End If
        Return prmTemp
    End Function

    ''' <summary>
    ''' The days value is bound as free text rather than a number, so the caller's formatting
    ''' reaches the column unchanged; for example, "7" and "07" are different values for an equality
    ''' match.
    ''' </summary>
    Friend Shared Function ParamfldProductLevelDays2(ByVal strfldProductLevelDays2 As String) As SqlParameter
        Dim prmTemp As New SqlParameter
        prmTemp.ParameterName = "@fldProductLevelDays2"
        prmTemp.SqlDbType = SqlDbType.VarChar
        If strfldProductLevelDays2 Is Nothing Then
            prmTemp.Value = DBNull.Value
        Else
            prmTemp.Value = strfldProductLevelDays2
        End If
        Return prmTemp
    End Function
    ''' <summary>
    ''' A contains pattern matches partially, so a search built from 1 finds 1, 10 and 21 alike.
    ''' </summary>
    Friend Shared Function LikeParamfldProductLevelDays2(ByVal strfldProductLevelDays2 As String) As SqlParameter
           Dim prmTemp As New SqlParameter
        prmTemp.ParameterName = "@fldProductLevelDays2"
        prmTemp.SqlDbType = SqlDbType.VarChar
        prmTemp.Value = "%" & strfldProductLevelDays2.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"
        Return prmTemp
    End Function

    ''' <summary>
    ''' Binds the exact value or NULL. It pairs with LikeParamfldProductLevelDays, which uses the
    ''' same parameter name.
    ''' </summary>
    Friend Shared Function ParamfldProductLevelDays(ByVal strfldProductLevelDays As String) As SqlParameter
        Dim prmTemp As New SqlParameter
        prmTemp.ParameterName = "@fldProductLevelDays"
        prmTemp.SqlDbType = SqlDbType.VarChar
        If strfldProductLevelDays Is Nothing Then
            prmTemp.Value = DBNull.Value
        Else
            prmTemp.Value = strfldProductLevelDays
        End If
        Return prmTemp
    End Function
    ''' <summary>
    ''' Replace runs before any check, so Nothing throws here. A caller with an optional filter must
    ''' skip this factory rather than pass Nothing.
    ''' </summary>
    Friend Shared Function LikeParamfldProductLevelDays(ByVal strfldProductLevelDays As String) As SqlParameter
           Dim prmTemp As New SqlParameter
        prmTemp.ParameterName = "@fldProductLevelDays"
        prmTemp.SqlDbType = SqlDbType.VarChar
        prmTemp.Value = "%" & strfldProductLevelDays.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"
        Return prmTemp
    End Function

    ''' <summary>
    ''' Direction is left at its default of Input, so the parameter carries the value to the server
    ''' and nothing is read back into it after execution.
    ''' </summary>
    Friend Shared Function ParamfldProductMaxLevel(ByVal decfldProductMaxLevel As Nullable(Of Decimal)) As SqlParameter
        Dim prmTemp As New SqlParameter
        prmTemp.ParameterName = "@fldProductMaxLevel"
        prmTemp.SqlDbType = SqlDbType.Money
        If decfldProductMaxLevel Is Nothing Then
            prmTemp.Value = DBNull.Value
        Else
            prmTemp.Value = decfldProductMaxLevel
        End If
        Return prmTemp
    End Function

    ''' <summary>
    ''' This second minimum level is set independently of ParamfldProductMinLevel; Nothing writes
    ''' NULL for this column only.
    ''' </summary>
    Friend Shared Function ParamfldProductMinLevel2(ByVal decfldProductMinLevel2 As Nullable(Of Decimal)) As SqlParameter
        Dim prmTemp As New SqlParameter
        prmTemp.ParameterName = "@fldProductMinLevel2"
        prmTemp.SqlDbType = SqlDbType.Money
        If decfldProductMinLevel2 Is Nothing Then
            prmTemp.Value = DBNull.Value
        Else
            prmTemp.Value = decfldProductMinLevel2
        End If
        Return prmTemp
    End Function

    ''' <summary>
    ''' Bound as Bit, so only True, False or NULL can be sent for this column.
    ''' </summary>
    Friend Shared Function ParamfldProductCounter(ByVal blnfldProductCounter As Nullable(Of Boolean)) As SqlParameter
        Dim prmTemp As New SqlParameter
        prmTemp.ParameterName = "@fldProductCounter"
        prmTemp.SqlDbType = SqlDbType.Bit
        If blnfldProductCounter Is Nothing Then
            prmTemp.Value = DBNull.Value
        Else
            prmTemp.Value = blnfldProductCounter
        End If
        Return prmTemp
    End Function

    ''' <summary>
    ''' Zero and negative values pass through unchanged; no range check is applied before binding.
    ''' </summary>
    Friend Shared Function ParamfldProductShelfSize(ByVal intfldProductShelfSize As Nullable(Of Integer)) As SqlParameter
        Dim prmTemp As New SqlParameter
        prmTemp.ParameterName = "@fldProductShelfSize"
        prmTemp.SqlDbType = SqlDbType.Int
        If intfldProductShelfSize Is Nothing Then
            prmTemp.Value = DBNull.Value
        Else
            prmTemp.Value = intfldProductShelfSize
        End If
        Return prmTemp
    End Function

    ''' <summary>
    ''' The signature takes Integer, so a caller holding a Long must narrow it before calling, and
    ''' values beyond Int range cannot be passed.
    ''' </summary>
    Friend Shared Function ParamfldProductPicked(ByVal intfldProductPicked As Nullable(Of Integer)) As SqlParameter
        Dim prmTemp As New SqlParameter
        prmTemp.ParameterName = "@fldProductPicked"
        prmTemp.SqlDbType = SqlDbType.Int
        If intfldProductPicked Is Nothing Then
            prmTemp.Value = DBNull.Value
        Else
            prmTemp.Value = intfldProductPicked
        End If
        Return prmTemp
    End Function

    ''' <summary>
    ''' Long maps to BigInt, so values up to 9,223,372,036,854,775,807 pass without narrowing.
    ''' Nothing stores NULL for the column.
    ''' </summary>
    Friend Shared Function ParamfldProductLocationID(ByVal lngfldProductLocationID As Nullable(Of Long)) As SqlParameter
        Dim prmTemp As New SqlParameter
        prmTemp.ParameterName = "@fldProductLocationID"
        prmTemp.SqlDbType = SqlDbType.BigInt
        If lngfldProductLocationID Is Nothing Then
            prmTemp.Value = DBNull.Value
        Else
            prmTemp.Value = lngfldProductLocationID
        End If
        Return prmTemp
    End Function

    ''' <summary>
    ''' A trailing space is sent as part of the value, but SQL Server's = comparison ignores
    ''' trailing spaces, so "AB " and "AB" compare equal.
    ''' </summary>
    Friend Shared Function ParamfldProductCustCode(ByVal strfldProductCustCode As String) As SqlParameter
        Dim prmTemp As New SqlParameter
        prmTemp.ParameterName = "@fldProductCustCode"
        prmTemp.SqlDbType = SqlDbType.VarChar
        If strfldProductCustCode Is Nothing Then
            prmTemp.Value = DBNull.Value
        Else
            prmTemp.Value = strfldProductCustCode
        End If
        Return prmTemp
    End Function
    ''' <summary>
    ''' Unlike =, LIKE treats a trailing space in the pattern as significant. Input "AB " becomes
    ''' %AB %, which does not match a stored AB even though ParamfldProductCustCode would.
    ''' </summary>
    Friend Shared Function LikeParamfldProductCustCode(ByVal strfldProductCustCode As String) As SqlParameter
           Dim prmTemp As New SqlParameter
        prmTemp.ParameterName = "@fldProductCustCode"
        prmTemp.SqlDbType = SqlDbType.VarChar
        prmTemp.Value = "%" & strfldProductCustCode.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"
        Return prmTemp
    End Function

    ''' <summary>
    ''' The Decimal is sent as Money, so the type permits fractional values such as 1.5.
    ''' </summary>
    Friend Shared Function ParamfldProductPackets(ByVal decfldProductPackets As Nullable(Of Decimal)) As SqlParameter
        Dim prmTemp As New SqlParameter
        prmTemp.ParameterName = "@fldProductPackets"
        prmTemp.SqlDbType = SqlDbType.Money
        If decfldProductPackets Is Nothing Then
            prmTemp.Value = DBNull.Value
        Else
            prmTemp.Value = decfldProductPackets
        End If
        Return prmTemp
    End Function

    ''' <summary>
    ''' This follows the same Money mapping as ParamfldProductPackets, but under its own parameter
    ''' name; the two are not linked by any calculation here.
    ''' </summary>
    Friend Shared Function ParamfldProductPacked(ByVal decfldProductPacked As Nullable(Of Decimal)) As SqlParameter
        Dim prmTemp As New SqlParameter
        prmTemp.ParameterName = "@fldProductPacked"
        prmTemp.SqlDbType = SqlDbType.Money
        If decfldProductPacked Is Nothing Then
            prmTemp.Value = DBNull.Value
        Else
            prmTemp.Value = decfldProductPacked
        End If
        Return prmTemp
    End Function

    ''' <summary>
    ''' The whole string is bound as one VarChar value, with its size inferred from the string on
    ''' each call.
    ''' </summary>
    Friend Shared Function ParamfldProductNutritionAllergens(ByVal strfldProductNutritionAllergens As String) As SqlParameter
        Dim prmTemp As New SqlParameter
        prmTemp.ParameterName = "@fldProductNutritionAllergens"
        prmTemp.SqlDbType = SqlDbType.VarChar
        If strfldProductNutritionAllergens Is Nothing Then
            prmTemp.Value = DBNull.Value
        Else
            prmTemp.Value = strfldProductNutritionAllergens
        End If
        Return prmTemp
    End Function
    ''' <summary>
    ''' A contains pattern is what finds one term inside a longer stored list; for example, gluten
    ''' becomes %gluten%.
    ''' </summary>
    Friend Shared Function LikeParamfldProductNutritionAllergens(ByVal strfldProductNutritionAllergens As String) As SqlParameter
           Dim prmTemp As New SqlParameter
        prmTemp.ParameterName = "@fldProductNutritionAllergens"
        prmTemp.SqlDbType = SqlDbType.VarChar
        prmTemp.Value = "%" & strfldProductNutritionAllergens.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"
        Return prmTemp
    End Function

    ''' <summary>
    ''' Sends the exact ingredients text, or NULL when the argument is Nothing; an empty string is
    ''' stored as empty text.
    ''' </summary>
    Friend Shared Function ParamfldProductNutritionIngredients(ByVal strfldProductNutritionIngredients As String) As SqlParameter
        Dim prmTemp As New SqlParameter
        prmTemp.ParameterName = "@fldProductNutritionIngredients"
        prmTemp.SqlDbType = SqlDbType.VarChar
        If strfldProductNutritionIngredients Is Nothing Then
            prmTemp.Value = DBNull.Value
        Else
            prmTemp.Value = strfldProductNutritionIngredients
        End If
        Return prmTemp
    End Function
    ''' <summary>
    ''' After escaping, an underscore is literal: E_1 becomes %E[_]1%, so it no longer matches E21
    ''' as a bare _ wildcard would.
    ''' </summary>
    Friend Shared Function LikeParamfldProductNutritionIngredients(ByVal strfldProductNutritionIngredients As String) As SqlParameter
           Dim prmTemp As New SqlParameter
        prmTemp.ParameterName = "@fldProductNutritionIngredients"
        prmTemp.SqlDbType = SqlDbType.VarChar
        prmTemp.Value = "%" & strfldProductNutritionIngredients.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"
        Return prmTemp
    End Function

    ''' <summary>
    ''' Nutrition values use the same Money scale as the stock quantities, so a value such as
    ''' 0.00005 cannot be stored exactly.
    ''' </summary>
    Friend Shared Function ParamfldProductNutritionPotassium(ByVal decfldProductNutritionPotassium As Nullable(Of Decimal)) As SqlParameter
        Dim prmTemp As New SqlParameter
        prmTemp.ParameterName = "@fldProductNutritionPotassium"
        prmTemp.SqlDbType = SqlDbType.Money
        If decfldProductNutritionPotassium Is Nothing Then
            prmTemp.Value = DBNull.Value
        Else
            prmTemp.Value = decfldProductNutritionPotassium
        End If
        Return prmTemp
    End Function

    ''' <summary>
    ''' Sodium is bound on its own and is not derived from or checked against potassium or any other
    ''' nutrient.
    ''' </summary>
    Friend Shared Function ParamfldProductNutritionSodium(ByVal decfldProductNutritionSodium As Nullable(Of Decimal)) As SqlParameter
        Dim prmTemp As New SqlParameter
        prmTemp.ParameterName = "@fldProductNutritionSodium"
        prmTemp.SqlDbType = SqlDbType.Money
        If decfldProductNutritionSodium Is Nothing Then
            prmTemp.Value = DBNull.Value
        Else
            prmTemp.Value = decfldProductNutritionSodium
        End If
        Return prmTemp
    End Function

    ''' <summary>
    ''' Sugars and the carbohydrate total are separate parameters; nothing here checks that sugars
    ''' stay at or below the total.
    ''' </summary>
    Friend Shared Function ParamfldProductNutritionSugars(ByVal decfldProductNutritionSugars As Nullable(Of Decimal)) As SqlParameter
        Dim prmTemp As New SqlParameter
        prmTemp.ParameterName = "@fldProductNutritionSugars"
        prmTemp.SqlDbType = SqlDbType.Money
        If decfldProductNutritionSugars Is Nothing Then
            prmTemp.Value = DBNull.Value
        Else
            prmTemp.Value = decfldProductNutritionSugars
        End If
        Return prmTemp
    End Function

    ''' <summary>
    ''' Nothing sends NULL for the carbohydrate total alone, leaving the other nutrition parameters
    ''' unaffected.
    ''' </summary>
    Friend Shared Function ParamfldProductNutritionCarbTotal(ByVal decfldProductNutritionCarbTotal As Nullable(Of Decimal)) As SqlParameter
        Dim prmTemp As New SqlParameter
        prmTemp.ParameterName = "@fldProductNutritionCarbTotal"
        prmTemp.SqlDbType = SqlDbType.Money
        If decfldProductNutritionCarbTotal Is Nothing Then
            prmTemp.Value = DBNull.Value
        Else
            prmTemp.Value = decfldProductNutritionCarbTotal
        End If
        Return prmTemp
    End Function

    ''' <summary>
    ''' This fat value is separate from ParamfldProductNutritionFatTotal; each is bound under its
    ''' own name and neither is computed from the other.
    ''' </summary>
    Friend Shared Function ParamfldProductNutritionFat(ByVal decfldProductNutritionFat As Nullable(Of Decimal)) As SqlParameter
        Dim prmTemp As New SqlParameter
        prmTemp.ParameterName = "@fldProductNutritionFat"
        prmTemp.SqlDbType = SqlDbType.Money
        If decfldProductNutritionFat Is Nothing Then
            prmTemp.Value = DBNull.Value
        Else
            prmTemp.Value = decfldProductNutritionFat
        End If
        Return prmTemp
    End Function

    ''' <summary>
    ''' Protein is passed through unchanged; negative input is not rejected before binding.
    ''' </summary>
    Friend Shared Function ParamfldProductNutritionProtein(ByVal decfldProductNutritionProtein As Nullable(Of Decimal)) As SqlParameter
        Dim prmTemp As New SqlParameter
        prmTemp.ParameterName = "@fldProductNutritionProtein"
        prmTemp.SqlDbType = SqlDbType.Money
        If decfldProductNutritionProtein Is Nothing Then
            prmTemp.Value = DBNull.Value
        Else
            prmTemp.Value = decfldProductNutritionProtein
        End If
        Return prmTemp
    End Function

    ''' <summary>
    ''' Energy is sent as given, with no unit conversion; 1234.5 is stored as 1234.5000.
    ''' </summary>
    Friend Shared Function ParamfldProductNutritionEnergy(ByVal decfldProductNutritionEnergy As Nullable(Of Decimal)) As SqlParameter
        Dim prmTemp As New SqlParameter
        prmTemp.ParameterName = "@fldProductNutritionEnergy"
        prmTemp.SqlDbType = SqlDbType.Money
        If decfldProductNutritionEnergy Is Nothing Then
            prmTemp.Value = DBNull.Value
        Else
            prmTemp.Value = decfldProductNutritionEnergy
        End If
        Return prmTemp
    End Function

    ''' <summary>
    ''' Size is a Decimal, so fractional amounts such as 0.25 are accepted within Money's four-place
    ''' scale.
    ''' </summary>
    Friend Shared Function ParamfldProductNutritionSize(ByVal decfldProductNutritionSize As Nullable(Of Decimal)) As SqlParameter
        Dim prmTemp As New SqlParameter
        prmTemp.ParameterName = "@fldProductNutritionSize"
        prmTemp.SqlDbType = SqlDbType.Money
        If decfldProductNutritionSize Is Nothing Then
            prmTemp.Value = DBNull.Value
        Else
            prmTemp.Value = decfldProductNutritionSize
        End If
        Return prmTemp
    End Function

    ''' <summary>
    ''' Serves is a Decimal, so a fractional count such as 2.5 is accepted instead of being rounded
    ''' to a whole number.
    ''' </summary>
    Friend Shared Function ParamfldProductNutritionServes(ByVal decfldProductNutritionServes As Nullable(Of Decimal)) As SqlParameter
        Dim prmTemp As New SqlParameter
        prmTemp.ParameterName = "@fldProductNutritionServes"
        prmTemp.SqlDbType = SqlDbType.Money
        If decfldProductNutritionServes Is Nothing Then
            prmTemp.Value = DBNull.Value
        Else
            prmTemp.Value = decfldProductNutritionServes
        End If
        Return prmTemp
    End Function

    ''' <summary>
    ''' Category key as BigInt; Nothing stores NULL for a product with no category value.
    ''' </summary>
    Friend Shared Function ParamfldProductCategoryID(ByVal lngfldProductCategoryID As Nullable(Of Long)) As SqlParameter
        Dim prmTemp As New SqlParameter
        prmTemp.ParameterName = "@fldProductCategoryID"
        prmTemp.SqlDbType = SqlDbType.BigInt
        If lngfldProductCategoryID Is Nothing Then
            prmTemp.Value = DBNull.Value
        Else
            prmTemp.Value = lngfldProductCategoryID
        End If
        Return prmTemp
    End Function

    Friend Shared Function ParamfldProductNutritionFatTotal(ByVal decfldProductNutritionFatTotal As Nullable(Of Decimal)) As SqlParameter
        Dim prmTemp As New SqlParameter
        prmTemp.ParameterName = "@fldProductNutritionFatTotal"
        prmTemp.SqlDbType = SqlDbType.Money
        If decfldProductNutritionFatTotal Is Nothing Then
            prmTemp.Value = DBNull.Value
        Else
            prmTemp.Value = decfldProductNutritionFatTotal
        End If
        Return prmTemp
    End Function


    ''' <summary>
    ''' Each custom text field has its own parameter name, so several can be bound in the same
    ''' command without clashing.
    ''' </summary>
    Friend Shared Function ParamfldProductCustom3(ByVal strfldProductCustom3 As String) As SqlParameter
        Dim prmTemp As New SqlParameter
        prmTemp.ParameterName = "@fldProductCustom3"
        prmTemp.SqlDbType = SqlDbType.VarChar
        If strfldProductCustom3 Is Nothing Then
            prmTemp.Value = DBNull.Value
        Else
            prmTemp.Value = strfldProductCustom3
        End If
        Return prmTemp
    End Function
    ''' <summary>
    ''' Builds the contains pattern for the third custom field; Nothing must not be passed, because
    ''' Replace would throw.
    ''' </summary>
    Friend Shared Function LikeParamfldProductCustom3(ByVal strfldProductCustom3 As String) As SqlParameter
           Dim prmTemp As New SqlParameter
        prmTemp.ParameterName = "@fldProductCustom3"
        prmTemp.SqlDbType = SqlDbType.VarChar
        prmTemp.Value = "%" & strfldProductCustom3.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"
        Return prmTemp
    End Function

    ''' <summary>
    ''' Nothing stores NULL; an empty string stores empty text for this custom field.
    ''' </summary>
    Friend Shared Function ParamfldProductCustom2(ByVal strfldProductCustom2 As String) As SqlParameter
        Dim prmTemp As New SqlParameter
        prmTemp.ParameterName = "@fldProductCustom2"
        prmTemp.SqlDbType = SqlDbType.VarChar
        If strfldProductCustom2 Is Nothing Then
            prmTemp.Value = DBNull.Value
        Else
            prmTemp.Value = strfldProductCustom2
        End If
        Return prmTemp
    End Function
    ''' <summary>
    ''' For example, the input 10% becomes %10[%]%, so it matches only text containing the literal
    ''' characters 10%.
    ''' </summary>
    Friend Shared Function LikeParamfldProductCustom2(ByVal strfldProductCustom2 As String) As SqlParameter
           Dim prmTemp As New SqlParameter
        prmTemp.ParameterName = "@fldProductCustom2"
        prmTemp.SqlDbType = SqlDbType.VarChar
        prmTemp.Value = "%" & strfldProductCustom2.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"
        Return prmTemp
    End Function

    ''' <summary>
    ''' Binds the first custom field exactly, or as NULL when the argument is Nothing.
    ''' </summary>
    Friend Shared Function ParamfldProductCustom1(ByVal strfldProductCustom1 As String) As SqlParameter
        Dim prmTemp As New SqlParameter
        prmTemp.ParameterName = "@fldProductCustom1"
        prmTemp.SqlDbType = SqlDbType.VarChar
        If strfldProductCustom1 Is Nothing Then
            prmTemp.Value = DBNull.Value
        Else
            prmTemp.Value = strfldProductCustom1
        End If
        Return prmTemp
    End Function
    ''' <summary>
    ''' The pattern is always wrapped in % on both sides, so there is no starts-with or ends-with
    ''' form for this field.
    ''' </summary>
    Friend Shared Function LikeParamfldProductCustom1(ByVal strfldProductCustom1 As String) As SqlParameter
           Dim prmTemp As New SqlParameter
        prmTemp.ParameterName = "@fldProductCustom1"
        prmTemp.SqlDbType = SqlDbType.VarChar
        prmTemp.Value = "%" & strfldProductCustom1.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"
        Return prmTemp
    End Function

    ''' <summary>
    ''' Binds CustomText2 exactly, or as NULL when the argument is Nothing.
    ''' </summary>
    Friend Shared Function ParamfldProductCustomText2(ByVal strfldProductCustomText2 As String) As SqlParameter
        Dim prmTemp As New SqlParameter
        prmTemp.ParameterName = "@fldProductCustomText2"
        prmTemp.SqlDbType = SqlDbType.VarChar
        If strfldProductCustomText2 Is Nothing Then
            prmTemp.Value = DBNull.Value
        Else
            prmTemp.Value = strfldProductCustomText2
        End If
        Return prmTemp
    End Function
    ''' <summary>
    ''' Input made only of wildcards, such as %, is escaped to %[%]% and so matches only text
    ''' containing a literal percent sign, not every row.
    ''' </summary>
    Friend Shared Function LikeParamfldProductCustomText2(ByVal strfldProductCustomText2 As String) As SqlParameter
           Dim prmTemp As New SqlParameter
        prmTemp.ParameterName = "@fldProductCustomText2"
        prmTemp.SqlDbType = SqlDbType.VarChar
        prmTemp.Value = "%" & strfldProductCustomText2.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"
        Return prmTemp
    End Function

    Friend Shared Function ParamfldProductCustomText1(ByVal strfldProductCustomText1 As String) As SqlParameter
        Dim prmTemp As New SqlParameter
        prmTemp.ParameterName = "@fldProductCustomText1"
        prmTemp.SqlDbType = SqlDbType.VarChar
        If strfldProductCustomText1 Is Nothing Then
            prmTemp.Value = DBNull.Value
        Else
            prmTemp.Value = strfldProductCustomText1
        End If
        Return prmTemp
    End Function
    ''' <summary>
    ''' Because the name is shared with ParamfldProductCustomText1, a command should carry only one
    ''' of the two for this column; both together would declare the same variable twice.
    ''' </summary>
    Friend Shared Function LikeParamfldProductCustomText1(ByVal strfldProductCustomText1 As String) As SqlParameter
           Dim prmTemp As New SqlParameter
        prmTemp.ParameterName = "@fldProductCustomText1"
        prmTemp.SqlDbType = SqlDbType.VarChar
        prmTemp.Value = "%" & strfldProductCustomText1.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"
        Return prmTemp
    End Function

    ''' <summary>
    ''' Packed weight is sent as Money, or as NULL when the argument is Nothing.
    ''' </summary>
    Friend Shared Function ParamfldProductPackedWeight(ByVal decfldProductPackedWeight As Nullable(Of Decimal)) As SqlParameter
        Dim prmTemp As New SqlParameter
        prmTemp.ParameterName = "@fldProductPackedWeight"
        prmTemp.SqlDbType = SqlDbType.Money
        If decfldProductPackedWeight Is Nothing Then
            prmTemp.Value = DBNull.Value
        Else
            prmTemp.Value = decfldProductPackedWeight
        End If
        Return prmTemp
    End Function

    '************Price table************
    Friend Shared Function ParamfldPriceRetailCost(ByVal decfldPriceRetailCost As Nullable(Of Decimal)) As SqlParameter
        ' For price amounts Money fits naturally; 9.99 is sent as 9.9900, and extra fractional
        ' digits beyond four are not kept.
        Dim prmTemp As New SqlParameter
        prmTemp.ParameterName = "@fldPriceRetailCost"
        prmTemp.SqlDbType = SqlDbType.Money
        If decfldPriceRetailCost Is Nothing Then
            prmTemp.Value = DBNull.Value
        Else
            prmTemp.Value = decfldPriceRetailCost
        End If
        Return prmTemp
    End Function

    ''' <summary>
    ''' This price is bound independently of the cost; no margin or ordering between cost and prices
    ''' is computed here.
    ''' </summary>
    Friend Shared Function ParamfldPriceRetailPrice1(ByVal decfldPriceRetailPrice1 As Nullable(Of Decimal)) As SqlParameter
        Dim prmTemp As New SqlParameter
        prmTemp.ParameterName = "@fldPriceRetailPrice1"
        prmTemp.SqlDbType = SqlDbType.Money
        If decfldPriceRetailPrice1 Is Nothing Then
            prmTemp.Value = DBNull.Value
        Else
            prmTemp.Value = decfldPriceRetailPrice1
        End If
        Return prmTemp
    End Function

    ''' <summary>
    ''' Tiers 2 and 3 use the same Money mapping as tier 1; Nothing stores NULL for that tier alone.
    ''' </summary>
    Friend Shared Function ParamfldPriceRetailPrice2(ByVal decfldPriceRetailPrice2 As Nullable(Of Decimal)) As SqlParameter
        Dim prmTemp As New SqlParameter
        prmTemp.ParameterName = "@fldPriceRetailPrice2"
        prmTemp.SqlDbType = SqlDbType.Money
        If decfldPriceRetailPrice2 Is Nothing Then
            prmTemp.Value = DBNull.Value
        Else
            prmTemp.Value = decfldPriceRetailPrice2
        End If
        Return prmTemp
    End Function

    ''' <summary>
    ''' Each price tier is its own named parameter, so the SQL text decides which tiers a command
    ''' reads or writes.
    ''' </summary>
    Friend Shared Function ParamfldPriceRetailPrice3(ByVal decfldPriceRetailPrice3 As Nullable(Of Decimal)) As SqlParameter
        Dim prmTemp As New SqlParameter
        prmTemp.ParameterName = "@fldPriceRetailPrice3"
        prmTemp.SqlDbType = SqlDbType.Money
        If decfldPriceRetailPrice3 Is Nothing Then
            prmTemp.Value = DBNull.Value
        Else
            prmTemp.Value = decfldPriceRetailPrice3
        End If
        Return prmTemp
    End Function

#End Region

End Class
