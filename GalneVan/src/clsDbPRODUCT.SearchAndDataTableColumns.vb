' Searches the active product rows by partial barcode and partial description, and defines a typed
' product table whose properties hand out its DataColumn objects. GetDataTableSearch builds one
' fixed SELECT, binds the two search strings as LIKE patterns, and fills a plain DataTable through
' an adapter on a connection made from g_strConnectionString. Any failure is passed to the trace
' object and rethrown to the caller. The nested clsDtPRODUCT derives from TypedTableBase(Of
' clsDrPRODUCT) and can be built empty, from another table's settings, or from serialized data.
' Its column properties only return fields assigned elsewhere, so those fields must be set before
' they are read.
Option Explicit On
Option Strict On

Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports System.Threading

Partial Public NotInheritable Class clsDbPRODUCT

    ' ===================================================================
    Friend Shared Function GetDataTableSearch(strBarcode As String, strDescription As String) As DataTable
        ' ===================================================================
        ' Description: Returns matching rows
        ' ===================================================================
        Using objLogTrace As New TraceObject
            ' One Try covers building the SQL, opening the connection and filling the table, so a
            ' failure at any of these steps reaches the same two handlers below.
            Try
                ' Only column names and fixed conditions are put into the SQL text. The user's
                ' strings reach the server only as the two @ parameters, so their content never
                ' changes the statement itself.
                Dim strSQL = ("SELECT " &
                ("[fldProductCode], " &
                 "[fldProductEANBarcode], " &
                 "[fldProductGeneralStatement], " &
                 "[fldProductDescription], " &
                 "[fldProductFixWeight], " &
                 "[fldProductMinWeight], " &
                 "[fldProductMaxWeight], " &
                 "[fldProductMSAGrade], " &
                 "[fldProductHungStyle], " &
                 "[fldMSAGrillGradeID], " &
                 "[fldMSACornGradeID], " &
                 "[fldMSARoastGradeID], " &
                 "[fldMSAStirFryGradeID], " &
                 "[fldMSASlowCookGradeID], " &
                 "[fldMSAThinSliceGradeID], " &
                 "[fldProductActive], " &
                 "[fldProductEnterPieces], " &
                 "[fldProductPrice], " &
                 "[fldProductUseExpiry], " &
                 "[fldProductTareWeight], " &
                 "[fldProductTypeID], " &
                 "[fldProductTax], " &
                 "[fldProductWeightBase], " &
                 "[fldSpecieCode], " &
                 "[fldProductGrade], " &
                 "[fldProductPackage], " &
                 "[fldProductAccountingCode], " &
                 "[fldProductLevel], " &
                 "[fldProductValue], " &
                 "[fldProductMinLevel], " &
                 "[fldProductPieces], " &
                 "[fldProductLevelWeight], " &
                 "[fldProductMaxLevel2], " &
                 "[fldProductTriger], " &
                 "[fldProductLastWarning], " &
                 "[fldProductLastPrint], " &
                 "[fldProductMinLevel2], " &
                 "[fldProductMaxLevel], " &
                 "[fldProductLevelDays], " &
                 "[fldProductLevelDays2], " &
                 "[fldProductPicked], " &
                 "[fldProductShelfSize], " &
                 "[fldProductCounter], " &
                 "[fldProductLocationID], " &
                 "[fldProductCustom3], " &
                 "[fldProductCustom2], " &
                 "[fldProductCustom1], " &
                 "[fldProductCustomText2], " &
                 "[fldProductCustomText1], " &
                 "[fldProductCustCode], " &
                 "[fldProductNonInventory], " &
                 "[fldProductPackets], " &
                 "[fldProductPacked], " &
                 "[fldProductNutritionAllergens], " &
                 "[fldProductNutritionIngredients], " &
                 "[fldProductNutritionPotassium], " &
                 "[fldProductNutritionSodium], " &
                 "[fldProductNutritionSugars], " &
                 "[fldProductNutritionCarbTotal], " &
                 "[fldProductNutritionFat], " &
                 "[fldProductNutritionProtein], " &
                 "[fldProductNutritionEnergy], " &
                 "[fldProductNutritionSize], " &
                 "[fldProductNutritionServes], " &
                 "[fldProductCategoryID], " &
                 "[fldProductNutritionFatTotal], " &
                 "[fldProductPackedWeight]") &
                (" FROM [Product] " &
                 "WHERE [fldProductEANBarcode] LIKE @fldProductEANBarcode " &
                 "AND [fldProductDescription] LIKE @fldProductDescription " &
                 "AND [fldProductActive] = 1") &
                "")
                ' Each call opens its own connection and leaves the Using block before returning,
                ' so no connection is kept between searches.
                Using cnTemp As New SqlConnection(g_strConnectionString)
                    ' The connection is opened here, so the adapter finds it open and leaves it
                    ' open during Fill. It is released when the Using block ends, including on the
                    ' early Return below.
                    cnTemp.Open()
                    ' The command object is named daTemp and is wrapped by the adapter below. Both
                    ' parameter names must match the @ placeholders in strSQL exactly.
                    Using daTemp As New SqlCommand(strSQL, cnTemp)
                        ' The barcode is wrapped in % on both sides, so it matches anywhere inside
                        ' the column. Each % the user typed becomes [%], which SQL Server matches
                        ' as a literal percent sign. For example, "93%1" becomes "%93[%]1%". An
                        ' empty string becomes "%%", which matches every non-null barcode. A
                        ' Nothing argument makes Replace throw, and the general handler below
                        ' wraps that exception.
                        daTemp.Parameters.AddWithValue("@fldProductEANBarcode", "%" & strBarcode.Replace("%", "[%]") & "%")
                        ' The description gets the same wrapping and escaping as the barcode.
                        ' Because the WHERE clause joins the two with AND, a row must match both.
                        ' A row whose barcode or description is NULL never matches, since LIKE
                        ' against NULL is not true.
                        daTemp.Parameters.AddWithValue("@fldProductDescription", "%" & strDescription.Replace("%", "[%]") & "%")

                        ' The adapter runs the wrapped command's SELECT and copies the result rows
                        ' into the table.
                        Using dtr As New SqlDataAdapter(daTemp)
                            ' The result is a plain DataTable named "Product", not a clsDtPRODUCT.
                            ' Its columns take their names and types from the query's result set.
                            Dim dtTemp As New DataTable("Product")
                            ' With no matching rows, Fill still adds the result set's columns, so
                            ' callers get an empty table with the full schema rather than Nothing.
                            dtr.Fill(dtTemp)

                            ' Returning from inside the nested Using blocks disposes the adapter,
                            ' the command and the connection before the caller receives the table.
                            Return dtTemp
                        End Using
                    End Using
                    cnTemp.Close()
                End Using

            Catch ex As ThreadAbortException
                ' This handler must come before the general Exception handler. Otherwise a thread
                ' abort would be caught there and wrapped in an ApplicationException.
                objLogTrace.Exception(ex)
                ' Rethrows the same abort exception unchanged, after it has been passed to the
                ' trace object.
                Throw

            Catch ex As Exception
                ' Every other failure (bad connection string, SQL error, null search text) is
                ' passed to the trace object before it is wrapped.
                objLogTrace.Exception(ex)
                ' The new message names the method and the table, followed by the original
                ' message. The original exception is kept as InnerException so its stack trace
                ' survives.
                Throw New ApplicationException("clsDbProduct.GetDataTableSearch: " &
                                                   "Error retrieving data from table ""Product"": " & ex.Message, ex)
            End Try

        End Using

    End Function

