' Builds typed SqlParameter objects for the SalesProducts columns and filters an in-memory
' SalesProducts table with them. LookupDataTableFromTable takes parameters made by the Param
' factories below. It takes each parameter's name without its leading '@' as a column name and
' turns its value into an equality term of a DataTable.Select expression. It then copies the
' matching rows into a new table. The Param factories pair each column with a SqlDbType, and most
' of them send DBNull when no value is given. The LikeParam factories build a contains-pattern
' with LIKE wildcards escaped. The nested clsDtSalesProducts is the typed table that holds one
' DataColumn reference per column.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports Valtatia.Logging

Partial Public NotInheritable Class clsDbSalesProducts

    ''' <summary>
    ''' Filters dtTable in memory and returns the matching rows as a new table, leaving dtTable
    ''' unchanged. Each parameter adds one term, and the terms are joined with AND, so every
    ''' condition must match. With no parameters the filter string is empty, and Select with an
    ''' empty filter returns every row, so the result is a full copy. A value of DBNull (what the
    ''' nullable factories produce for no value) matches none of the typed branches and raises the
    ''' unsupported-type error, so a null match cannot be asked for here.
    ''' </summary>
    Friend Shared Function LookupDataTableFromTable(ByVal dtTable As clsDtSalesProducts, ByVal ParamArray aspParams() As SqlParameter) As clsDtSalesProducts
        ' objTrace is disposed when control leaves the Using block, whether the function returns
        ' or throws.
        Using objTrace As New modPerformance.TraceObject()
            Dim lstFilters As New List(Of String)
            Dim spParam As SqlParameter
            Dim adrRows() As clsDrSalesProducts
            Dim drRow As clsDrSalesProducts
            Dim dtResult As clsDtSalesProducts
            Try
                ' A separate result table is filled so that ImportRow copies rows out of dtTable
                ' instead of moving them.
                dtResult = New clsDtSalesProducts()
                For Each spParam In aspParams
                    ' The column name is taken with Substring(1), so a name without '@' would lose
                    ' its first real character: "fldSaleID" would filter on "ldSaleID". Rejecting
                    ' such names keeps that from happening silently.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' The order of the type tests matters. String is tested first, so a
                    ' numeric-looking string such as "123" is quoted as text rather than written
                    ' as a number. Boolean and DateTime are also tested before IsNumeric, so those
                    ' values never reach the numeric branch.
                    If TypeOf spParam.Value Is String Then
                        ' Single quotes are doubled for the filter-expression literal: a code of
                        ' AB'C becomes fldSaleProductCode = 'AB''C'.
                        lstFilters.Add(spParam.ParameterName.Substring(1) & " = '" & CStr(spParam.Value).Replace("'", "''") & "'")
                    ElseIf TypeOf spParam.Value Is Boolean Then
                        ' CStr on a Boolean gives "True" or "False", which is written quoted, for
                        ' example fldSaleProductManualPrice = 'True'.
                        lstFilters.Add(spParam.ParameterName.Substring(1) & " = '" & CStr(CBool(spParam.Value)) & "'")
                    ElseIf TypeOf spParam.Value Is DateTime Then
                        ' Dates go between # delimiters in invariant month/day/year order with
                        ' seven fractional-second digits, so the current culture cannot reorder
                        ' the day and month or drop the sub-second part.
                        lstFilters.Add(String.Format(Globalization.CultureInfo.InvariantCulture.DateTimeFormat, spParam.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", spParam.Value))
                    ElseIf IsNumeric(spParam.Value) Then
                        ' Invariant number formatting keeps '.' as the decimal separator in every
                        ' culture: a price of 12.5 gives fldSaleProductPrice = 12.5, never 12,5.
                        lstFilters.Add(String.Format(Globalization.CultureInfo.InvariantCulture.NumberFormat, spParam.ParameterName.Substring(1) & " = {0}", spParam.Value))
                    ElseIf TypeOf spParam.Value Is Guid Then
                        ' A Guid is compared as its quoted standard string form.
                        lstFilters.Add(spParam.ParameterName.Substring(1) & " = '" & spParam.Value.ToString() & "'")
                    Else
                        ' Any other value type ends the whole lookup. This exception is caught
                        ' below and wrapped with the table name.
                        Throw New ApplicationException("Cannot select by data type '" & spParam.Value.GetType().ToString() & "' on field [" & spParam.ParameterName.Substring(1) & "]")
                    End If
                Next
                ' Two parameters, for example a sale ID of 5 and a code of X, give the filter
                ' "fldSaleID = 5 AND fldSaleProductCode = 'X'". The result of Select is cast to
                ' the typed row array so that the rows can be imported as clsDrSalesProducts.
                adrRows = CType(dtTable.Select(String.Join(" AND ", lstFilters.ToArray())), clsDrSalesProducts())
                ' Guards against a Nothing array so the import loop is skipped instead of failing.
                If adrRows IsNot Nothing Then
                    For Each drRow In adrRows
                        dtResult.ImportRow(drRow)
                    Next
                End If
            Catch exAbort As Threading.ThreadAbortException
                ' A thread abort is passed on unchanged so it is not logged or wrapped as an
                ' ordinary failure.
                Throw
            Catch ex As Exception
                ' The original error goes to the trace object first. It is then wrapped with the
                ' method and table name, and the original stays available as InnerException.
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbSalesProducts.LookupDataTableFromTable: Error filtering data in table ""SalesProducts"": " & ex.Message, ex)
            End Try
            ' Reached only when no exception was thrown. The Using block still disposes objTrace
            ' after the return value is taken.
            Return dtResult
        End Using
    End Function

    ''' <summary>
    ''' Each Param factory names its parameter "@" plus the column name. That is the form
    ''' LookupDataTableFromTable requires, because it strips the '@' to find the column. The sale ID
    ''' is a Long, so it maps to BigInt.
    ''' </summary>
    Friend Shared Function ParamfldSaleID(ByVal lngfldSaleID As Long) As SqlParameter
        Return New SqlParameter With {.ParameterName = "@fldSaleID", .SqlDbType = SqlDbType.BigInt, .Value = lngfldSaleID}
    End Function

    ''' <summary>
    ''' Non-nullable Integer argument: the value is always set, so this factory cannot produce
    ''' DBNull.
    ''' </summary>
    Friend Shared Function ParamfldSaleProductID(ByVal intfldSaleProductID As Integer) As SqlParameter
        Return New SqlParameter With {.ParameterName = "@fldSaleProductID", .SqlDbType = SqlDbType.Int, .Value = intfldSaleProductID}
    End Function

    ''' <summary>
    ''' A Nothing code becomes DBNull.Value, while an empty string is kept as an empty string.
    ''' </summary>
    Friend Shared Function ParamfldSaleProductCode(ByVal strfldSaleProductCode As String) As SqlParameter
        Dim spParam As New SqlParameter()
        spParam.ParameterName = "@fldSaleProductCode"
        spParam.SqlDbType = SqlDbType.VarChar
        If strfldSaleProductCode Is Nothing Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = strfldSaleProductCode
        End If
        Return spParam
    End Function

    ''' <summary>
    ''' Escapes LIKE wildcards by putting '[', '%' and '_' inside brackets, then wraps the text in
    ''' '%' for a contains-match. '[' is replaced first so the brackets added by the later
    ''' replacements are not escaped again. For example, 10%_A becomes %10[%][_]A%. The argument
    ''' must not be Nothing, because Replace is called on it directly.
    ''' </summary>
    Friend Shared Function LikeParamfldSaleProductCode(ByVal strfldSaleProductCode As String) As SqlParameter
        Return New SqlParameter With {.ParameterName = "@fldSaleProductCode", .SqlDbType = SqlDbType.VarChar, .Value = "%" & strfldSaleProductCode.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"}
    End Function

    ''' <summary>
    ''' Weight is a Decimal but is declared as Money, like the other price and tax amounts in this
    ''' file.
    ''' </summary>
    Friend Shared Function ParamfldSaleProductWeight(ByVal decfldSaleProductWeight As Decimal) As SqlParameter
        Return New SqlParameter With {.ParameterName = "@fldSaleProductWeight", .SqlDbType = SqlDbType.Money, .Value = decfldSaleProductWeight}
    End Function

    Friend Shared Function ParamfldSaleProductPrice(ByVal decfldSaleProductPrice As Decimal) As SqlParameter
        Return New SqlParameter With {.ParameterName = "@fldSaleProductPrice", .SqlDbType = SqlDbType.Money, .Value = decfldSaleProductPrice}
    End Function

    ''' <summary>
    ''' Quantity is non-nullable, so a value is always sent.
    ''' </summary>
    Friend Shared Function ParamfldSaleProductQuantity(ByVal intfldSaleProductQuantity As Integer) As SqlParameter
        Return New SqlParameter With {.ParameterName = "@fldSaleProductQuantity", .SqlDbType = SqlDbType.Int, .Value = intfldSaleProductQuantity}
    End Function

    ''' <summary>
    ''' Unlike the other string factories, this one stores a Nothing description as it is instead of
    ''' converting it to DBNull.Value.
    ''' </summary>
    Friend Shared Function ParamfldSaleProductDescription(ByVal strfldSaleProductDescription As String) As SqlParameter
        Return New SqlParameter With {.ParameterName = "@fldSaleProductDescription", .SqlDbType = SqlDbType.VarChar, .Value = strfldSaleProductDescription}
    End Function

    ''' <summary>
    ''' Same bracket escaping and % wrapping as LikeParamfldSaleProductCode. A Nothing description
    ''' throws when Replace is called.
    ''' </summary>
    Friend Shared Function LikeParamfldSaleProductDescription(ByVal strfldSaleProductDescription As String) As SqlParameter
        Return New SqlParameter With {.ParameterName = "@fldSaleProductDescription", .SqlDbType = SqlDbType.VarChar, .Value = "%" & strfldSaleProductDescription.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"}
    End Function

    ''' <summary>
    ''' Nullable pattern used by most of the following factories: an empty Decimal? becomes
    ''' DBNull.Value, otherwise the held value is assigned.
    ''' </summary>
    Friend Shared Function ParamfldSaleProductTax(ByVal decfldSaleProductTax As Decimal?) As SqlParameter
        Dim spParam As New SqlParameter()
        spParam.ParameterName = "@fldSaleProductTax"
        spParam.SqlDbType = SqlDbType.Money
        If Not decfldSaleProductTax.HasValue Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = decfldSaleProductTax
        End If
        Return spParam
    End Function

    ''' <summary>
    ''' Same nullable pattern for the Money-typed PriceOrg column.
    ''' </summary>
    Friend Shared Function ParamfldSaleProductPriceOrg(ByVal decfldSaleProductPriceOrg As Decimal?) As SqlParameter
        Dim spParam As New SqlParameter()
        spParam.ParameterName = "@fldSaleProductPriceOrg"
        spParam.SqlDbType = SqlDbType.Money
        If Not decfldSaleProductPriceOrg.HasValue Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = decfldSaleProductPriceOrg
        End If
        Return spParam
    End Function

    ''' <summary>
    ''' Same nullable pattern for the Money-typed PricePerUnit column.
    ''' </summary>
    Friend Shared Function ParamfldSaleProductPricePerUnit(ByVal decfldSaleProductPricePerUnit As Decimal?) As SqlParameter
        Dim spParam As New SqlParameter()
        spParam.ParameterName = "@fldSaleProductPricePerUnit"
        spParam.SqlDbType = SqlDbType.Money
        If Not decfldSaleProductPricePerUnit.HasValue Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = decfldSaleProductPricePerUnit
        End If
        Return spParam
    End Function

    ''' <summary>
    ''' A Boolean? maps to Bit, with no value sending DBNull rather than False.
    ''' </summary>
    Friend Shared Function ParamfldSaleProductManualWeight(ByVal blnfldSaleProductManualWeight As Boolean?) As SqlParameter
        Dim spParam As New SqlParameter()
        spParam.ParameterName = "@fldSaleProductManualWeight"
        spParam.SqlDbType = SqlDbType.Bit
        If Not blnfldSaleProductManualWeight.HasValue Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = blnfldSaleProductManualWeight
        End If
        Return spParam
    End Function

    ''' <summary>
    ''' ManualPrice takes a plain Boolean, so unlike the other Bit factories it always sends True or
    ''' False and never DBNull.
    ''' </summary>
    Friend Shared Function ParamfldSaleProductManualPrice(ByVal blnfldSaleProductManualPrice As Boolean) As SqlParameter
        Return New SqlParameter With {.ParameterName = "@fldSaleProductManualPrice", .SqlDbType = SqlDbType.Bit, .Value = blnfldSaleProductManualPrice}
    End Function

    ''' <summary>
    ''' Same nullable Bit pattern for the WeightBased column.
    ''' </summary>
    Friend Shared Function ParamfldSaleProductWeightBased(ByVal blnfldSaleProductWeightBased As Boolean?) As SqlParameter
        Dim spParam As New SqlParameter()
        spParam.ParameterName = "@fldSaleProductWeightBased"
        spParam.SqlDbType = SqlDbType.Bit
        If Not blnfldSaleProductWeightBased.HasValue Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = blnfldSaleProductWeightBased
        End If
        Return spParam
    End Function

    ''' <summary>
    ''' Same nullable Money pattern for the CostPrice column.
    ''' </summary>
    Friend Shared Function ParamfldSaleProductCostPrice(ByVal decfldSaleProductCostPrice As Decimal?) As SqlParameter
        Dim spParam As New SqlParameter()
        spParam.ParameterName = "@fldSaleProductCostPrice"
        spParam.SqlDbType = SqlDbType.Money
        If Not decfldSaleProductCostPrice.HasValue Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = decfldSaleProductCostPrice
        End If
        Return spParam
    End Function

    ''' <summary>
    ''' An Integer? gift card ID maps to Int, with no value sending DBNull.
    ''' </summary>
    Friend Shared Function ParamGiftCardID(ByVal intGiftCardID As Integer?) As SqlParameter
        Dim spParam As New SqlParameter()
        spParam.ParameterName = "@GiftCardID"
        spParam.SqlDbType = SqlDbType.Int
        If Not intGiftCardID.HasValue Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = intGiftCardID
        End If
        Return spParam
    End Function

    ''' <summary>
    ''' The scanned barcode follows the string rule: Nothing becomes DBNull, and any other string,
    ''' including an empty one, is sent as it is.
    ''' </summary>
    Friend Shared Function ParamScannedBarcode(ByVal strScannedBarcode As String) As SqlParameter
        Dim spParam As New SqlParameter()
        spParam.ParameterName = "@ScannedBarcode"
        spParam.SqlDbType = SqlDbType.VarChar
        If strScannedBarcode Is Nothing Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = strScannedBarcode
        End If
        Return spParam
    End Function

    ''' <summary>
    ''' Contains-pattern for the barcode. The same escape order and the same rule against a Nothing
    ''' argument apply as for the other LikeParam factories.
    ''' </summary>
    Friend Shared Function LikeParamScannedBarcode(ByVal strScannedBarcode As String) As SqlParameter
        Return New SqlParameter With {.ParameterName = "@ScannedBarcode", .SqlDbType = SqlDbType.VarChar, .Value = "%" & strScannedBarcode.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"}
    End Function

    ''' <summary>
    ''' Same nullable Bit pattern for the IsWeightCalculated column.
    ''' </summary>
    Friend Shared Function ParamIsWeightCalculated(ByVal blnIsWeightCalculated As Boolean?) As SqlParameter
        Dim spParam As New SqlParameter()
        spParam.ParameterName = "@IsWeightCalculated"
        spParam.SqlDbType = SqlDbType.Bit
        If Not blnIsWeightCalculated.HasValue Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = blnIsWeightCalculated
        End If
        Return spParam
    End Function

    ''' <summary>
    ''' Same nullable Int pattern for the ParentSaleProductID column.
    ''' </summary>
    Friend Shared Function ParamParentSaleProductID(ByVal intParentSaleProductID As Integer?) As SqlParameter
        Dim spParam As New SqlParameter()
        spParam.ParameterName = "@ParentSaleProductID"
        spParam.SqlDbType = SqlDbType.Int
        If Not intParentSaleProductID.HasValue Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = intParentSaleProductID
        End If
        Return spParam
    End Function

    ''' <summary>
    ''' A Guid? maps to UniqueIdentifier, and an empty value sends DBNull.
    ''' </summary>
    Friend Shared Function ParamPosKitItemID(ByVal guidPosKitItemID As Guid?) As SqlParameter
        Dim spParam As New SqlParameter()
        spParam.ParameterName = "@PosKitItemID"
        spParam.SqlDbType = SqlDbType.UniqueIdentifier
        If Not guidPosKitItemID.HasValue Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = guidPosKitItemID
        End If
        Return spParam
    End Function

    ''' <summary>
    ''' Same nullable UniqueIdentifier pattern for the PosKitID column.
    ''' </summary>
    Friend Shared Function ParamPosKitID(ByVal guidPosKitID As Guid?) As SqlParameter
        Dim spParam As New SqlParameter()
        spParam.ParameterName = "@PosKitID"
        spParam.SqlDbType = SqlDbType.UniqueIdentifier
        If Not guidPosKitID.HasValue Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = guidPosKitID
        End If
        Return spParam
    End Function

    ''' <summary>
    ''' Notes is the only string here typed NVarChar, so Unicode text is sent as it is. The other
    ''' text columns use VarChar.
    ''' </summary>
    Friend Shared Function ParamNotes(ByVal strNotes As String) As SqlParameter
        Dim spParam As New SqlParameter()
        spParam.ParameterName = "@Notes"
        spParam.SqlDbType = SqlDbType.NVarChar
        If strNotes Is Nothing Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = strNotes
        End If
        Return spParam
    End Function

    ''' <summary>
    ''' The contains-pattern for notes keeps the NVarChar type so it matches the Notes column.
    ''' </summary>
    Friend Shared Function LikeParamNotes(ByVal strNotes As String) As SqlParameter
        Return New SqlParameter With {.ParameterName = "@Notes", .SqlDbType = SqlDbType.NVarChar, .Value = "%" & strNotes.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"}
    End Function

    ''' <summary>
    ''' Same nullable Bit pattern for the IsSpecial column.
    ''' </summary>
    Friend Shared Function ParamIsSpecial(ByVal blnIsSpecial As Boolean?) As SqlParameter
        Dim spParam As New SqlParameter()
        spParam.ParameterName = "@IsSpecial"
        spParam.SqlDbType = SqlDbType.Bit
        If Not blnIsSpecial.HasValue Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = blnIsSpecial
        End If
        Return spParam
    End Function

    ''' <summary>
    ''' Same nullable Money pattern for the PriceBreakPricePerUnitIncTax column.
    ''' </summary>
    Friend Shared Function ParamPriceBreakPricePerUnitIncTax(ByVal decPriceBreakPricePerUnitIncTax As Decimal?) As SqlParameter
        Dim spParam As New SqlParameter()
        spParam.ParameterName = "@PriceBreakPricePerUnitIncTax"
        spParam.SqlDbType = SqlDbType.Money
        If Not decPriceBreakPricePerUnitIncTax.HasValue Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = decPriceBreakPricePerUnitIncTax
        End If
        Return spParam
    End Function

    ''' <summary>
    ''' Same nullable Money pattern for the PriceBreakTaxPerItem column.
    ''' </summary>
    Friend Shared Function ParamPriceBreakTaxPerItem(ByVal decPriceBreakTaxPerItem As Decimal?) As SqlParameter
        Dim spParam As New SqlParameter()
        spParam.ParameterName = "@PriceBreakTaxPerItem"
        spParam.SqlDbType = SqlDbType.Money
        If Not decPriceBreakTaxPerItem.HasValue Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = decPriceBreakTaxPerItem
        End If
        Return spParam
    End Function

    ''' <summary>
    ''' Same nullable Bit pattern for the Taxable column.
    ''' </summary>
    Friend Shared Function ParamTaxable(ByVal blnTaxable As Boolean?) As SqlParameter
        Dim spParam As New SqlParameter()
        spParam.ParameterName = "@Taxable"
        spParam.SqlDbType = SqlDbType.Bit
        If Not blnTaxable.HasValue Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = blnTaxable
        End If
        Return spParam
    End Function

    ''' <summary>
    ''' Same string rule as the code and barcode factories for the ProductPLU column.
    ''' </summary>
    Friend Shared Function ParamProductPLU(ByVal strProductPLU As String) As SqlParameter
        Dim spParam As New SqlParameter()
        spParam.ParameterName = "@ProductPLU"
        spParam.SqlDbType = SqlDbType.VarChar
        If strProductPLU Is Nothing Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = strProductPLU
        End If
        Return spParam
    End Function

    ''' <summary>
    ''' Contains-pattern for the PLU. The argument must not be Nothing.
    ''' </summary>
    Friend Shared Function LikeParamProductPLU(ByVal strProductPLU As String) As SqlParameter
        Return New SqlParameter With {.ParameterName = "@ProductPLU", .SqlDbType = SqlDbType.VarChar, .Value = "%" & strProductPLU.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"}
    End Function

    ''' <summary>
    ''' Same nullable Bit pattern for the Printed column.
    ''' </summary>
    Friend Shared Function ParamPrinted(ByVal blnPrinted As Boolean?) As SqlParameter
        Dim spParam As New SqlParameter()
        spParam.ParameterName = "@Printed"
        spParam.SqlDbType = SqlDbType.Bit
        If Not blnPrinted.HasValue Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = blnPrinted
        End If
        Return spParam
    End Function

    ''' <summary>
    ''' Same string rule for the GiftCardCode column: Nothing becomes DBNull.
    ''' </summary>
    Friend Shared Function ParamGiftCardCode(ByVal strGiftCardCode As String) As SqlParameter
        Dim spParam As New SqlParameter()
        spParam.ParameterName = "@GiftCardCode"
        spParam.SqlDbType = SqlDbType.VarChar
        If strGiftCardCode Is Nothing Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = strGiftCardCode
        End If
        Return spParam
    End Function

    ''' <summary>
    ''' Contains-pattern for the gift card code, escaped in the same order as the other LikeParam
    ''' factories.
    ''' </summary>
    Friend Shared Function LikeParamGiftCardCode(ByVal strGiftCardCode As String) As SqlParameter
        Return New SqlParameter With {.ParameterName = "@GiftCardCode", .SqlDbType = SqlDbType.VarChar, .Value = "%" & strGiftCardCode.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"}
    End Function

    ''' <summary>
    ''' Same nullable Bit pattern for the IsPriceBreak column.
    ''' </summary>
    Friend Shared Function ParamIsPriceBreak(ByVal blnIsPriceBreak As Boolean?) As SqlParameter
        Dim spParam As New SqlParameter()
        spParam.ParameterName = "@IsPriceBreak"
        spParam.SqlDbType = SqlDbType.Bit
        If Not blnIsPriceBreak.HasValue Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = blnIsPriceBreak
        End If
        Return spParam
    End Function

    Partial Public Class clsDtSalesProducts
        Inherits System.Data.TypedTableBase(Of clsDrSalesProducts)

        ''' <summary>
        ''' One field per table column, each returned unchanged by its matching Column property. The
        ''' constructors call InitClass or InitVars, and until one of them assigns these fields they
        ''' stay Nothing.
        ''' </summary>
        Private m_dcfldSaleID As System.Data.DataColumn
        Private m_dcfldSaleProductID As System.Data.DataColumn
        Private m_dcfldSaleProductCode As System.Data.DataColumn
        Private m_dcfldSaleProductWeight As System.Data.DataColumn
        Private m_dcfldSaleProductPrice As System.Data.DataColumn
        Private m_dcfldSaleProductQuantity As System.Data.DataColumn
        Private m_dcfldSaleProductDescription As System.Data.DataColumn
        Private m_dcfldSaleProductTax As System.Data.DataColumn
        Private m_dcfldSaleProductPriceOrg As System.Data.DataColumn
        Private m_dcfldSaleProductPricePerUnit As System.Data.DataColumn
        Private m_dcfldSaleProductManualWeight As System.Data.DataColumn
        Private m_dcfldSaleProductManualPrice As System.Data.DataColumn
        Private m_dcfldSaleProductWeightBased As System.Data.DataColumn
        Private m_dcfldSaleProductCostPrice As System.Data.DataColumn
        Private m_dcGiftCardID As System.Data.DataColumn
        Private m_dcScannedBarcode As System.Data.DataColumn
        Private m_dcIsWeightCalculated As System.Data.DataColumn
        Private m_dcParentSaleProductID As System.Data.DataColumn
        Private m_dcPosKitItemID As System.Data.DataColumn
        Private m_dcPosKitID As System.Data.DataColumn
        Private m_dcNotes As System.Data.DataColumn
        Private m_dcIsSpecial As System.Data.DataColumn
        Private m_dcPriceBreakPricePerUnitIncTax As System.Data.DataColumn
        Private m_dcPriceBreakTaxPerItem As System.Data.DataColumn
        Private m_dcTaxable As System.Data.DataColumn
        Private m_dcProductPLU As System.Data.DataColumn
        Private m_dcPrinted As System.Data.DataColumn
        Private m_dcGiftCardCode As System.Data.DataColumn
        Private m_dcIsPriceBreak As System.Data.DataColumn

        ''' <summary>
        ''' Sets the fixed table name "SalesProducts" before building the table. InitClass runs
        ''' between BeginInit and EndInit so that the table defers its initialisation-time
        ''' processing until all of its setup is done.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Me.TableName = "SalesProducts"
            Me.BeginInit()
            Call InitClass()
            Me.EndInit()
        End Sub

        ''' <summary>
        ''' Copies only table-level settings from another table, not its columns or rows.
        ''' CaseSensitive, Locale and Namespace are copied only where they differ from the source
        ''' table's DataSet. The source must belong to a DataSet, because table.DataSet is read
        ''' without a Nothing check.
        ''' </summary>
        Friend Sub New(ByVal table As System.Data.DataTable)
            MyBase.New()
            Me.TableName = table.TableName
            If (table.CaseSensitive <> table.DataSet.CaseSensitive) Then
                Me.CaseSensitive = table.CaseSensitive
            End If
            If (table.Locale.ToString <> table.DataSet.Locale.ToString) Then
                Me.Locale = table.Locale
            End If
            If (table.Namespace <> table.DataSet.Namespace) Then
                Me.Namespace = table.Namespace
            End If
            Me.Prefix = table.Prefix
            Me.MinimumCapacity = table.MinimumCapacity
        End Sub

        ''' <summary>
        ''' Deserialization constructor: the base class restores the table, then InitVars is called
        ''' to set the column fields.
        ''' </summary>
        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
            Call InitVars()
        End Sub

        ''' <summary>
        ''' The Column properties return the stored references without looking them up by name, so
        ''' they give Nothing if the fields have not been set.
        ''' </summary>
        Public ReadOnly Property fldSaleIDColumn() As System.Data.DataColumn
            Get
                Return Me.m_dcfldSaleID
            End Get
        End Property

        Public ReadOnly Property fldSaleProductIDColumn() As System.Data.DataColumn
            Get
                Return Me.m_dcfldSaleProductID
            End Get
        End Property

        Public ReadOnly Property fldSaleProductCodeColumn() As System.Data.DataColumn
            Get
                Return Me.m_dcfldSaleProductCode
            End Get
        End Property

        Public ReadOnly Property fldSaleProductWeightColumn() As System.Data.DataColumn
            Get
                Return Me.m_dcfldSaleProductWeight
            End Get
        End Property

        Public ReadOnly Property fldSaleProductPriceColumn() As System.Data.DataColumn
            Get
                Return Me.m_dcfldSaleProductPrice
            End Get
        End Property

        Public ReadOnly Property fldSaleProductQuantityColumn() As System.Data.DataColumn
            Get
                Return Me.m_dcfldSaleProductQuantity
            End Get
        End Property

        Public ReadOnly Property fldSaleProductDescriptionColumn() As System.Data.DataColumn
            Get
                Return Me.m_dcfldSaleProductDescription
            End Get
        End Property

        Public ReadOnly Property fldSaleProductTaxColumn() As System.Data.DataColumn
            Get
                Return Me.m_dcfldSaleProductTax
            End Get
        End Property

        Public ReadOnly Property fldSaleProductPriceOrgColumn() As System.Data.DataColumn
            Get
                Return Me.m_dcfldSaleProductPriceOrg
            End Get
        End Property

        Public ReadOnly Property fldSaleProductPricePerUnitColumn() As System.Data.DataColumn
            Get
                Return Me.m_dcfldSaleProductPricePerUnit
            End Get
        End Property

        Public ReadOnly Property fldSaleProductManualWeightColumn() As System.Data.DataColumn
            Get
                Return Me.m_dcfldSaleProductManualWeight
            End Get
        End Property

        Public ReadOnly Property fldSaleProductManualPriceColumn() As System.Data.DataColumn
            Get
                Return Me.m_dcfldSaleProductManualPrice
            End Get
        End Property

        Public ReadOnly Property fldSaleProductWeightBasedColumn() As System.Data.DataColumn
            Get
                Return Me.m_dcfldSaleProductWeightBased
            End Get
        End Property

        Public ReadOnly Property fldSaleProductCostPriceColumn() As System.Data.DataColumn
            Get
                Return Me.m_dcfldSaleProductCostPrice
            End Get
        End Property

        Public ReadOnly Property GiftCardIDColumn() As System.Data.DataColumn
            Get
                Return Me.m_dcGiftCardID
            End Get
        End Property

        Public ReadOnly Property ScannedBarcodeColumn() As System.Data.DataColumn
            Get
                Return Me.m_dcScannedBarcode
            End Get
        End Property

        Public ReadOnly Property IsWeightCalculatedColumn() As System.Data.DataColumn
            Get
                Return Me.m_dcIsWeightCalculated
            End Get
        End Property

        Public ReadOnly Property ParentSaleProductIDColumn() As System.Data.DataColumn
            Get
                Return Me.m_dcParentSaleProductID
            End Get
        End Property

        Public ReadOnly Property PosKitItemIDColumn() As System.Data.DataColumn
            Get
                Return Me.m_dcPosKitItemID
            End Get
        End Property

        Public ReadOnly Property PosKitIDColumn() As System.Data.DataColumn
            Get
                Return Me.m_dcPosKitID
            End Get
        End Property

        Public ReadOnly Property NotesColumn() As System.Data.DataColumn
            Get
                Return Me.m_dcNotes
            End Get
        End Property

        Public ReadOnly Property IsSpecialColumn() As System.Data.DataColumn
            Get
                Return Me.m_dcIsSpecial
            End Get
        End Property

        Public ReadOnly Property PriceBreakPricePerUnitIncTaxColumn() As System.Data.DataColumn
            Get
                Return Me.m_dcPriceBreakPricePerUnitIncTax
            End Get
        End Property

        Public ReadOnly Property PriceBreakTaxPerItemColumn() As System.Data.DataColumn
            Get
                Return Me.m_dcPriceBreakTaxPerItem
            End Get
        End Property

        Public ReadOnly Property TaxableColumn() As System.Data.DataColumn
            Get
                Return Me.m_dcTaxable
            End Get
        End Property

        Public ReadOnly Property ProductPLUColumn() As System.Data.DataColumn
            Get
                Return Me.m_dcProductPLU
            End Get
        End Property

        Public ReadOnly Property PrintedColumn() As System.Data.DataColumn
            Get
                Return Me.m_dcPrinted
            End Get
        End Property

        Public ReadOnly Property GiftCardCodeColumn() As System.Data.DataColumn
            Get
                Return Me.m_dcGiftCardCode
            End Get
        End Property

        Public ReadOnly Property IsPriceBreakColumn() As System.Data.DataColumn
            Get
                Return Me.m_dcIsPriceBreak
            End Get
        End Property

        ''' <summary>
        ''' Row count of the table, the same as Rows.Count.
        ''' </summary>
        Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property

        ''' <summary>
        ''' Typed indexer over Rows: an out-of-range index fails in the Rows collection, and each
        ''' row is cast to clsDrSalesProducts.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal index As Integer) As clsDrSalesProducts
            Get
                Return CType(Me.Rows(index), clsDrSalesProducts)
            End Get
        End Property

        ''' <summary>
        ''' Row-change events declared with the typed SalesProductsRowChangeEventHandler, so
        ''' handlers receive SalesProducts rows.
        ''' </summary>
        Public Event SalesProductsRowChanging As SalesProductsRowChangeEventHandler

        Public Event SalesProductsRowChanged As SalesProductsRowChangeEventHandler

    End Class

End Class
