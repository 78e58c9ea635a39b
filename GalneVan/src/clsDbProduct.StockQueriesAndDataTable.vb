Imports System.Data.SqlClient
Imports System.Runtime.Serialization

Partial Public NotInheritable Class clsDbProduct

#Region "Constants"

#End Region

#Region "Public Shared"

    ''' <summary>
    ''' Builds a barcode-to-value map over every Product row, active or not. Barcodes are compared
    ''' with the dictionary's default comparer, which is ordinal and case-sensitive. An empty table
    ''' gives an empty dictionary. Any failure other than a thread abort reaches the caller as an
    ''' ApplicationException that wraps the original.
    ''' </summary>
    Public Shared Function GetProductCostDictionary() As Dictionary(Of String, Decimal)

        'Retrieve data from database
        Const strSql As String = "SELECT [fldProductEANBarcode], [fldProductValue], [fldProductActive] FROM [Product]"

        '(Initialize class)
        '(Get data from database)
        Dim dicProductCostPrice As New Dictionary(Of String, Decimal)

        Try
            Using scConnectionString As New SqlConnection(g_strConnectionString)

                scConnectionString.Open()

                Using scSQL As New SqlCommand(strSql, scConnectionString)
                    Using sdaSQL As New SqlDataAdapter(scSQL)
                        ' The table lives only for the loop. The dictionary keeps the extracted
                        ' barcodes and values, so nothing returned depends on it.
                        Using dt As New DataTable("Product")
                            sdaSQL.Fill(dt)


                            For Each drItem As DataRow In dt.Rows

                                ' Duplicate barcodes resolve by row order. The first row for a
                                ' barcode is added whether active or not, and a later row replaces
                                ' it only when that row is active, so the last active row wins.
                                ' Example: rows A inactive 1.50, A active 2.00, A inactive 3.00
                                ' give A = 2.00. A barcode whose only row is inactive keeps that
                                ' row's value. The query has no ORDER BY, so the server decides
                                ' which row comes first or last.
                                If dicProductCostPrice.ContainsKey(CType(drItem(FieldNamefldProductEANBarcode), String)) Then

                                    'Test whether the EAN Barcode is duplicated (more than one entry in the database)     
                                    If CType(drItem(FieldNamefldProductActive), Boolean) Then 'Only add Product if Active

                                        'Add it to the dictionary (CostPrice)
                                        dicProductCostPrice(CType(drItem(FieldNamefldProductEANBarcode), String)) = CType(DefaultIfNull(drItem(FieldNamefldProductValue), Decimal.Zero), Decimal)

                                    End If

                                Else

                                    'Add it to the dictionary (CostPrice)
                                    'If Active or NOT Active does not matter as it is the first entry
                                    dicProductCostPrice.Add(CType(drItem(FieldNamefldProductEANBarcode), String), CType(DefaultIfNull(drItem(FieldNamefldProductValue), Decimal.Zero), Decimal))

                                End If

                            Next

                        End Using
                    End Using
                End Using

                scConnectionString.Close()

            End Using

        Catch exThreadAbort As Threading.ThreadAbortException

            ' This handler comes before the general one so that a thread abort is passed on
            ' unwrapped instead of becoming an ApplicationException.
            Throw

        Catch ex As Exception

            Throw New ApplicationException("clsDbProduct.GetProductCostPriceDictionary: Error retrieving data from table ""Product"": " & ex.Message, ex)

        End Try

        Return dicProductCostPrice

    End Function

    ''' <summary>
    ''' Both terms match as substrings, and only active products are returned. An empty argument
    ''' matches any non-NULL value, but rows whose barcode or description is NULL never match. The
    ''' caller owns the returned DataTable.
    ''' </summary>
    Friend Shared Function GetDataTableSearch(strBarcode As String, strDescription As String) As DataTable

        '------------------------------------------------------------------------------------------------------------------
        '
        '   Name:           GetDataTableSearch
        '
        '   Description:    Retrieves a DataTable containing Products that match the given
        '                   Barcode and Description.
        '
        '   Parameters:     ByVal strBarcode As String   <-- Barcode to match.
        '                   ByVal strDescription As String   <-- Description to match.
        '
        '   Returns:        DataTable <-- This DataTable contains Products that match
        '                                 the Barcode and Description.
        '
        '------------------------------------------------------------------------------------------------------------------

        Using tObj = New modPerformance.TraceObject


            'Retrieve data from database
            Const strSql As String = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductGrade], [fldProductPackage], [fldProductAccountingCode], [fldProductLevel], [fldProductValue], [fldProductMinLevel], [fldProductPieces], [fldProductLevelWeight], [fldProductMaxLevel2], [fldProductTriger], [fldProductLastWarning], [fldProductLastPrint], [fldProductMinLevel2], [fldProductMaxLevel], [fldProductLevelDays], [fldProductLevelDays2], [fldProductPicked], [fldProductShelfSize], [fldProductCounter], [fldProductLocationID], [fldProductCustom3], [fldProductCustom2], [fldProductCustom1], [fldProductCustomText2], [fldProductCustomText1], [fldProductCustCode], [fldProductNonInventory], [fldProductPackets], [fldProductPacked], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductNutritionFatTotal], [fldProductPackedWeight] FROM [Product] WHERE [fldProductEANBarcode] LIKE @fldProductEANBarcode AND [fldProductDescription] LIKE @fldProductDescription AND [fldProductActive] = 1"

            '(Initialize class)
            '(Get data from database)
            Dim dt As DataTable

            ' Building the LIKE patterns is inside the Try as well, so a Nothing argument fails
            ' here and comes back as ApplicationException, like any database error except a thread
            ' abort.
            Try
                Using scConnectionString As New SqlConnection(g_strConnectionString)

                    scConnectionString.Open()

                    Using scSQL As New SqlCommand(strSql, scConnectionString)
                        ' Each term is wrapped in % for a contains-match, and a literal %, _ or [ is
                        ' put in brackets so it is not read as a wildcard or class. Example: "50%" becomes
                        ' "%50[%]%", which matches barcodes that contain "50%". AddWithValue types
                        ' the value from the .NET String, so it is sent as nvarchar.
                        scSQL.Parameters.AddWithValue("@fldProductEANBarcode",
                                                      "%" & strBarcode.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%")
                        scSQL.Parameters.AddWithValue("@fldProductDescription",
                                                      "%" & strDescription.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%")
                        ' The connection is already open, so Fill leaves it open rather than
                        ' opening and closing it itself.
                        Using sdaSQL As New SqlDataAdapter(scSQL)
                            dt = New DataTable("Product")
                            sdaSQL.Fill(dt)
                        End Using
                    End Using

                    scConnectionString.Close()
                End Using

            Catch exThreadAbort As Threading.ThreadAbortException

                ' The exception is handed to the trace object before it leaves, on both the abort
                ' path and the general path. The trace therefore records the original exception,
                ' not the wrapper.
                tObj.Exception(exThreadAbort)

                Throw

            Catch ex As Exception

                tObj.Exception(ex)

                Throw New ApplicationException("clsDbProduct.GetDataTableSearch: Error retrieving data from table ""Product"": " & ex.Message, ex)

            End Try

            ' dt is always assigned when this line is reached: any failure before Fill completes
            ' has already left by a Throw.
            Return dt
        End Using
    End Function

    ''' <summary>
    ''' Applies each removal, in list order, to the Product row with the same code. The caller owns
    ''' the connection and must pass it open; it is neither opened nor closed here. The list is
    ''' consumed: on normal return it is empty, and an empty list makes no database call. The
    ''' command is given no transaction, so SqlClient refuses to run it while the connection has a
    ''' pending local SqlTransaction.
    ''' </summary>
    Friend Shared Sub RemoveItemsFromStock(scConnection As SqlConnection, lstRemoval As List(Of ItemStockRemovalEntry))
        ' Stock is decremented inside the UPDATE rather than read and written back, so each row
        ' changes in one statement. Nothing stops a level going below zero, and a NULL level or
        ' weight stays NULL after the subtraction. Example: level 10 and weight 25.50, minus 2
        ' pieces and 3.20, gives level 8 and weight 22.30. Inactive products are not touched.
        Const SQL As String = "UPDATE [Product] SET [fldProductLevel] = [fldProductLevel] - @Quantity, [fldProductLevelWeight] = [fldProductLevelWeight] - @Weight WHERE [fldProductCode] = @fldProductCode AND [fldProductActive] = 1"
        Dim removal As ItemStockRemovalEntry
        Using scSql As New SqlCommand(SQL, scConnection)
            ' The parameters are created once with fixed types, and only their values change per
            ' entry, so the same command text is sent for every removal. @fldProductCode is
            ' VarChar, so product codes go to the server as non-Unicode text.
            scSql.Parameters.Add("@fldProductCode", SqlDbType.VarChar)
            scSql.Parameters.Add("@Quantity", SqlDbType.Int)
            scSql.Parameters.Add("@Weight", SqlDbType.Decimal)
            ' Three seconds per statement; a timeout surfaces as a SqlException and leaves the
            ' method with the entry still in the list.
            scSql.CommandTimeout = 3
            While lstRemoval.Count > 0
                ' A SqlException, a command timeout included, is passed on and leaves the entry at
                ' the head of the list. The loop returns only after every entry has been applied.
                ' Any exception leaves the method with the unapplied entries still in the caller's
                ' list.
                Try
                    ' Always index 0: the success path removes the head, so index 0 is always the
                    ' next pending entry.
                    removal = lstRemoval(0)
                    scSql.Parameters("@fldProductCode").Value = removal.ProductCode
                    scSql.Parameters("@Quantity").Value = removal.Quantity
                    scSql.Parameters("@Weight").Value = removal.Weight
                    scSql.ExecuteNonQuery()
                    ' The entry is dropped only after ExecuteNonQuery returns, so the list always
                    ' holds exactly the entries not yet written. The rows-affected count is
                    ' ignored, so an entry whose code matches no active product is also dropped,
                    ' with no stock change.
                    lstRemoval.RemoveAt(0)
                Catch ex As SqlException
                    Throw
                End Try
            End While
        End Using

    End Sub




