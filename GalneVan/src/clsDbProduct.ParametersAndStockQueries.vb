Option Explicit On
Option Strict On

Imports Microsoft.PointOfService
Imports Valtatia.Barcoding
Imports Valtatia.Logging
Imports System.Data.SqlClient
Imports System.Data
Imports System.Threading
Imports Valtatia.EberApi
Imports Valtatia.ExLabel.SDK
Imports Valtatia.PosSync
Imports System.Linq
Imports Valtatia.EftposPayments

Partial Public NotInheritable Class clsDbProduct

    Friend Shared Function ParamfldPriceRetailPrice3( _
    ByVal decfldPriceRetailPrice3 As Decimal?) As SqlParameter
        Dim spParam As New SqlParameter
        spParam.ParameterName = "@fldPriceRetailPrice3"
        ' Money holds four decimal places. The prices here, and the weights that are also sent as
        ' Money, are limited to that precision.
        spParam.SqlDbType = SqlDbType.Money
        If Not decfldPriceRetailPrice3.HasValue Then
            ' A missing value becomes DBNull.Value rather than Nothing, because SqlClient treats a
            ' parameter whose Value is Nothing as not supplied. Every nullable Param function here
            ' follows this rule.
            spParam.Value = DBNull.Value
        Else
            spParam.Value = decfldPriceRetailPrice3
        End If
        Return spParam
    End Function

    Friend Shared Function ParamfldPriceRetailPrice4( _
    ByVal decfldPriceRetailPrice4 As Decimal?) As SqlParameter
        Dim spParam As New SqlParameter
        spParam.ParameterName = "@fldPriceRetailPrice4"
        spParam.SqlDbType = SqlDbType.Money
        If Not decfldPriceRetailPrice4.HasValue Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = decfldPriceRetailPrice4
        End If
        Return spParam
    End Function

    Friend Shared Function ParamfldPriceRetailPrice5( _
    ByVal decfldPriceRetailPrice5 As Decimal?) As SqlParameter
        Dim spParam As New SqlParameter
        spParam.ParameterName = "@fldPriceRetailPrice5"
        spParam.SqlDbType = SqlDbType.Money
        If Not decfldPriceRetailPrice5.HasValue Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = decfldPriceRetailPrice5
        End If
        Return spParam
    End Function

    Friend Shared Function ParamfldPriceRetailPrice6( _
    ByVal decfldPriceRetailPrice6 As Decimal?) As SqlParameter
        Dim spParam As New SqlParameter
        spParam.ParameterName = "@fldPriceRetailPrice6"
        spParam.SqlDbType = SqlDbType.Money
        If Not decfldPriceRetailPrice6.HasValue Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = decfldPriceRetailPrice6
        End If
        Return spParam
    End Function

    Friend Shared Function ParamfldProductRetailReadyDescription( _
    ByVal strfldProductRetailReadyDescription As String) As SqlParameter
        Dim spParam As New SqlParameter
        spParam.ParameterName = "@fldProductRetailReadyDescription"
        spParam.SqlDbType = SqlDbType.VarChar
        ' Only Nothing becomes NULL. An empty string is sent as an empty string.
        If strfldProductRetailReadyDescription Is Nothing Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = strfldProductRetailReadyDescription
        End If
        Return spParam
    End Function

    Friend Shared Function LikeParamfldProductRetailReadyDescription( _
    ByVal strfldProductRetailReadyDescription As String) As SqlParameter
        ' The text is wrapped for a contains match, and each % is bracketed so it matches
        ' literally; for example, 10% becomes %10[%]%. Underscore and [ are bracketed too. A
        ' Nothing argument throws on Replace, whereas the Param version sends NULL.
        Return New SqlParameter With {.ParameterName = "@fldProductRetailReadyDescription", .SqlDbType = SqlDbType.VarChar, .Value = "%" + strfldProductRetailReadyDescription.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") + "%"}
    End Function

    Friend Shared Function ParamfldProductPickedTarget( _
     ByVal intfldProductPickedTarget As Integer?) As SqlParameter
        Dim spParam As New SqlParameter
        spParam.ParameterName = "@fldProductPickedTarget"
        spParam.SqlDbType = SqlDbType.Int
        If Not intfldProductPickedTarget.HasValue Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = intfldProductPickedTarget
        End If
        Return spParam
    End Function

    Friend Shared Function ParamfldProductPickedTargetWeight( _
    ByVal decfldProductPickedTargetWeight As Decimal?) As SqlParameter
        Dim spParam As New SqlParameter
        spParam.ParameterName = "@fldProductPickedTargetWeight"
        spParam.SqlDbType = SqlDbType.Money
        If Not decfldProductPickedTargetWeight.HasValue Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = decfldProductPickedTargetWeight
        End If
        Return spParam
    End Function

    Friend Shared Function ParamfldProductRetailReadyFixWeight( _
    ByVal decfldProductRetailReadyFixWeight As Decimal?) As SqlParameter
        Dim spParam As New SqlParameter
        spParam.ParameterName = "@fldProductRetailReadyFixWeight"
        spParam.SqlDbType = SqlDbType.Money
        If Not decfldProductRetailReadyFixWeight.HasValue Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = decfldProductRetailReadyFixWeight
        End If
        Return spParam
    End Function

    Friend Shared Function ParamfldProductPiecesDependent( _
    ByVal blnfldProductPiecesDependent As Boolean?) As SqlParameter
        Dim spParam As New SqlParameter
        spParam.ParameterName = "@fldProductPiecesDependent"
        ' True and False are sent as 1 and 0, and a missing value becomes NULL.
        spParam.SqlDbType = SqlDbType.Bit
        If Not blnfldProductPiecesDependent.HasValue Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = blnfldProductPiecesDependent
        End If
        Return spParam
    End Function

    Friend Shared Function ParamfldPriceRetailPrice7( _
    ByVal decfldPriceRetailPrice7 As Decimal?) As SqlParameter
        Dim spParam As New SqlParameter
        spParam.ParameterName = "@fldPriceRetailPrice7"
        spParam.SqlDbType = SqlDbType.Money
        If Not decfldPriceRetailPrice7.HasValue Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = decfldPriceRetailPrice7
        End If
        Return spParam
    End Function

    Friend Shared Function ParamfldPriceRetailPrice8( _
    ByVal decfldPriceRetailPrice8 As Decimal?) As SqlParameter
        Dim spParam As New SqlParameter
        spParam.ParameterName = "@fldPriceRetailPrice8"
        spParam.SqlDbType = SqlDbType.Money
        If Not decfldPriceRetailPrice8.HasValue Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = decfldPriceRetailPrice8
        End If
        Return spParam
    End Function

    Friend Shared Function ParamfldPriceRetailPrice9( _
    ByVal decfldPriceRetailPrice9 As Decimal?) As SqlParameter
        Dim spParam As New SqlParameter
        spParam.ParameterName = "@fldPriceRetailPrice9"
        spParam.SqlDbType = SqlDbType.Money
        If Not decfldPriceRetailPrice9.HasValue Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = decfldPriceRetailPrice9
        End If
        Return spParam
    End Function

    Friend Shared Function ParamfldPriceRetailPrice10( _
    ByVal decfldPriceRetailPrice10 As Decimal?) As SqlParameter
        Dim spParam As New SqlParameter
        spParam.ParameterName = "@fldPriceRetailPrice10"
        spParam.SqlDbType = SqlDbType.Money
        If Not decfldPriceRetailPrice10.HasValue Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = decfldPriceRetailPrice10
        End If
        Return spParam
    End Function

    Friend Shared Function ParamfldProductHideReplenishment( _
    ByVal blnfldProductHideReplenishment As Boolean?) As SqlParameter
        Dim spParam As New SqlParameter
        spParam.ParameterName = "@fldProductHideReplenishment"
        spParam.SqlDbType = SqlDbType.Bit
        If Not blnfldProductHideReplenishment.HasValue Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = blnfldProductHideReplenishment
        End If
        Return spParam
    End Function

    Friend Shared Function ParamfldProductWarningDays( _
    ByVal intfldProductWarningDays As Integer?) As SqlParameter
        Dim spParam As New SqlParameter
        spParam.ParameterName = "@fldProductWarningDays"
        spParam.SqlDbType = SqlDbType.Int
        If Not intfldProductWarningDays.HasValue Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = intfldProductWarningDays
        End If
        Return spParam
    End Function

    Friend Shared Function ParamfldMSAShabuShabuGradeID( _
    ByVal lngfldMSAShabuShabuGradeID As Long) As SqlParameter
        ' The argument is not nullable, so this parameter always carries a value and cannot write
        ' NULL.
        Return New SqlParameter With {.ParameterName = "@fldMSAShabuShabuGradeID", .SqlDbType = SqlDbType.BigInt, .Value = lngfldMSAShabuShabuGradeID}
    End Function

    Friend Shared Function ParamfldMSAYakinikuGradeID( _
    ByVal lngfldMSAYakinikuGradeID As Long) As SqlParameter
        ' As with the other grade ID, a value is always sent and NULL is never written.
        Return New SqlParameter With {.ParameterName = "@fldMSAYakinikuGradeID", .SqlDbType = SqlDbType.BigInt, .Value = lngfldMSAYakinikuGradeID}
    End Function

    Friend Shared Function ParamfldProductFrozen( _
    ByVal blnfldProductFrozen As Boolean?) As SqlParameter
        Dim spParam As New SqlParameter
        spParam.ParameterName = "@fldProductFrozen"
        spParam.SqlDbType = SqlDbType.Bit
        If Not blnfldProductFrozen.HasValue Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = blnfldProductFrozen
        End If
        Return spParam
    End Function

    Friend Shared Function ParamfldProductExport( _
    ByVal blnfldProductExport As Boolean?) As SqlParameter
        Dim spParam As New SqlParameter
        spParam.ParameterName = "@fldProductExport"
        spParam.SqlDbType = SqlDbType.Bit
        If Not blnfldProductExport.HasValue Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = blnfldProductExport
        End If
        Return spParam
    End Function

    Friend Shared Function ParamfldProductCustom4( _
    ByVal strfldProductCustom4 As String) As SqlParameter
        Dim spParam As New SqlParameter
        spParam.ParameterName = "@fldProductCustom4"
        spParam.SqlDbType = SqlDbType.VarChar
        If strfldProductCustom4 Is Nothing Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = strfldProductCustom4
        End If
        Return spParam
    End Function

    Friend Shared Function LikeParamfldProductCustom4( _
    ByVal strfldProductCustom4 As String) As SqlParameter
        ' The same pattern rules as the other Like functions apply: % is matched literally, and
        ' Nothing throws instead of becoming NULL.
        Return New SqlParameter With {.ParameterName = "@fldProductCustom4", .SqlDbType = SqlDbType.VarChar, .Value = "%" + strfldProductCustom4.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") + "%"}
    End Function

    Friend Shared Function ParamfldProductCustom5( _
    ByVal strfldProductCustom5 As String) As SqlParameter
        Dim spParam As New SqlParameter
        spParam.ParameterName = "@fldProductCustom5"
        spParam.SqlDbType = SqlDbType.VarChar
        If strfldProductCustom5 Is Nothing Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = strfldProductCustom5
        End If
        Return spParam
    End Function

    Friend Shared Function LikeParamfldProductCustom5( _
    ByVal strfldProductCustom5 As String) As SqlParameter
        Return New SqlParameter With {.ParameterName = "@fldProductCustom5", .SqlDbType = SqlDbType.VarChar, .Value = "%" + strfldProductCustom5.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") + "%"}
    End Function

    Friend Shared Function ParamProductIsSynch( _
    ByVal blnProductIsSynch As Boolean?) As SqlParameter
        Dim spParam As New SqlParameter
        spParam.ParameterName = "@ProductIsSynch"
        spParam.SqlDbType = SqlDbType.Bit
        If Not blnProductIsSynch.HasValue Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = blnProductIsSynch
        End If
        Return spParam
    End Function

    Friend Shared Function ParamProductLabel( _
    ByVal strProductLabel As String) As SqlParameter
        Dim spParam As New SqlParameter
        spParam.ParameterName = "@ProductLabel"
        ' NVarChar, unlike the VarChar fields, keeps characters outside the database code page.
        spParam.SqlDbType = SqlDbType.NVarChar
        If strProductLabel Is Nothing Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = strProductLabel
        End If
        Return spParam
    End Function

    Friend Shared Function LikeParamProductLabel( _
    ByVal strProductLabel As String) As SqlParameter
        ' The pattern is sent as NVarChar to match ParamProductLabel, so the % wrapping and
        ' bracketing work the same way on Unicode text.
        Return New SqlParameter With {.ParameterName = "@ProductLabel", .SqlDbType = SqlDbType.NVarChar, .Value = "%" + strProductLabel.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") + "%"}
    End Function

    Friend Shared Function ParamProductPrice2( _
    ByVal decProductPrice2 As Decimal?) As SqlParameter
        Dim spParam As New SqlParameter
        spParam.ParameterName = "@ProductPrice2"
        ' This parameter is Decimal rather than Money, so it is not held to Money's four decimal
        ' places.
        spParam.SqlDbType = SqlDbType.Decimal
        If Not decProductPrice2.HasValue Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = decProductPrice2
        End If
        Return spParam
    End Function

    Friend Shared Function ParamProductPosForeColor( _
    ByVal strProductPosForeColor As String) As SqlParameter
        Dim spParam As New SqlParameter
        spParam.ParameterName = "@ProductPosForeColor"
        spParam.SqlDbType = SqlDbType.Char
        If strProductPosForeColor Is Nothing Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = strProductPosForeColor
        End If
        Return spParam
    End Function

    Friend Shared Function LikeParamProductPosForeColor( _
    ByVal strProductPosForeColor As String) As SqlParameter
        Return New SqlParameter With {.ParameterName = "@ProductPosForeColor", .SqlDbType = SqlDbType.Char, .Value = "%" + strProductPosForeColor.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") + "%"}
    End Function

    Friend Shared Function ParamProductPosBackColor( _
    ByVal strProductPosBackColor As String) As SqlParameter
        Dim spParam As New SqlParameter
        spParam.ParameterName = "@ProductPosBackColor"
        spParam.SqlDbType = SqlDbType.Char
        If strProductPosBackColor Is Nothing Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = strProductPosBackColor
        End If
        Return spParam
    End Function

    Friend Shared Function LikeParamProductPosBackColor( _
    ByVal strProductPosBackColor As String) As SqlParameter
        Return New SqlParameter With {.ParameterName = "@ProductPosBackColor", .SqlDbType = SqlDbType.Char, .Value = "%" + strProductPosBackColor.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") + "%"}
    End Function

    Friend Shared Function ParamProductPosSortOrder( _
    ByVal intProductPosSortOrder As Integer?) As SqlParameter
        Dim spParam As New SqlParameter
        spParam.ParameterName = "@ProductPosSortOrder"
        spParam.SqlDbType = SqlDbType.Int
        If Not intProductPosSortOrder.HasValue Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = intProductPosSortOrder
        End If
        Return spParam
    End Function

    Friend Shared Function ParamProductMinPrice( _
    ByVal decProductMinPrice As Decimal?) As SqlParameter
        Dim spParam As New SqlParameter
        spParam.ParameterName = "@ProductMinPrice"
        ' As with ProductPrice2, this is Decimal rather than Money.
        spParam.SqlDbType = SqlDbType.Decimal
        If Not decProductMinPrice.HasValue Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = decProductMinPrice
        End If
        Return spParam
    End Function

    '''<summary>
    ''' Builds a dictionary of stock items keyed on the barcode, with the product code stored in the dictionary value, from the Product table only returning barcodes for products that are marked as active
    ''' </summary>
    ''' <param name="scConnection">The SqlConnection to use to return the data</param>
    ''' <returns>The built dictionary</returns>
    ''' <remarks></remarks>
    Friend Shared Function GetBarcodeToProductCodeDictionary( _
    ByVal scConnection As SqlConnection) As Dictionary(Of String, String)
        Const THIS_METHOD_NAME As String = "clsDbProduct.GetBarcodeToProductCodeDictionary"

        Dim strSQL As String

        ' An empty result gives an empty dictionary, not Nothing.
        GetBarcodeToProductCodeDictionary = New Dictionary(Of String, String)

        Try
            ' Inactive products never enter the map, so looking up their barcodes finds nothing.
            strSQL = "SELECT [fldProductEANBarcode], [fldProductCode] FROM [Product] WHERE [fldProductActive] = 1"

            'Populate the reader with the database result set
            Using scCommand As New SqlCommand(strSQL, scConnection)
                Using srReader As SqlDataReader = scCommand.ExecuteReader
                    'Read each record into the dictionary using the barcode as the key, keeping the first product code for a repeated barcode
                    While srReader.Read
                        ' Without an ORDER BY the row order is not defined, so which product code
                        ' wins for a shared barcode can vary between loads. Keys use the default
                        ' case-sensitive comparer. A NULL barcode or code makes CStr throw, which
                        ' ends the load with an ApplicationException.
                        If Not GetBarcodeToProductCodeDictionary.ContainsKey(CStr(srReader(0))) Then GetBarcodeToProductCodeDictionary.Add(CStr(srReader(0)), CStr(srReader(1)))
                    End While
                End Using
            End Using
        Catch tex As Threading.ThreadAbortException
            ' This is listed before the general handler so a thread abort passes through unwrapped
            ' instead of becoming an ApplicationException.
            Throw
        Catch ex As Exception
            Throw New ApplicationException(THIS_METHOD_NAME + ": Error retrieving records from table ""Product"": " + ex.Message, ex)
        End Try
    End Function

    '''<summary>
    ''' Removes the quantity and weight of an item from the stock level and weight fields of the active product with the given product code
    ''' </summary>
    ''' <param name="scConnection">The SqlConnection to use to update the stock level</param>
    ''' <param name="strProductCode">The product code of the stock item to remove</param>
    ''' <param name="intQuantity">The quantity to remove - will be subtracted from the stock level</param>
    ''' <param name="decWeight">The weight to remove - will be subtracted from the stock weight</param>
    ''' <remarks></remarks>
    Friend Shared Sub RemoveItemFromStockByProductCode( _
    ByVal scConnection As SqlConnection, _
    ByVal strProductCode As String, _
    ByVal intQuantity As Integer, _
    ByVal decWeight As Decimal)
        Using recTrace As New TraceObject
            ' This name starts the message of any ApplicationException thrown below.
            Const THIS_METHOD_NAME As String = "clsDbProduct.RemoveItemFromStock"

            Dim strSQL As String
            Dim i As Integer
            ' The first wait is 10 ms, and this variable holds the next wait in milliseconds.
            Dim intRetryCount As Integer = 10

            Try
                ' Level and weight are reduced in one statement, so they change together or not at
                ' all. An unknown or inactive product code matches no row. ExecuteNonQuery then
                ' returns 0 and no error is raised, so stock stays as it was.
                strSQL = "UPDATE [Product] SET [fldProductLevel] = [fldProductLevel] - @Quantity, [fldProductLevelWeight] = [fldProductLevelWeight] - @Weight WHERE [fldProductCode] = @fldProductCode AND [fldProductActive] = 1"

                ' The connection must already be open. This method neither opens nor closes it.
                Using scCommand As New SqlCommand(strSQL, scConnection)

                    'Add the parameters of the item to update the stock level by and for the required product code
                    scCommand.Parameters.AddWithValue("@fldProductCode", strProductCode)
                    ' The values are subtracted as given, so a negative quantity or weight adds to
                    ' stock.
                    scCommand.Parameters.AddWithValue("@Quantity", intQuantity)
                    scCommand.Parameters.AddWithValue("@Weight", decWeight)

                    'Execute the deadlock retry loop passing in the command to execute as non-query
                    i = 0
                    While True
                        Try
                            'Attempt to execute the database command
                            i += 1
                            ' Running the same command again is possible because SQL Server rolls
                            ' back the transaction chosen as the deadlock victim. A failed attempt
                            ' therefore leaves no partial subtraction behind. The parameters stay
                            ' on the command between attempts.
                            scCommand.ExecuteNonQuery()

                            Exit While
                        Catch exSQL As SqlException
                            If exSQL.Number = 1205 Then
                                '1205 is a SQL deadlock error, so wait for a short while and try again (for a maximum of 3 attempts)
                                Threading.Thread.Sleep(intRetryCount)
                                ' The wait doubles after each deadlock. The first wait is 10 ms
                                ' and the second is 20 ms. A third deadlock still waits 40 ms
                                ' before the check below rethrows.
                                intRetryCount = CInt(intRetryCount + (intRetryCount + Int(Rnd(5))))
                                ' i counts executions, not failures, so the third deadlock in a
                                ' row rethrows. The rethrown SqlException then reaches the outer
                                ' handler and is wrapped in an ApplicationException.
                                If i >= 3 Then Throw
                            Else
                                'If it is not a deadlock error, just carry on and throw the error
                                Throw
                            End If
                        End Try
                    End While
                End Using

                Return
            Catch tex As Threading.ThreadAbortException
                recTrace.Exception(tex)
                Throw
            Catch ex As Exception
                recTrace.Exception(ex)
                Throw New ApplicationException(THIS_METHOD_NAME + ": Error updating record in table ""Product"": " + ex.Message, ex)
            End Try
        End Using
    End Sub

    '''<summary>
    '''Reads each row from the Product table including the EAN barcode and the base sold by Weight determinant and inserts into a dictionary keyed on the EAN barcode, returning true if the barcode is weighed items based only
    '''</summary>
    ''' <returns>The built dictionary</returns>
    ''' <remarks>
    ''' </remarks>
    Public Shared Function GetProductWeightBasedDictionary() As Dictionary(Of String, Boolean)
        Const THIS_METHOD_NAME As String = "clsDbProduct.GetProductWeightBasedDictionary"

        Dim strSQL As String
        Dim drProduct As DataRow

        Try
            strSQL = "SELECT [fldProductEANBarcode], [fldProductWeightBase], [fldProductActive] FROM [Product]"

            GetProductWeightBasedDictionary = New Dictionary(Of String, Boolean)
            'Load the data for the Product table into an internal temporary table
            Using scConnection As New SqlConnection(g_strConnectionString)
                scConnection.Open()
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Using dtProduct As New DataTable("Product")
                            sdaAdapter.Fill(dtProduct)
                            For Each drProduct In dtProduct.Rows
                                ' All rows are read, inactive ones included. The first row for a
                                ' barcode is stored whatever its active flag, and a later
                                ' duplicate replaces it only when active. If exactly one of the
                                ' duplicates is active, its value wins in either order. Rows
                                ' A(inactive, True) then A(active, False) give False, and so do
                                ' A(active, False) then A(inactive, True). If several are active,
                                ' the last active row wins. If none are active, the first row
                                ' wins.
                                If GetProductWeightBasedDictionary.ContainsKey(CStr(drProduct(FieldNamefldProductEANBarcode))) Then
                                    'If the barcode is duplicated, only an active product overwrites the stored value
                                    If CBool(drProduct(FieldNamefldProductActive)) Then GetProductWeightBasedDictionary.Item(CStr(drProduct(FieldNamefldProductEANBarcode))) = CBool(DefaultIfNull(drProduct(FieldNamefldProductWeightBase), False))
                                Else
                                    'If the barcode is as yet not duplicated, just insert its details into the dictionary
                                    GetProductWeightBasedDictionary.Add(CStr(drProduct(FieldNamefldProductEANBarcode)), CBool(DefaultIfNull(drProduct(FieldNamefldProductWeightBase), False)))
                                End If
                            Next
                        End Using
                    End Using
                End Using
                scConnection.Close()
            End Using
        Catch tex As Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New ApplicationException(THIS_METHOD_NAME + ": Error retrieving data from table ""Product"": " + ex.Message, ex)
        End Try
    End Function

    '''<summary>
    '''Reads each row from the Product table including the EAN barcode and the base sold by Weight determinant and inserts into a dictionary keyed on the EAN barcode, returning true if the barcode is weighed items based only
    '''</summary>
    ''' <param name="scConnection">The SqlConnection to use to return the data</param>
    '''<returns>
    '''The built dictionary, where true means that the product is sold by weight only
    '''</returns>
    Public Shared Function GetProductWeightBasedDictionary(ByVal scConnection As SqlConnection) As Dictionary(Of String, Boolean)
        Const THIS_METHOD_NAME As String = "clsDbProduct.GetProductWeightBasedDictionary"

        Dim strSQL As String
        Dim drProduct As DataRow

        Try
            strSQL = "SELECT [fldProductEANBarcode], [fldProductWeightBase], [fldProductActive] FROM [Product]"

            GetProductWeightBasedDictionary = New Dictionary(Of String, Boolean)
            'Load the data for the Product table into an internal temporary table
            Using scCommand As New SqlCommand(strSQL, scConnection)
                Using sdaAdapter As New SqlDataAdapter(scCommand)
                    Using dtProduct As New DataTable("Product")
                        sdaAdapter.Fill(dtProduct)
                        For Each drProduct In dtProduct.Rows
                            ' The merge rules match the overload without a connection: the first
                            ' row is kept, and only later active duplicates overwrite it.
                            If GetProductWeightBasedDictionary.ContainsKey(CStr(drProduct(FieldNamefldProductEANBarcode))) Then
                                'If the barcode is duplicated, only an active product overwrites the stored value
                                If CBool(drProduct(FieldNamefldProductActive)) Then GetProductWeightBasedDictionary.Item(CStr(drProduct(FieldNamefldProductEANBarcode))) = CBool(DefaultIfNull(drProduct(FieldNamefldProductWeightBase), False))
                            Else
                                'If the barcode is as yet not duplicated, just insert its details into the dictionary
                                GetProductWeightBasedDictionary.Add(CStr(drProduct(FieldNamefldProductEANBarcode)), CBool(DefaultIfNull(drProduct(FieldNamefldProductWeightBase), False)))
                            End If
                        Next
                    End Using
                End Using
            End Using
        Catch tex As Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New ApplicationException(THIS_METHOD_NAME + ": Error retrieving data from table ""Product"": " + ex.Message, ex)
        End Try
    End Function

    '''<summary>
    '''Reads each row from the Product table including the EAN barcode and the tax determinant and inserts into a dictionary keyed on the EAN barcode, returning true if the barcode is taxable
    '''</summary>
    ''' <returns>The built dictionary</returns>
    ''' <remarks>
    ''' </remarks>
    Public Shared Function GetProductTaxableDictionary() As Dictionary(Of String, Boolean)
        Const THIS_METHOD_NAME As String = "clsDbProduct.GetProductTaxableDictionary"

        Dim strSQL As String
        Dim drProduct As DataRow

        Try
            strSQL = "SELECT [fldProductEANBarcode], [fldProductTax], [fldProductActive] FROM [Product]"

            GetProductTaxableDictionary = New Dictionary(Of String, Boolean)
            'Load the data for the Product table into an internal temporary table
            Using scConnection As New SqlConnection(g_strConnectionString)
                scConnection.Open()
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Using dtProduct As New DataTable("Product")
                            sdaAdapter.Fill(dtProduct)
                            For Each drProduct In dtProduct.Rows
                                ' The merge follows the weight map's rules: the first row is kept
                                ' even if inactive, and only active duplicates overwrite it. A
                                ' single active product among duplicates therefore always supplies
                                ' the tax flag. A NULL active value in a duplicate row makes CBool
                                ' throw.
                                If GetProductTaxableDictionary.ContainsKey(CStr(drProduct(FieldNamefldProductEANBarcode))) Then
                                    If CBool(drProduct(FieldNamefldProductActive)) Then
                                        GetProductTaxableDictionary(CStr(drProduct(FieldNamefldProductEANBarcode))) = CBool(DefaultIfNull(drProduct(FieldNamefldProductTax), False))
                                    End If
                                Else
                                    'If the barcode is as yet not duplicated, just insert its details into the dictionary
                                    GetProductTaxableDictionary.Add(CStr(drProduct(FieldNamefldProductEANBarcode)), CBool(DefaultIfNull(drProduct(FieldNamefldProductTax), False)))
                                End If
                            Next
                        End Using
                    End Using
                End Using
                scConnection.Close()
            End Using
        Catch tex As Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New ApplicationException(THIS_METHOD_NAME + ": Error retrieving data from table ""Product"": " + ex.Message, ex)
        End Try
    End Function

End Class