#Region " clsDtPRODUCT "

    Partial Public Class clsDtPRODUCT
        Inherits Data.TypedTableBase(Of clsDrPRODUCT)

        ''' <summary>
        ''' Public constructor for an empty product table. It names the table "PRODUCT" and runs
        ''' InitClass between BeginInit and EndInit.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Me.TableName = "PRODUCT"
            ' While the table is between BeginInit and EndInit, DataTable puts off some set-up
            ' work, such as evaluating column expressions, until EndInit is called.
            Me.BeginInit()
            Me.InitClass()
            Me.EndInit()
        End Sub

        ''' <summary>
        ''' Copies table-level settings from an existing table but not its columns or rows. The
        ''' source table must belong to a DataSet, because its DataSet is read on the next lines and
        ''' a Nothing DataSet would throw.
        ''' </summary>
        Friend Sub New(table As DataTable)
            MyBase.New()
            ' The name is copied as it stands, so the new table can carry a name other than
            ' "PRODUCT".
            Me.TableName = table.TableName
            ' CaseSensitive is set explicitly only when the source table differs from its DataSet.
            ' For example, a table set to True inside a DataSet set to False makes this table
            ' True. When the two agree, the property is left unset.
            If (table.CaseSensitive <> table.DataSet.CaseSensitive) Then Me.CaseSensitive = table.CaseSensitive
            ' Locales are compared through ToString, which gives the culture name, so two
            ' CultureInfo objects for the same culture count as equal and nothing is copied.
            If (table.Locale.ToString <> table.DataSet.Locale.ToString) Then Me.Locale = table.Locale
            ' Like case sensitivity, the namespace is copied only when it differs from the one on
            ' the source table's DataSet.
            If (table.Namespace <> table.DataSet.Namespace) Then Me.Namespace = table.Namespace
            ' The prefix and the minimum capacity are copied every time, with no comparison
            ' against the DataSet.
            Me.Prefix = table.Prefix
            Me.MinimumCapacity = table.MinimumCapacity
        End Sub

        ''' <summary>
        ''' Used when the table is deserialized.
        ''' </summary>
        Protected Sub New(info As Runtime.Serialization.SerializationInfo, context As Runtime.Serialization.StreamingContext)
            ' The base DataTable constructor rebuilds the table from the SerializationInfo.
            MyBase.New(info, context)
            ' After deserialization only InitVars runs; the BeginInit, InitClass and EndInit
            ' sequence of the public constructor is not repeated.
            InitVars()
        End Sub

        ''' <summary>
        ''' Each xxxColumn property returns the DataColumn object held in its m_dc field, so callers
        ''' can read and set row values by column object instead of by name. None of them creates a
        ''' column.
        ''' </summary>
        Public ReadOnly Property fldProductCodeColumn As DataColumn
            Get
                Return m_dcfldProductCode
            End Get
        End Property

        ''' <summary>
        ''' Holds the column that GetDataTableSearch matches against its barcode LIKE pattern.
        ''' </summary>
        Public ReadOnly Property fldProductEANBarcodeColumn As DataColumn
            Get
                Return m_dcfldProductEANBarcode
            End Get
        End Property

        Public ReadOnly Property fldProductGeneralStatementColumn As DataColumn
            Get
                Return m_dcfldProductGeneralStatement
            End Get
        End Property

        ''' <summary>
        ''' Holds the column that GetDataTableSearch matches against its description LIKE pattern.
        ''' </summary>
        Public ReadOnly Property fldProductDescriptionColumn As DataColumn
            Get
                Return m_dcfldProductDescription
            End Get
        End Property

        Public ReadOnly Property fldProductFixWeightColumn As DataColumn
            Get
                Return m_dcfldProductFixWeight
            End Get
        End Property

        Public ReadOnly Property fldProductMinWeightColumn As DataColumn
            Get
                Return m_dcfldProductMinWeight
            End Get
        End Property

        Public ReadOnly Property fldProductMaxWeightColumn As DataColumn
            Get
                Return m_dcfldProductMaxWeight
            End Get
        End Property

        Public ReadOnly Property fldProductMSAGradeColumn As DataColumn
            Get
                Return m_dcfldProductMSAGrade
            End Get
        End Property

        Public ReadOnly Property fldProductHungStyleColumn As DataColumn
            Get
                Return m_dcfldProductHungStyle
            End Get
        End Property

        Public ReadOnly Property fldMSAGrillGradeIDColumn As DataColumn
            Get
                Return m_dcfldMSAGrillGradeID
            End Get
        End Property

        Public ReadOnly Property fldMSACornGradeIDColumn As DataColumn
            Get
                Return m_dcfldMSACornGradeID
            End Get
        End Property

        Public ReadOnly Property fldMSARoastGradeIDColumn As DataColumn
            Get
                Return m_dcfldMSARoastGradeID
            End Get
        End Property

        Public ReadOnly Property fldMSAStirFryGradeIDColumn As DataColumn
            Get
                Return m_dcfldMSAStirFryGradeID
            End Get
        End Property

        Public ReadOnly Property fldMSASlowCookGradeIDColumn As DataColumn
            Get
                Return m_dcfldMSASlowCookGradeID
            End Get
        End Property

        Public ReadOnly Property fldMSAThinSliceGradeIDColumn As DataColumn
            Get
                Return m_dcfldMSAThinSliceGradeID
            End Get
        End Property

        ''' <summary>
        ''' Holds the column that GetDataTableSearch filters on with [fldProductActive] = 1, so only
        ''' rows with that value are returned by the search.
        ''' </summary>
        Public ReadOnly Property fldProductActiveColumn As DataColumn
            Get
                Return m_dcfldProductActive
            End Get
        End Property

        Public ReadOnly Property fldProductEnterPiecesColumn As DataColumn
            Get
                Return m_dcfldProductEnterPieces
            End Get
        End Property

        Public ReadOnly Property fldProductPriceColumn As DataColumn
            Get
                Return m_dcfldProductPrice
            End Get
        End Property

        Public ReadOnly Property fldProductUseExpiryColumn As DataColumn
            Get
                Return m_dcfldProductUseExpiry
            End Get
        End Property

        Public ReadOnly Property fldProductTareWeightColumn As DataColumn
            Get
                Return m_dcfldProductTareWeight
            End Get
        End Property

        Public ReadOnly Property fldProductTypeIDColumn As DataColumn
            Get
                Return m_dcfldProductTypeID
            End Get
        End Property

        Public ReadOnly Property fldProductTaxColumn As DataColumn
            Get
                Return m_dcfldProductTax
            End Get
        End Property

        Public ReadOnly Property fldProductWeightBaseColumn As DataColumn
            Get
                Return m_dcfldProductWeightBase
            End Get
        End Property

        Public ReadOnly Property fldSpecieCodeColumn As DataColumn
            Get
                Return m_dcfldSpecieCode
            End Get
        End Property

        Public ReadOnly Property fldProductPackageColumn As DataColumn
            Get
                Return m_dcfldProductPackage
            End Get
        End Property

        Public ReadOnly Property fldProductGradeColumn As DataColumn
            Get
                Return m_dcfldProductGrade
            End Get
        End Property

        Public ReadOnly Property fldProductAccountingCodeColumn As DataColumn
            Get
                Return m_dcfldProductAccountingCode
            End Get
        End Property

        Public ReadOnly Property fldProductMinLevelColumn As DataColumn
            Get
                Return m_dcfldProductMinLevel
            End Get
        End Property

        Public ReadOnly Property fldProductValueColumn As DataColumn
            Get
                Return m_dcfldProductValue
            End Get
        End Property

        Public ReadOnly Property fldProductLevelColumn As DataColumn
            Get
                Return m_dcfldProductLevel
            End Get
        End Property

        Public ReadOnly Property fldProductPiecesColumn As DataColumn
            Get
                Return m_dcfldProductPieces
            End Get
        End Property

        Public ReadOnly Property fldProductLevelWeightColumn As DataColumn
            Get
                Return m_dcfldProductLevelWeight
            End Get
        End Property

        Public ReadOnly Property fldProductMaxLevel2Column As DataColumn
            Get
                Return m_dcfldProductMaxLevel2
            End Get
        End Property

        Public ReadOnly Property fldProductLastWarningColumn As DataColumn
            Get
                Return m_dcfldProductLastWarning
            End Get
        End Property

        Public ReadOnly Property fldProductTrigerColumn As DataColumn
            Get
                Return m_dcfldProductTriger
            End Get
        End Property

        Public ReadOnly Property fldProductNonInventoryColumn As DataColumn
            Get
                Return m_dcfldProductNonInventory
            End Get
        End Property

        Public ReadOnly Property fldProductLastPrintColumn As DataColumn
            Get
                Return m_dcfldProductLastPrint
            End Get
        End Property

        Public ReadOnly Property fldProductLevelDays2Column As DataColumn
            Get
                Return m_dcfldProductLevelDays2
            End Get
        End Property

        Public ReadOnly Property fldProductLevelDaysColumn As DataColumn
            Get
                Return m_dcfldProductLevelDays
            End Get
        End Property

        Public ReadOnly Property fldProductMaxLevelColumn As DataColumn
            Get
                Return m_dcfldProductMaxLevel
            End Get
        End Property

        Public ReadOnly Property fldProductMinLevel2Column As DataColumn
            Get
                Return m_dcfldProductMinLevel2
            End Get
        End Property

        Public ReadOnly Property fldProductCounterColumn As DataColumn
            Get
                Return m_dcfldProductCounter
            End Get
        End Property

        Public ReadOnly Property fldProductShelfSizeColumn As DataColumn
            Get
                Return m_dcfldProductShelfSize
            End Get
        End Property

        Public ReadOnly Property fldProductPickedColumn As DataColumn
            Get
                Return m_dcfldProductPicked
            End Get
        End Property

        Public ReadOnly Property fldProductLocationIDColumn As DataColumn
            Get
                Return m_dcfldProductLocationID
            End Get
        End Property

        Public ReadOnly Property fldProductCustCodeColumn As DataColumn
            Get
                Return m_dcfldProductCustCode
            End Get
        End Property

        Public ReadOnly Property fldProductPacketsColumn As DataColumn
            Get
                Return m_dcfldProductPackets
            End Get
        End Property

        Public ReadOnly Property fldProductPackedColumn As DataColumn
            Get
                Return m_dcfldProductPacked
            End Get
        End Property

        Public ReadOnly Property fldProductNutritionAllergensColumn As DataColumn
            Get
                Return m_dcfldProductNutritionAllergens
            End Get
        End Property

        Public ReadOnly Property fldProductNutritionIngredientsColumn As DataColumn
            Get
                Return m_dcfldProductNutritionIngredients
            End Get
        End Property

        Public ReadOnly Property fldProductNutritionPotassiumColumn As DataColumn
            Get
                Return m_dcfldProductNutritionPotassium
            End Get
        End Property

        Public ReadOnly Property fldProductNutritionSodiumColumn As DataColumn
            Get
                Return m_dcfldProductNutritionSodium
            End Get
        End Property

        Public ReadOnly Property fldProductNutritionSugarsColumn As DataColumn
            Get
                Return m_dcfldProductNutritionSugars
            End Get
        End Property

        Public ReadOnly Property fldProductNutritionCarbTotalColumn As DataColumn
            Get
                Return m_dcfldProductNutritionCarbTotal
            End Get
        End Property

        Public ReadOnly Property fldProductNutritionFatColumn As DataColumn
            Get
                Return m_dcfldProductNutritionFat
            End Get
        End Property

        Public ReadOnly Property fldProductNutritionProteinColumn As DataColumn
            Get
                Return m_dcfldProductNutritionProtein
            End Get
        End Property

        Public ReadOnly Property fldProductNutritionEnergyColumn As DataColumn
            Get
                Return m_dcfldProductNutritionEnergy
            End Get
        End Property

        Public ReadOnly Property fldProductNutritionSizeColumn As DataColumn
            Get
                Return m_dcfldProductNutritionSize
            End Get
        End Property

        Public ReadOnly Property fldProductNutritionServesColumn As DataColumn
            Get
                Return m_dcfldProductNutritionServes
            End Get
        End Property

        Public ReadOnly Property fldProductCategoryIDColumn As DataColumn
            Get
                Return m_dcfldProductCategoryID
            End Get
        End Property

        Public ReadOnly Property fldProductNutritionFatTotalColumn As DataColumn
            Get
                Return m_dcfldProductNutritionFatTotal
            End Get
        End Property

        Public ReadOnly Property fldProductCustom3Column As DataColumn
            Get
                Return m_dcfldProductCustom3
            End Get
        End Property

        Public ReadOnly Property fldProductCustom2Column As DataColumn
            Get
                Return m_dcfldProductCustom2
            End Get
        End Property

        Public ReadOnly Property fldProductCustom1Column As DataColumn
            Get
                Return m_dcfldProductCustom1
            End Get
        End Property

        Public ReadOnly Property fldProductCustomText2Column As DataColumn
            Get
                Return m_dcfldProductCustomText2
            End Get
        End Property

        Public ReadOnly Property fldProductCustomText1Column As DataColumn
            Get
                Return m_dcfldProductCustomText1
            End Get
        End Property

        ''' <summary>
        ''' Holds the last column in GetDataTableSearch's SELECT list.
        ''' </summary>
        Public ReadOnly Property fldProductPackedWeightColumn As DataColumn
            Get
                Return m_dcfldProductPackedWeight
            End Get
        End Property

        ''' <summary>
        ''' None of the column properties from here down has a matching name in GetDataTableSearch's
        ''' SELECT list, so the search result table never contains these columns.
        ''' </summary>
        Public ReadOnly Property fldPriceRetailCostColumn As DataColumn
            Get
                Return m_dcfldPriceRetailCost
            End Get
        End Property

        Public ReadOnly Property fldPriceRetailPrice1Column As DataColumn
            Get
                Return m_dcfldPriceRetailPrice1
            End Get
        End Property

        Public ReadOnly Property fldPriceRetailPrice2Column As DataColumn
            Get
                Return m_dcfldPriceRetailPrice2
            End Get
        End Property

        Public ReadOnly Property fldPriceRetailPrice3Column As DataColumn
            Get
                Return m_dcfldPriceRetailPrice3
            End Get
        End Property

        Public ReadOnly Property fldPriceRetailPrice4Column As DataColumn
            Get
                Return m_dcfldPriceRetailPrice4
            End Get
        End Property

        Public ReadOnly Property fldPriceRetailPrice5Column As DataColumn
            Get
                Return m_dcfldPriceRetailPrice5
            End Get
        End Property

        Public ReadOnly Property fldPriceRetailPrice6Column As DataColumn
            Get
                Return m_dcfldPriceRetailPrice6
            End Get
        End Property

        Public ReadOnly Property fldProductRetailReadyDescriptionColumn As DataColumn
            Get
                Return m_dcfldProductRetailReadyDescription
            End Get
        End Property

        Public ReadOnly Property fldProductRetailReadyPackageColumn As DataColumn
            Get
                Return m_dcfldProductRetailReadyPackage
            End Get
        End Property

        Public ReadOnly Property fldProductPickedTargetColumn As DataColumn
            Get
                Return m_dcfldProductPickedTarget
            End Get
        End Property

        Public ReadOnly Property fldProductPickedTargetWeightColumn As DataColumn
            Get
                Return m_dcfldProductPickedTargetWeight
            End Get
        End Property

        Public ReadOnly Property fldProductRetailReadyFixWeightColumn As DataColumn
            Get
                Return m_dcfldProductRetailReadyFixWeight
            End Get
        End Property

        Public ReadOnly Property fldProductPiecesDependentColumn As DataColumn
            Get
                Return m_dcfldProductPiecesDependent
            End Get
        End Property

        ''' <summary>
        ''' The properties from fldPriceRetailPrice7 through fldPriceRetailPrice10 complete the
        ''' numbered retail price columns begun with fldPriceRetailPrice1.
        ''' </summary>
        Public ReadOnly Property fldPriceRetailPrice7Column As DataColumn
            Get
                Return m_dcfldPriceRetailPrice7
            End Get
        End Property

        Public ReadOnly Property fldPriceRetailPrice8Column As DataColumn
            Get
                Return m_dcfldPriceRetailPrice8
            End Get
        End Property

        Public ReadOnly Property fldPriceRetailPrice9Column As DataColumn
            Get
                Return m_dcfldPriceRetailPrice9
            End Get
        End Property

        Public ReadOnly Property fldPriceRetailPrice10Column As DataColumn
            Get
                Return m_dcfldPriceRetailPrice10
            End Get
        End Property

        Public ReadOnly Property fldProductHideReplenishmentColumn As DataColumn
            Get
                Return m_dcfldProductHideReplenishment
            End Get
        End Property

        Public ReadOnly Property fldProductWarningDaysColumn As DataColumn
            Get
                Return m_dcfldProductWarningDays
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

        Public ReadOnly Property fldMSAShabuShabuGradeIDColumn As DataColumn
            Get
                Return m_dcfldMSAShabuShabuGradeID
            End Get
        End Property

        Public ReadOnly Property fldMSAYakinikuGradeIDColumn As DataColumn
            Get
                Return m_dcfldMSAYakinikuGradeID
            End Get
        End Property

        ''' <summary>
        ''' This property and several below it drop the fld prefix in the property name, column
        ''' field and underlying column name. Code that looks columns up by name must use these
        ''' names exactly as written.
        ''' </summary>
        Public ReadOnly Property ProductIsSynchColumn As DataColumn
            Get
                Return m_dcProductIsSynch
            End Get
        End Property

        Public ReadOnly Property ProductLabelColumn As DataColumn
            Get
                Return m_dcProductLabel
            End Get
        End Property

        Public ReadOnly Property ProductMinPriceColumn As DataColumn
            Get
                Return m_dcProductMinPrice
            End Get
        End Property

        Public ReadOnly Property ProductPrice2Column As DataColumn
            Get
                Return m_dcProductPrice2
            End Get
        End Property

        Public ReadOnly Property fldProductCustom4Column As DataColumn
            Get
                Return m_dcfldProductCustom4
            End Get
        End Property

        Public ReadOnly Property fldProductCustom5Column As DataColumn
            Get
                Return m_dcfldProductCustom5
            End Get
        End Property

        Public ReadOnly Property ProductPosForeColorColumn As DataColumn
            Get
                Return m_dcProductPosForeColor
            End Get
        End Property

        Public ReadOnly Property ProductPosBackColorColumn As DataColumn
            Get
                Return m_dcProductPosBackColor
            End Get
        End Property

        Public ReadOnly Property ProductPosSortOrderColumn As DataColumn
            Get
                Return m_dcProductPosSortOrder
            End Get
        End Property

        ''' <summary>
        ''' Counts every row in the Rows collection. Rows that are marked Deleted but not yet
        ''' removed by AcceptChanges are still counted.
        ''' </summary>
        Public ReadOnly Property Count As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property

        ''' <summary>
        ''' Typed indexer over Rows, using the same zero-based positions as Count.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal index As Integer) As clsDrPRODUCT
            Get
                ' An index below zero or not less than Count throws IndexOutOfRangeException.
                ' CType throws InvalidCastException if the row at that position is not a
                ' clsDrPRODUCT.
                Return CType(Me.Rows(index), clsDrPRODUCT)
            End Get
        End Property


    End Class


#End Region

End Class