#End Region


    '---------------------------------------------------------------------------------------------------------------------
    ' Name:           clsDtProduct
    ' 
    ' Description:    This class (DataTable) that contains a DataSet of data from the table
    '                 "Product". The class fields are defaulted to private access. Public properties
    '                 are there to retrieve the data each as a type (VARCHAR -> System.String).
    '---------------------------------------------------------------------------------------------------------------------
    Partial Public Class clsDtProduct
        Inherits TypedTableBase(Of clsDrProduct)


#Region "   Class Member Declarations"

        ''' <summary>
        ''' Every field from m_dcfldProductRetailReadyPackage onward is a column that
        ''' GetDataTableSearch does not select. Keep that in mind before filling this table from
        ''' that query's column list.
        ''' </summary>
        Private m_dcfldProductCode As DataColumn                                              '<--- Contains a column for "Code" data from the table.
        Private m_dcfldProductEANBarcode As DataColumn                                        '<--- Contains a column for "EANBarcode" data from the table.
        Private m_dcfldProductGeneralStatement As DataColumn                                  '<--- Contains a column for "GeneralStatement" data from the table.
        Private m_dcfldProductDescription As DataColumn                                       '<--- Contains a column for "Description" data from the table.
        Private m_dcfldProductFixWeight As DataColumn                                         '<--- Contains a column for "FixWeight" data from the table.
        Private m_dcfldProductMinWeight As DataColumn                                         '<--- Contains a column for "MinWeight" data from the table.
        Private m_dcfldProductMaxWeight As DataColumn                                         '<--- Contains a column for "MaxWeight" data from the table.
        Private m_dcfldProductMSAGrade As DataColumn                                          '<--- Contains a column for "MSAGrade" data from the table.
        Private m_dcfldProductHungStyle As DataColumn                                         '<--- Contains a column for "HungStyle" data from the table.

        Private m_dcfldMSAGrillGradeID As DataColumn                                          '<--- Contains a column for "MSAGrillGradeID" data from the table.
        Private m_dcfldMSACornGradeID As DataColumn                                           '<--- Contains a column for "MSACornGradeID" data from the table.
        Private m_dcfldMSARoastGradeID As DataColumn                                          '<--- Contains a column for "MSARoastGradeID" data from the table.
        Private m_dcfldMSAStirFryGradeID As DataColumn                                        '<--- Contains a column for "MSAStirFryGradeID" data from the table.
        Private m_dcfldMSASlowCookGradeID As DataColumn                                       '<--- Contains a column for "MSASlowCookGradeID" data from the table.
        Private m_dcfldMSAThinSliceGradeID As DataColumn                                      '<--- Contains a column for "MSAThinSliceGradeID" data from the table.

        Private m_dcfldProductActive As DataColumn                                            '<--- Contains a column for "Active" data from the table.
        Private m_dcfldProductEnterPieces As DataColumn                                       '<--- Contains a column for "EnterPieces" data from the table.
        Private m_dcfldProductPrice As DataColumn                                             '<--- Contains a column for "Price" data from the table.
        Private m_dcfldProductUseExpiry As DataColumn                                         '<--- Contains a column for "UseExpiry" data from the table.
        Private m_dcfldProductTareWeight As DataColumn                                        '<--- Contains a column for "TareWeight" data from the table.
        Private m_dcfldProductTypeID As DataColumn                                            '<--- Contains a column for "TypeID" data from the table.
        Private m_dcfldProductTax As DataColumn                                               '<--- Contains a column for "Tax" data from the table.
        Private m_dcfldProductWeightBase As DataColumn                                        '<--- Contains a column for "WeightBase" data from the table.
        Private m_dcfldSpecieCode As DataColumn                                               '<--- Contains a column for "fldSpecieCode" data from the table.
        Private m_dcfldProductPackage As DataColumn                                           '<--- Contains a column for "Package" data from the table.
        Private m_dcfldProductGrade As DataColumn                                             '<--- Contains a column for "Grade" data from the table.
        Private m_dcfldProductAccountingCode As DataColumn                                    '<--- Contains a column for "AccountingCode" data from the table.
        Private m_dcfldProductMinLevel As DataColumn                                          '<--- Contains a column for "MinLevel" data from the table.
        Private m_dcfldProductValue As DataColumn                                             '<--- Contains a column for "Value" data from the table.
        Private m_dcfldProductLevel As DataColumn                                             '<--- Contains a column for "Level" data from the table.
        Private m_dcfldProductPieces As DataColumn                                            '<--- Contains a column for "Pieces" data from the table.
        Private m_dcfldProductMinLevel2 As DataColumn                                         '<--- Contains a column for "MinLevel2" data from the table.
        Private m_dcfldProductMaxLevel As DataColumn                                          '<--- Contains a column for "MaxLevel" data from the table.
        Private m_dcfldProductLevelDays As DataColumn                                         '<--- Contains a column for "LevelDays" data from the table.
        Private m_dcfldProductLevelDays2 As DataColumn                                        '<--- Contains a column for "LevelDays2" data from the table.
        Private m_dcfldProductLastPrint As DataColumn                                         '<--- Contains a column for "LastPrint" data from the table.
        Private m_dcfldProductTriger As DataColumn                                            '<--- Contains a column for "Triger" data from the table.
        Private m_dcfldProductLastWarning As DataColumn                                       '<--- Contains a column for "LastWarning" data from the table.
        Private m_dcfldProductMaxLevel2 As DataColumn                                         '<--- Contains a column for "MaxLevel2" data from the table.
        Private m_dcfldProductLevelWeight As DataColumn                                       '<--- Contains a column for "LevelWeight" data from the table.
        Private m_dcfldProductCounter As DataColumn                                           '<--- Contains a column for "Counter" data from the table.
        Private m_dcfldProductShelfSize As DataColumn                                         '<--- Contains a column for "ShelfSize" data from the table.
        Private m_dcfldProductPicked As DataColumn                                            '<--- Contains a column for "Picked" data from the table.
        Private m_dcfldProductLocationID As DataColumn                                        '<--- Contains a column for "LocationID" data from the table.
        Private m_dcfldProductCustCode As DataColumn                                          '<--- Contains a column for "CustCode" data from the table.
        Private m_dcfldProductNonInventory As DataColumn                                      '<--- Contains a column for "NonInventory" data from the table.
        Private m_dcfldProductPackets As DataColumn                                           '<--- Contains a column for "Packets" data from the table.
        Private m_dcfldProductPacked As DataColumn                                            '<--- Contains a column for "Packed" data from the table.
        Private m_dcfldProductPackedWeight As DataColumn                                      '<--- Contains a column for "PackedWeight" data from the table.
        Private m_dcfldProductNutritionAllergens As DataColumn                                '<--- Contains a column for "NutritionAllergens" data from the table.
        Private m_dcfldProductNutritionIngredients As DataColumn                              '<--- Contains a column for "NutritionIngredients" data from the table.
        Private m_dcfldProductNutritionPotassium As DataColumn                                '<--- Contains a column for "NutritionPotassium" data from the table.
        Private m_dcfldProductNutritionSodium As DataColumn                                   '<--- Contains a column for "NutritionSodium" data from the table.
        Private m_dcfldProductNutritionSugars As DataColumn                                   '<--- Contains a column for "NutritionSugars" data from the table.
        Private m_dcfldProductNutritionCarbTotal As DataColumn                                '<--- Contains a column for "NutritionCarbTotal" data from the table.
        Private m_dcfldProductNutritionFat As DataColumn                                      '<--- Contains a column for "NutritionFat" data from the table.
        Private m_dcfldProductNutritionFatTotal As DataColumn                                 '<--- Contains a column for "NutritionFatTotal" data from the table.
        Private m_dcfldProductNutritionProtein As DataColumn                                  '<--- Contains a column for "NutritionProtein" data from the table.
        Private m_dcfldProductNutritionEnergy As DataColumn                                   '<--- Contains a column for "NutritionEnergy" data from the table.
        Private m_dcfldProductNutritionSize As DataColumn                                     '<--- Contains a column for "NutritionSize" data from the table.
        Private m_dcfldProductNutritionServes As DataColumn                                   '<--- Contains a column for "NutritionServes" data from the table.
        Private m_dcfldProductCategoryID As DataColumn                                        '<--- Contains a column for "CategoryID" data from the table.
        Private m_dcfldProductCustom1 As DataColumn                                           '<--- Contains a column for "Custom1" data from the table.
        Private m_dcfldProductCustom2 As DataColumn                                           '<--- Contains a column for "Custom2" data from the table.
        Private m_dcfldProductCustom3 As DataColumn                                           '<--- Contains a column for "Custom3" data from the table.
        Private m_dcfldProductCustomText1 As DataColumn                                       '<--- Contains a column for "CustomText1" data from the table.
        Private m_dcfldProductCustomText2 As DataColumn                                       '<--- Contains a column for "CustomText2" data from the table.
        Private m_dcfldProductRetailReadyPackage As DataColumn                                '<--- Contains a column for "RetailReadyPackage" data from the table.
        Private m_dcfldPriceRetailCost As DataColumn                                          '<--- Contains a column for "RetailCost" data from the table.        
        Private m_dcfldPriceRetailPrice1 As DataColumn                                        '<--- Contains a column for "RetailPrice1" data from the table.
        Private m_dcfldPriceRetailPrice2 As DataColumn                                        '<--- Contains a column for "RetailPrice2" data from the table.
        Private m_dcfldPriceRetailPrice3 As DataColumn                                        '<--- Contains a column for "RetailPrice3" data from the table.
        Private m_dcfldPriceRetailPrice4 As DataColumn                                        '<--- Contains a column for "RetailPrice4" data from the table.
        Private m_dcfldPriceRetailPrice5 As DataColumn                                        '<--- Contains a column for "RetailPrice5" data from the table.
        Private m_dcfldPriceRetailPrice6 As DataColumn                                        '<--- Contains a column for "RetailPrice6" data from the table.
        Private m_dcfldProductRetailReadyDescription As DataColumn                            '<--- Contains a column for "RetailReadyDescription" data from the table.
        Private m_dcfldProductPickedTarget As DataColumn                                      '<--- Contains a column for "PickedTarget" data from the table.
        Private m_dcfldProductPickedTargetWeight As DataColumn                                '<--- Contains a column for "PickedTargetWeight" data from the table.
        Private m_dcfldProductRetailReadyFixWeight As DataColumn                              '<--- Contains a column for "RetailReadyFixWeight" data from the table.
        Private m_dcfldProductPiecesDependent As DataColumn                                   '<--- Contains a column for "PiecesDependent" data from the table.
        Private m_dcfldPriceRetailPrice7 As DataColumn                                        '<--- Contains a column for "RetailPrice7" data from the table.
        Private m_dcfldPriceRetailPrice8 As DataColumn                                        '<--- Contains a column for "RetailPrice8" data from the table.
        Private m_dcfldPriceRetailPrice9 As DataColumn                                        '<--- Contains a column for "RetailPrice9" data from the table.
        Private m_dcfldPriceRetailPrice10 As DataColumn                                       '<--- Contains a column for "RetailPrice10" data from the table.
        Private m_dcfldProductHideReplenishment As DataColumn                                 '<--- Contains a column for "fldProductHideReplenishment" data from the table.
        Private m_dcfldProductWarningDays As DataColumn                                       '<--- Contains a column for "fldProductWarningDays" data from the table.
        Private m_dcfldMSAShabuShabuGradeID As DataColumn                                     '<--- Contains a column for "MSAShabuShabuGradeID" data from the table.
        Private m_dcfldMSAYakinikuGradeID As DataColumn                                       '<--- Contains a column for "MSAYakinikuGradeID" data from the table.
        Private m_dcfldProductFrozen As DataColumn
        Private m_dcfldProductExport As DataColumn
        Private m_dcfldProductCustom4 As DataColumn                                           '<--- Contains a column for "Custom4" data from the table.
        Private m_dcfldProductCustom5 As DataColumn
        Private m_dcProductIsSynch As DataColumn
        Private m_dcProductLabel As DataColumn
        Private m_dcProductPrice2 As DataColumn
        Private m_dcProductPosForeColor As DataColumn                                                    '<--- Contains a column for "posForeColor" data from the table.
        Private m_dcProductPosBackColor As DataColumn                                                    '<--- Contains a column for "posBackColor" data from the table.
        Private m_dcProductPosSortOrder As DataColumn                                                    '<--- Contains a column for "posSortOrder" data from the table.
        Private m_dcProductMinPrice As DataColumn
#End Region


#Region "Public Events"

        Public Event ProductRowChanging As ProductRowChangeEventHandler          ' <--- Occurs when a row in the table is being changed.
        Public Event ProductRowChanged As ProductRowChangeEventHandler           ' <--- Occurs when a row in the table has changed.
        Public Event ProductRowDeleting As ProductRowChangeEventHandler          ' <--- Occurs when a row in the table is being deleted.
        Public Event ProductRowDeleted As ProductRowChangeEventHandler           ' <--- Occurs when a row in the table has been deleted.

#End Region

        ''' <summary>
        ''' The table is named "Product", and InitClass runs between BeginInit and EndInit, so the
        ''' table stays in its initialising state until InitClass has finished.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Me.TableName = "Product"
            Me.BeginInit()
            Me.InitClass()
            Me.EndInit()
        End Sub

        ''' <summary>
        ''' Copies settings from an existing table, which must belong to a DataSet. table.DataSet is
        ''' read with no check, so a standalone table throws NullReferenceException. CaseSensitive,
        ''' Locale and Namespace are copied only where the source differs from its DataSet, and
        ''' Locale is compared by its string form. This constructor calls neither InitClass nor
        ''' InitVars, so it leaves the column fields unset.
        ''' </summary>
        Friend Sub New(table As DataTable)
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
        ''' Used when a serialised table is restored. InitVars runs only after the base constructor
        ''' has rebuilt the table from the serialised data.
        ''' </summary>
        Protected Sub New(info As SerializationInfo, context As StreamingContext)
            MyBase.New(info, context)
            Me.InitVars()
        End Sub

#Region "Public Properties"
        ''' <summary>
        ''' Each column property returns its field directly and creates nothing, so it returns
        ''' Nothing while that field is unset.
        ''' </summary>
        Public ReadOnly Property fldProductCodeColumn As DataColumn
            Get
                Return Me.m_dcfldProductCode
            End Get
        End Property

        Public ReadOnly Property fldProductEANBarcodeColumn As DataColumn
            Get
                Return Me.m_dcfldProductEANBarcode
            End Get
        End Property

        Public ReadOnly Property fldProductGeneralStatementColumn As DataColumn
            Get
                Return Me.m_dcfldProductGeneralStatement
            End Get
        End Property

        Public ReadOnly Property fldProductDescriptionColumn As DataColumn
            Get
                Return Me.m_dcfldProductDescription
            End Get
        End Property

        Public ReadOnly Property fldProductFixWeightColumn As DataColumn
            Get
                Return Me.m_dcfldProductFixWeight
            End Get
        End Property

        Public ReadOnly Property fldProductMinWeightColumn As DataColumn
            Get
                Return Me.m_dcfldProductMinWeight
            End Get
        End Property

        Public ReadOnly Property fldProductMaxWeightColumn As DataColumn
            Get
                Return Me.m_dcfldProductMaxWeight
            End Get
        End Property

        Public ReadOnly Property fldProductMSAGradeColumn As DataColumn
            Get
                Return Me.m_dcfldProductMSAGrade
            End Get
        End Property

        Public ReadOnly Property fldProductHungStyleColumn As DataColumn
            Get
                Return Me.m_dcfldProductHungStyle
            End Get
        End Property

        Public ReadOnly Property fldMSAGrillGradeIDColumn As DataColumn
            Get
                Return Me.m_dcfldMSAGrillGradeID
            End Get
        End Property

        Public ReadOnly Property fldMSACornGradeIDColumn As DataColumn
            Get
                Return Me.m_dcfldMSACornGradeID
            End Get
        End Property

        Public ReadOnly Property fldMSARoastGradeIDColumn As DataColumn
            Get
                Return Me.m_dcfldMSARoastGradeID
            End Get
        End Property

        Public ReadOnly Property fldMSAStirFryGradeIDColumn As DataColumn
            Get
                Return Me.m_dcfldMSAStirFryGradeID
            End Get
        End Property

        Public ReadOnly Property fldMSASlowCookGradeIDColumn As DataColumn
            Get
                Return Me.m_dcfldMSASlowCookGradeID
            End Get
        End Property

        Public ReadOnly Property fldMSAThinSliceGradeIDColumn As DataColumn
            Get
                Return Me.m_dcfldMSAThinSliceGradeID
            End Get
        End Property

        Public ReadOnly Property fldProductActiveColumn As DataColumn
            Get
                Return Me.m_dcfldProductActive
            End Get
        End Property

        Public ReadOnly Property fldProductEnterPiecesColumn As DataColumn
            Get
                Return Me.m_dcfldProductEnterPieces
            End Get
        End Property

        Public ReadOnly Property fldProductPriceColumn As DataColumn
            Get
                Return Me.m_dcfldProductPrice
            End Get
        End Property

        Public ReadOnly Property fldProductUseExpiryColumn As DataColumn
            Get
                Return Me.m_dcfldProductUseExpiry
            End Get
        End Property

        Public ReadOnly Property fldProductTareWeightColumn As DataColumn
            Get
                Return Me.m_dcfldProductTareWeight
            End Get
        End Property

        Public ReadOnly Property fldProductTypeIDColumn As DataColumn
            Get
                Return Me.m_dcfldProductTypeID
            End Get
        End Property

        Public ReadOnly Property fldProductTaxColumn As DataColumn
            Get
                Return Me.m_dcfldProductTax
            End Get
        End Property

        Public ReadOnly Property fldProductWeightBaseColumn As DataColumn
            Get
                Return Me.m_dcfldProductWeightBase
            End Get
        End Property

        Public ReadOnly Property fldSpecieCodeColumn As DataColumn
            Get
                Return Me.m_dcfldSpecieCode
            End Get
        End Property

        Public ReadOnly Property fldProductPackageColumn As DataColumn
            Get
                Return Me.m_dcfldProductPackage
            End Get
        End Property

        Public ReadOnly Property fldProductGradeColumn As DataColumn
            Get
                Return Me.m_dcfldProductGrade
            End Get
        End Property

        Public ReadOnly Property fldProductAccountingCodeColumn As DataColumn
            Get
                Return Me.m_dcfldProductAccountingCode
            End Get
        End Property

        Public ReadOnly Property fldProductMinLevelColumn As DataColumn
            Get
                Return Me.m_dcfldProductMinLevel
            End Get
        End Property


        Public ReadOnly Property fldProductValueColumn As DataColumn
            Get
                Return Me.m_dcfldProductValue
            End Get
        End Property

        Public ReadOnly Property fldProductLevelColumn As DataColumn
            Get
                Return Me.m_dcfldProductLevel
            End Get
        End Property

        Public ReadOnly Property fldProductPiecesColumn As DataColumn
            Get
                Return Me.m_dcfldProductPieces
            End Get
        End Property

        Public ReadOnly Property fldProductMinLevel2Column As DataColumn
            Get
                Return Me.m_dcfldProductMinLevel2
            End Get
        End Property

        Public ReadOnly Property fldProductMaxLevelColumn As DataColumn
            Get
                Return Me.m_dcfldProductMaxLevel
            End Get
        End Property

        Public ReadOnly Property fldProductLevelDaysColumn As DataColumn
            Get
                Return Me.m_dcfldProductLevelDays
            End Get
        End Property

        Public ReadOnly Property fldProductLevelDays2Column As DataColumn
            Get
                Return Me.m_dcfldProductLevelDays2
            End Get
        End Property

        Public ReadOnly Property fldProductLastPrintColumn As DataColumn
            Get
                Return Me.m_dcfldProductLastPrint
            End Get
        End Property

        Public ReadOnly Property fldProductTrigerColumn As DataColumn
            Get
                Return Me.m_dcfldProductTriger
            End Get
        End Property

        Public ReadOnly Property fldProductLastWarningColumn As DataColumn
            Get
                Return Me.m_dcfldProductLastWarning
            End Get
        End Property

        Public ReadOnly Property fldProductMaxLevel2Column As DataColumn
            Get
                Return Me.m_dcfldProductMaxLevel2
            End Get
        End Property

        Public ReadOnly Property fldProductLevelWeightColumn As DataColumn
            Get
                Return Me.m_dcfldProductLevelWeight
            End Get
        End Property

        Public ReadOnly Property fldProductCounterColumn As DataColumn
            Get
                Return Me.m_dcfldProductCounter
            End Get
        End Property

        Public ReadOnly Property fldProductShelfSizeColumn As DataColumn
            Get
                Return Me.m_dcfldProductShelfSize
            End Get
        End Property

        Public ReadOnly Property fldProductPickedColumn As DataColumn
            Get
                Return Me.m_dcfldProductPicked
            End Get
        End Property

        Public ReadOnly Property fldProductLocationIDColumn As DataColumn
            Get
                Return Me.m_dcfldProductLocationID
            End Get
        End Property

        Public ReadOnly Property fldProductCustCodeColumn As DataColumn
            Get
                Return Me.m_dcfldProductCustCode
            End Get
        End Property

        Public ReadOnly Property fldProductNonInventoryColumn As DataColumn
            Get
                Return Me.m_dcfldProductNonInventory
            End Get
        End Property

        Public ReadOnly Property fldProductPacketsColumn As DataColumn
            Get
                Return Me.m_dcfldProductPackets
            End Get
        End Property

        Public ReadOnly Property fldProductPackedColumn As DataColumn
            Get
                Return Me.m_dcfldProductPacked
            End Get
        End Property

        Public ReadOnly Property fldProductPackedWeightColumn As DataColumn
            Get
                Return Me.m_dcfldProductPackedWeight
            End Get
        End Property

        Public ReadOnly Property fldProductNutritionAllergensColumn As DataColumn
            Get
                Return Me.m_dcfldProductNutritionAllergens
            End Get
        End Property

        Public ReadOnly Property fldProductNutritionIngredientsColumn As DataColumn
            Get
                Return Me.m_dcfldProductNutritionIngredients
            End Get
        End Property

        Public ReadOnly Property fldProductNutritionPotassiumColumn As DataColumn
            Get
                Return Me.m_dcfldProductNutritionPotassium
            End Get
        End Property

        Public ReadOnly Property fldProductNutritionSodiumColumn As DataColumn
            Get
                Return Me.m_dcfldProductNutritionSodium
            End Get
        End Property

        Public ReadOnly Property fldProductNutritionSugarsColumn As DataColumn
            Get
                Return Me.m_dcfldProductNutritionSugars
            End Get
        End Property

        Public ReadOnly Property fldProductNutritionCarbTotalColumn As DataColumn
            Get
                Return Me.m_dcfldProductNutritionCarbTotal
            End Get
        End Property

        Public ReadOnly Property fldProductNutritionFatColumn As DataColumn
            Get
                Return Me.m_dcfldProductNutritionFat
            End Get
        End Property

        Public ReadOnly Property fldProductNutritionFatTotalColumn As DataColumn
            Get
                Return Me.m_dcfldProductNutritionFatTotal
            End Get
        End Property

        Public ReadOnly Property fldProductNutritionProteinColumn As DataColumn
            Get
                Return Me.m_dcfldProductNutritionProtein
            End Get
        End Property

        Public ReadOnly Property fldProductNutritionEnergyColumn As DataColumn
            Get
                Return Me.m_dcfldProductNutritionEnergy
            End Get
        End Property

        Public ReadOnly Property fldProductNutritionSizeColumn As DataColumn
            Get
                Return Me.m_dcfldProductNutritionSize
            End Get
        End Property

        Public ReadOnly Property fldProductNutritionServesColumn As DataColumn
            Get
                Return Me.m_dcfldProductNutritionServes
            End Get
        End Property

        Public ReadOnly Property fldProductCategoryIDColumn As DataColumn
            Get
                Return Me.m_dcfldProductCategoryID
            End Get
        End Property

        Public ReadOnly Property fldProductCustom1Column As DataColumn
            Get
                Return Me.m_dcfldProductCustom1
            End Get
        End Property

        Public ReadOnly Property fldProductCustom2Column As DataColumn
            Get
                Return Me.m_dcfldProductCustom2
            End Get
        End Property

        Public ReadOnly Property fldProductCustom3Column As DataColumn
            Get
                Return Me.m_dcfldProductCustom3
            End Get
        End Property

        Public ReadOnly Property fldProductCustomText1Column As DataColumn
            Get
                Return Me.m_dcfldProductCustomText1
            End Get
        End Property

        Public ReadOnly Property fldProductCustomText2Column As DataColumn
            Get
                Return Me.m_dcfldProductCustomText2
            End Get
        End Property

        Public ReadOnly Property fldProductRetailReadyPackageColumn As DataColumn
            Get
                Return Me.m_dcfldProductRetailReadyPackage
            End Get
        End Property

        Public ReadOnly Property fldPriceRetailCostColumn As DataColumn
            Get
                Return Me.m_dcfldPriceRetailCost
            End Get
        End Property


        Public ReadOnly Property fldPriceRetailPrice1Column As DataColumn
            Get
                Return Me.m_dcfldPriceRetailPrice1
            End Get
        End Property

        Public ReadOnly Property fldPriceRetailPrice2Column As DataColumn
            Get
                Return Me.m_dcfldPriceRetailPrice2
            End Get
        End Property

        Public ReadOnly Property fldPriceRetailPrice3Column As DataColumn
            Get
                Return Me.m_dcfldPriceRetailPrice3
            End Get
        End Property

        Public ReadOnly Property fldPriceRetailPrice4Column As DataColumn
            Get
                Return Me.m_dcfldPriceRetailPrice4
            End Get
        End Property

        Public ReadOnly Property fldPriceRetailPrice5Column As DataColumn
            Get
                Return Me.m_dcfldPriceRetailPrice5
            End Get
        End Property

        Public ReadOnly Property fldPriceRetailPrice6Column As DataColumn
            Get
                Return Me.m_dcfldPriceRetailPrice6
            End Get
        End Property

        Public ReadOnly Property fldProductRetailReadyDescriptionColumn As DataColumn
            Get
                Return Me.m_dcfldProductRetailReadyDescription
            End Get
        End Property

        Public ReadOnly Property fldProductPickedTargetColumn As DataColumn
            Get
                Return Me.m_dcfldProductPickedTarget
            End Get
        End Property

        Public ReadOnly Property fldProductPickedTargetWeightColumn As DataColumn
            Get
                Return Me.m_dcfldProductPickedTargetWeight
            End Get
        End Property

        Public ReadOnly Property fldProductRetailReadyFixWeightColumn As DataColumn
            Get
                Return Me.m_dcfldProductRetailReadyFixWeight
            End Get
        End Property

        Public ReadOnly Property fldProductPiecesDependentColumn As DataColumn
            Get
                Return Me.m_dcfldProductPiecesDependent
            End Get
        End Property

        Public ReadOnly Property fldPriceRetailPrice7Column As DataColumn
            Get
                Return Me.m_dcfldPriceRetailPrice7
            End Get
        End Property

        Public ReadOnly Property fldPriceRetailPrice8Column As DataColumn
            Get
                Return Me.m_dcfldPriceRetailPrice8
            End Get
        End Property

        Public ReadOnly Property fldPriceRetailPrice9Column As DataColumn
            Get
                Return Me.m_dcfldPriceRetailPrice9
            End Get
        End Property

        Public ReadOnly Property fldPriceRetailPrice10Column As DataColumn
            Get
                Return Me.m_dcfldPriceRetailPrice10
            End Get
        End Property

        Public ReadOnly Property fldProductHideReplenishmentColumn As DataColumn
            Get
                Return Me.m_dcfldProductHideReplenishment
            End Get
        End Property

        Public ReadOnly Property fldProductWarningDaysColumn As DataColumn
            Get
                Return Me.m_dcfldProductWarningDays
            End Get
        End Property



        Public ReadOnly Property fldMSAShabuShabuGradeIDColumn As DataColumn
            Get
                Return Me.m_dcfldMSAShabuShabuGradeID
            End Get
        End Property

        Public ReadOnly Property fldMSAYakinikuGradeIDColumn As DataColumn
            Get
                Return Me.m_dcfldMSAYakinikuGradeID
            End Get
        End Property

        Public ReadOnly Property fldProductFrozenColumn As DataColumn
            Get
                Return m_dcfldProductFrozen
            End Get
        End Property

        Public ReadOnly Property fldProductExportColumn As DataColumn
            Get
                Return m_dcfldProductExport
            End Get
        End Property

        Public ReadOnly Property fldProductCustom4Column As DataColumn
            Get
                Return Me.m_dcfldProductCustom4
            End Get
        End Property

        Public ReadOnly Property fldProductCustom5Column As DataColumn
            Get
                Return Me.m_dcfldProductCustom5
            End Get
        End Property

        Public ReadOnly Property ProductIsSynchColumn As DataColumn
            Get
                Return Me.m_dcProductIsSynch
            End Get
        End Property

        Public ReadOnly Property ProductLabelColumn As DataColumn
            Get
                Return Me.m_dcProductLabel
            End Get
        End Property

        Public ReadOnly Property ProductPrice2Column As DataColumn
            Get
                Return Me.m_dcProductPrice2
            End Get
        End Property

        Public ReadOnly Property ProductPosForeColorColumn As DataColumn
            Get
                Return Me.m_dcProductPosForeColor
            End Get
        End Property

        Public ReadOnly Property ProductPosBackColorColumn As DataColumn
            Get
                Return Me.m_dcProductPosBackColor
            End Get
        End Property

        Public ReadOnly Property ProductPosSortOrderColumn As DataColumn
            Get
                Return Me.m_dcProductPosSortOrder
            End Get
        End Property

        Public ReadOnly Property ProductMinPriceColumn As DataColumn
            Get
                Return Me.m_dcProductMinPrice
            End Get
        End Property

        ''' <summary>
        ''' Same as Rows.Count, so rows marked Deleted but not yet accepted are counted as well.
        ''' </summary>
        Public ReadOnly Property Count As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property

        ''' <summary>
        ''' Valid indexes run from 0 to Count - 1. The row is cast to clsDrProduct, so a row of any
        ''' other type in Rows makes this throw InvalidCastException.
        ''' </summary>
        Default Public ReadOnly Property Item(index As Integer) As clsDrProduct
            Get
                Return CType(Me.Rows(index), clsDrProduct)
            End Get
        End Property
#End Region


    End Class

End Class
