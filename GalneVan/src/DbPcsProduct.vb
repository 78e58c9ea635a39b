Imports System.Data.SqlClient
Imports System.ComponentModel

''' <summary>
''' One row of [Product]. New objects are new, loaded ones are clean, and every setter but the
''' key's marks the record dirty. The shared Save moves a list through the temp table #Source.
''' </summary>
Public Class DbPcsProduct
    Implements INotifyPropertyChanged

    Public Const SQLTIMEOUT As Integer = 30
    Protected Const BULK_MERGE_MODIFIED_FLAG_FIELD As String = "__MODIFIED__"

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

#Region "Fields"
    Private m_strfldProductCode As String
    Private m_lngfldProductEANBarcode As Long
    Private m_strfldProductGeneralStatement As String
    Private m_strfldProductDescription As String
    Private m_decfldProductFixWeight As Nullable(Of Decimal)
    Private m_decfldProductMinWeight As Nullable(Of Decimal)
    Private m_decfldProductMaxWeight As Nullable(Of Decimal)
    Private m_shtfldProductMSAGrade As Nullable(Of Short)
    Private m_strfldProductHungStyle As String
    Private m_lngfldMSAGrillGradeID As Long
    Private m_lngfldMSACornGradeID As Long
    Private m_lngfldMSARoastGradeID As Long
    Private m_lngfldMSAStirFryGradeID As Long
    Private m_lngfldMSASlowCookGradeID As Long
    Private m_lngfldMSAThinSliceGradeID As Long
    Private m_blnfldProductActive As Boolean
    Private m_blnfldProductEnterPieces As Boolean
    Private m_decfldProductPrice As Nullable(Of Decimal)
    Private m_blnfldProductUseExpiry As Boolean
    Private m_decfldProductTareWeight As Nullable(Of Decimal)
    Private m_intfldProductTypeID As Nullable(Of Integer)
    Private m_blnfldProductTax As Nullable(Of Boolean)
    Private m_blnfldProductWeightBase As Nullable(Of Boolean)
    Private m_shtfldSpecieCode As Nullable(Of Short)
    Private m_strfldProductPackage As String
    Private m_strfldProductGrade As String
    Private m_strfldProductAccountingCode As String
    Private m_decfldProductMinLevel As Nullable(Of Decimal)
    Private m_decfldProductValue As Nullable(Of Decimal)
    Private m_decfldProductLevel As Nullable(Of Decimal)
    Private m_intfldProductPieces As Nullable(Of Integer)
    Private m_decfldProductMinLevel2 As Nullable(Of Decimal)
    Private m_decfldProductMaxLevel As Nullable(Of Decimal)
    Private m_strfldProductLevelDays As String
    Private m_strfldProductLevelDays2 As String
    Private m_dtfldProductLastPrint As Nullable(Of Date)
    Private m_blnfldProductTriger As Nullable(Of Boolean)
    Private m_dtfldProductLastWarning As Nullable(Of Date)
    Private m_decfldProductMaxLevel2 As Nullable(Of Decimal)
    Private m_decfldProductLevelWeight As Nullable(Of Decimal)
    Private m_blnfldProductCounter As Nullable(Of Boolean)
    Private m_intfldProductShelfSize As Nullable(Of Integer)
    Private m_intfldProductPicked As Nullable(Of Integer)
    Private m_lngfldProductLocationID As Nullable(Of Long)
    Private m_strfldProductCustCode As String
    Private m_blnfldProductNonInventory As Nullable(Of Boolean)
    Private m_decfldProductPackets As Nullable(Of Decimal)
    Private m_decfldProductPacked As Nullable(Of Decimal)
    Private m_decfldProductPackedWeight As Nullable(Of Decimal)
    Private m_strfldProductNutritionAllergens As String
    Private m_strfldProductNutritionIngredients As String
    Private m_decfldProductNutritionPotassium As Nullable(Of Decimal)
    Private m_decfldProductNutritionSodium As Nullable(Of Decimal)
    Private m_decfldProductNutritionSugars As Nullable(Of Decimal)
    Private m_decfldProductNutritionCarbTotal As Nullable(Of Decimal)
    Private m_decfldProductNutritionFat As Nullable(Of Decimal)
    Private m_decfldProductNutritionFatTotal As Nullable(Of Decimal)
    Private m_decfldProductNutritionProtein As Nullable(Of Decimal)
    Private m_decfldProductNutritionEnergy As Nullable(Of Decimal)
    Private m_decfldProductNutritionSize As Nullable(Of Decimal)
    Private m_decfldProductNutritionServes As Nullable(Of Decimal)
    Private m_lngfldProductCategoryID As Nullable(Of Long)
    Private m_strfldProductCustom1 As String
    Private m_strfldProductCustom2 As String
    Private m_strfldProductCustom3 As String
    Private m_strfldProductCustomText1 As String
    Private m_strfldProductCustomText2 As String
    Private m_strfldProductRetailReadyPackage As String
    Private m_decfldPriceRetailCost As Nullable(Of Decimal)
    Private m_decfldPriceRetailPrice1 As Nullable(Of Decimal)
    Private m_decfldPriceRetailPrice2 As Nullable(Of Decimal)
    Private m_decfldPriceRetailPrice3 As Nullable(Of Decimal)
    Private m_decfldPriceRetailPrice4 As Nullable(Of Decimal)
    Private m_decfldPriceRetailPrice5 As Nullable(Of Decimal)
    Private m_decfldPriceRetailPrice6 As Nullable(Of Decimal)
    Private m_strfldProductRetailReadyDescription As String
    Private m_intfldProductPickedTarget As Nullable(Of Integer)
    Private m_decfldProductPickedTargetWeight As Nullable(Of Decimal)
    Private m_decfldProductRetailReadyFixWeight As Nullable(Of Decimal)
    Private m_blnfldProductPiecesDependent As Nullable(Of Boolean)
    Private m_decfldPriceRetailPrice7 As Nullable(Of Decimal)
    Private m_decfldPriceRetailPrice8 As Nullable(Of Decimal)
    Private m_decfldPriceRetailPrice9 As Nullable(Of Decimal)
    Private m_decfldPriceRetailPrice10 As Nullable(Of Decimal)
    Private m_blnfldProductHideReplenishment As Nullable(Of Boolean)
    Private m_intfldProductWarningDays As Nullable(Of Integer)
    Private m_lngfldMSAShabuShabuGradeID As Long
    Private m_lngfldMSAYakinikuGradeID As Long
    Private m_blnfldProductFrozen As Nullable(Of Boolean)
    Private m_blnfldProductExport As Nullable(Of Boolean)
    Private m_strfldProductCustom4 As String
    Private m_strfldProductCustom5 As String
    Private m_blnProductIsSynch As Nullable(Of Boolean)
    Private m_strProductLabel As String
    Private m_decProductPrice2 As Nullable(Of Decimal)
    Private m_strProductPosForeColor As String
    Private m_strProductPosBackColor As String
    Private m_intProductPosSortOrder As Nullable(Of Integer)
    Private m_decProductMinPrice As Nullable(Of Decimal)

    Private m_blnIsNew As Boolean
    Private m_blnIsDirty As Boolean

    Public Shared ReadOnly EscapedSelectFields As String() = New String() {"[fldProductCode]", "[fldProductEANBarcode]", "[fldProductGeneralStatement]", "[fldProductDescription]", "[fldProductFixWeight]", "[fldProductMinWeight]", "[fldProductMaxWeight]", "[fldProductMSAGrade]", "[fldProductHungStyle]", "[fldMSAGrillGradeID]", "[fldMSACornGradeID]", "[fldMSARoastGradeID]", "[fldMSAStirFryGradeID]", "[fldMSASlowCookGradeID]", "[fldMSAThinSliceGradeID]", "[fldProductActive]", "[fldProductEnterPieces]", "[fldProductPrice]", "[fldProductUseExpiry]", "[fldProductTareWeight]", "[fldProductTypeID]", "[fldProductTax]", "[fldProductWeightBase]", "[fldSpecieCode]", "[fldProductPackage]", "[fldProductGrade]", "[fldProductAccountingCode]", "[fldProductMinLevel]", "[fldProductValue]", "[fldProductLevel]", "[fldProductPieces]", "[fldProductMinLevel2]", "[fldProductMaxLevel]", "[fldProductLevelDays]", "[fldProductLevelDays2]", "[fldProductLastPrint]", "[fldProductTriger]", "[fldProductLastWarning]", "[fldProductMaxLevel2]", "[fldProductLevelWeight]", "[fldProductCounter]", "[fldProductShelfSize]", "[fldProductPicked]", "[fldProductLocationID]", "[fldProductCustCode]", "[fldProductNonInventory]", "[fldProductPackets]", "[fldProductPacked]", "[fldProductPackedWeight]", "[fldProductNutritionAllergens]", "[fldProductNutritionIngredients]", "[fldProductNutritionPotassium]", "[fldProductNutritionSodium]", "[fldProductNutritionSugars]", "[fldProductNutritionCarbTotal]", "[fldProductNutritionFat]", "[fldProductNutritionFatTotal]", "[fldProductNutritionProtein]", "[fldProductNutritionEnergy]", "[fldProductNutritionSize]", "[fldProductNutritionServes]", "[fldProductCategoryID]", "[fldProductCustom1]", "[fldProductCustom2]", "[fldProductCustom3]", "[fldProductCustomText1]", "[fldProductCustomText2]", "[fldProductRetailReadyPackage]", "[fldPriceRetailCost]", "[fldPriceRetailPrice1]", "[fldPriceRetailPrice2]", "[fldPriceRetailPrice3]", "[fldPriceRetailPrice4]", "[fldPriceRetailPrice5]", "[fldPriceRetailPrice6]", "[fldProductRetailReadyDescription]", "[fldProductPickedTarget]", "[fldProductPickedTargetWeight]", "[fldProductRetailReadyFixWeight]", "[fldProductPiecesDependent]", "[fldPriceRetailPrice7]", "[fldPriceRetailPrice8]", "[fldPriceRetailPrice9]", "[fldPriceRetailPrice10]", "[fldProductHideReplenishment]", "[fldProductWarningDays]", "[fldMSAShabuShabuGradeID]", "[fldMSAYakinikuGradeID]", "[fldProductFrozen]", "[fldProductExport]", "[fldProductCustom4]", "[fldProductCustom5]", "[ProductIsSynch]", "[ProductLabel]", "[ProductPrice2]", "[ProductPosForeColor]", "[ProductPosBackColor]", "[ProductPosSortOrder]", "[ProductMinPrice]"}
#End Region

#Region "Properties"

    Public Property fldProductCode As String
        Get
            Return m_strfldProductCode
        End Get
        Set(value As String)
            If Object.Equals(m_strfldProductCode, value) Then Return
            m_strfldProductCode = value
            RaisePropertyChanged("fldProductCode")
        End Set
    End Property

    Public Property fldProductEANBarcode As Long
        Get
            Return m_lngfldProductEANBarcode
        End Get
        Set(value As Long)
            If Object.Equals(m_lngfldProductEANBarcode, value) Then Return
            m_lngfldProductEANBarcode = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldProductEANBarcode")
        End Set
    End Property

    Public Property fldProductGeneralStatement As String
        Get
            Return m_strfldProductGeneralStatement
        End Get
        Set(value As String)
            If Object.Equals(m_strfldProductGeneralStatement, value) Then Return
            m_strfldProductGeneralStatement = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldProductGeneralStatement")
        End Set
    End Property

    Public Property fldProductDescription As String
        Get
            Return m_strfldProductDescription
        End Get
        Set(value As String)
            If Object.Equals(m_strfldProductDescription, value) Then Return
            m_strfldProductDescription = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldProductDescription")
        End Set
    End Property

    Public Property fldProductFixWeight As Nullable(Of Decimal)
        Get
            Return m_decfldProductFixWeight
        End Get
        Set(value As Nullable(Of Decimal))
            If Object.Equals(m_decfldProductFixWeight, value) Then Return
            m_decfldProductFixWeight = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldProductFixWeight")
        End Set
    End Property

    Public Property fldProductMinWeight As Nullable(Of Decimal)
        Get
            Return m_decfldProductMinWeight
        End Get
        Set(value As Nullable(Of Decimal))
            If Object.Equals(m_decfldProductMinWeight, value) Then Return
            m_decfldProductMinWeight = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldProductMinWeight")
        End Set
    End Property

    Public Property fldProductMaxWeight As Nullable(Of Decimal)
        Get
            Return m_decfldProductMaxWeight
        End Get
        Set(value As Nullable(Of Decimal))
            If Object.Equals(m_decfldProductMaxWeight, value) Then Return
            m_decfldProductMaxWeight = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldProductMaxWeight")
        End Set
    End Property

    Public Property fldProductMSAGrade As Nullable(Of Short)
        Get
            Return m_shtfldProductMSAGrade
        End Get
        Set(value As Nullable(Of Short))
            If Object.Equals(m_shtfldProductMSAGrade, value) Then Return
            m_shtfldProductMSAGrade = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldProductMSAGrade")
        End Set
    End Property

    Public Property fldProductHungStyle As String
        Get
            Return m_strfldProductHungStyle
        End Get
        Set(value As String)
            If Object.Equals(m_strfldProductHungStyle, value) Then Return
            m_strfldProductHungStyle = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldProductHungStyle")
        End Set
    End Property

    Public Property fldMSAGrillGradeID As Long
        Get
            Return m_lngfldMSAGrillGradeID
        End Get
        Set(value As Long)
            If Object.Equals(m_lngfldMSAGrillGradeID, value) Then Return
            m_lngfldMSAGrillGradeID = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldMSAGrillGradeID")
        End Set
    End Property

    Public Property fldMSACornGradeID As Long
        Get
            Return m_lngfldMSACornGradeID
        End Get
        Set(value As Long)
            If Object.Equals(m_lngfldMSACornGradeID, value) Then Return
            m_lngfldMSACornGradeID = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldMSACornGradeID")
        End Set
    End Property

    Public Property fldMSARoastGradeID As Long
        Get
            Return m_lngfldMSARoastGradeID
        End Get
        Set(value As Long)
            If Object.Equals(m_lngfldMSARoastGradeID, value) Then Return
            m_lngfldMSARoastGradeID = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldMSARoastGradeID")
        End Set
    End Property

    Public Property fldMSAStirFryGradeID As Long
        Get
            Return m_lngfldMSAStirFryGradeID
        End Get
        Set(value As Long)
            If Object.Equals(m_lngfldMSAStirFryGradeID, value) Then Return
            m_lngfldMSAStirFryGradeID = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldMSAStirFryGradeID")
        End Set
    End Property

    Public Property fldMSASlowCookGradeID As Long
        Get
            Return m_lngfldMSASlowCookGradeID
        End Get
        Set(value As Long)
            If Object.Equals(m_lngfldMSASlowCookGradeID, value) Then Return
            m_lngfldMSASlowCookGradeID = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldMSASlowCookGradeID")
        End Set
    End Property

    Public Property fldMSAThinSliceGradeID As Long
        Get
            Return m_lngfldMSAThinSliceGradeID
        End Get
        Set(value As Long)
            If Object.Equals(m_lngfldMSAThinSliceGradeID, value) Then Return
            m_lngfldMSAThinSliceGradeID = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldMSAThinSliceGradeID")
        End Set
    End Property

    Public Property fldProductActive As Boolean
        Get
            Return m_blnfldProductActive
        End Get
        Set(value As Boolean)
            If Object.Equals(m_blnfldProductActive, value) Then Return
            m_blnfldProductActive = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldProductActive")
        End Set
    End Property

    Public Property fldProductEnterPieces As Boolean
        Get
            Return m_blnfldProductEnterPieces
        End Get
        Set(value As Boolean)
            If Object.Equals(m_blnfldProductEnterPieces, value) Then Return
            m_blnfldProductEnterPieces = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldProductEnterPieces")
        End Set
    End Property

    Public Property fldProductPrice As Nullable(Of Decimal)
        Get
            Return m_decfldProductPrice
        End Get
        Set(value As Nullable(Of Decimal))
            If Object.Equals(m_decfldProductPrice, value) Then Return
            m_decfldProductPrice = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldProductPrice")
        End Set
    End Property

    Public Property fldProductUseExpiry As Boolean
        Get
            Return m_blnfldProductUseExpiry
        End Get
        Set(value As Boolean)
            If Object.Equals(m_blnfldProductUseExpiry, value) Then Return
            m_blnfldProductUseExpiry = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldProductUseExpiry")
        End Set
    End Property

    Public Property fldProductTareWeight As Nullable(Of Decimal)
        Get
            Return m_decfldProductTareWeight
        End Get
        Set(value As Nullable(Of Decimal))
            If Object.Equals(m_decfldProductTareWeight, value) Then Return
            m_decfldProductTareWeight = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldProductTareWeight")
        End Set
    End Property

    Public Property fldProductTypeID As Nullable(Of Integer)
        Get
            Return m_intfldProductTypeID
        End Get
        Set(value As Nullable(Of Integer))
            If Object.Equals(m_intfldProductTypeID, value) Then Return
            m_intfldProductTypeID = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldProductTypeID")
        End Set
    End Property

    Public Property fldProductTax As Nullable(Of Boolean)
        Get
            Return m_blnfldProductTax
        End Get
        Set(value As Nullable(Of Boolean))
            If Object.Equals(m_blnfldProductTax, value) Then Return
            m_blnfldProductTax = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldProductTax")
        End Set
    End Property

    Public Property fldProductWeightBase As Nullable(Of Boolean)
        Get
            Return m_blnfldProductWeightBase
        End Get
        Set(value As Nullable(Of Boolean))
            If Object.Equals(m_blnfldProductWeightBase, value) Then Return
            m_blnfldProductWeightBase = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldProductWeightBase")
        End Set
    End Property

    Public Property fldSpecieCode As Nullable(Of Short)
        Get
            Return m_shtfldSpecieCode
        End Get
        Set(value As Nullable(Of Short))
            If Object.Equals(m_shtfldSpecieCode, value) Then Return
            m_shtfldSpecieCode = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldSpecieCode")
        End Set
    End Property

    Public Property fldProductPackage As String
        Get
            Return m_strfldProductPackage
        End Get
        Set(value As String)
            If Object.Equals(m_strfldProductPackage, value) Then Return
            m_strfldProductPackage = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldProductPackage")
        End Set
    End Property

    Public Property fldProductGrade As String
        Get
            Return m_strfldProductGrade
        End Get
        Set(value As String)
            If Object.Equals(m_strfldProductGrade, value) Then Return
            m_strfldProductGrade = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldProductGrade")
        End Set
    End Property

    Public Property fldProductAccountingCode As String
        Get
            Return m_strfldProductAccountingCode
        End Get
        Set(value As String)
            If Object.Equals(m_strfldProductAccountingCode, value) Then Return
            m_strfldProductAccountingCode = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldProductAccountingCode")
        End Set
    End Property

    Public Property fldProductMinLevel As Nullable(Of Decimal)
        Get
            Return m_decfldProductMinLevel
        End Get
        Set(value As Nullable(Of Decimal))
            If Object.Equals(m_decfldProductMinLevel, value) Then Return
            m_decfldProductMinLevel = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldProductMinLevel")
        End Set
    End Property

    Public Property fldProductValue As Nullable(Of Decimal)
        Get
            Return m_decfldProductValue
        End Get
        Set(value As Nullable(Of Decimal))
            If Object.Equals(m_decfldProductValue, value) Then Return
            m_decfldProductValue = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldProductValue")
        End Set
    End Property

    Public Property fldProductLevel As Nullable(Of Decimal)
        Get
            Return m_decfldProductLevel
        End Get
        Set(value As Nullable(Of Decimal))
            If Object.Equals(m_decfldProductLevel, value) Then Return
            m_decfldProductLevel = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldProductLevel")
        End Set
    End Property

    Public Property fldProductPieces As Nullable(Of Integer)
        Get
            Return m_intfldProductPieces
        End Get
        Set(value As Nullable(Of Integer))
            If Object.Equals(m_intfldProductPieces, value) Then Return
            m_intfldProductPieces = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldProductPieces")
        End Set
    End Property

    Public Property fldProductMinLevel2 As Nullable(Of Decimal)
        Get
            Return m_decfldProductMinLevel2
        End Get
        Set(value As Nullable(Of Decimal))
            If Object.Equals(m_decfldProductMinLevel2, value) Then Return
            m_decfldProductMinLevel2 = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldProductMinLevel2")
        End Set
    End Property

    Public Property fldProductMaxLevel As Nullable(Of Decimal)
        Get
            Return m_decfldProductMaxLevel
        End Get
        Set(value As Nullable(Of Decimal))
            If Object.Equals(m_decfldProductMaxLevel, value) Then Return
            m_decfldProductMaxLevel = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldProductMaxLevel")
        End Set
    End Property

    Public Property fldProductLevelDays As String
        Get
            Return m_strfldProductLevelDays
        End Get
        Set(value As String)
            If Object.Equals(m_strfldProductLevelDays, value) Then Return
            m_strfldProductLevelDays = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldProductLevelDays")
        End Set
    End Property

    Public Property fldProductLevelDays2 As String
        Get
            Return m_strfldProductLevelDays2
        End Get
        Set(value As String)
            If Object.Equals(m_strfldProductLevelDays2, value) Then Return
            m_strfldProductLevelDays2 = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldProductLevelDays2")
        End Set
    End Property

    Public Property fldProductLastPrint As Nullable(Of Date)
        Get
            Return m_dtfldProductLastPrint
        End Get
        Set(value As Nullable(Of Date))
            If Object.Equals(m_dtfldProductLastPrint, value) Then Return
            m_dtfldProductLastPrint = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldProductLastPrint")
        End Set
    End Property

    Public Property fldProductTriger As Nullable(Of Boolean)
        Get
            Return m_blnfldProductTriger
        End Get
        Set(value As Nullable(Of Boolean))
            If Object.Equals(m_blnfldProductTriger, value) Then Return
            m_blnfldProductTriger = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldProductTriger")
        End Set
    End Property

    Public Property fldProductLastWarning As Nullable(Of Date)
        Get
            Return m_dtfldProductLastWarning
        End Get
        Set(value As Nullable(Of Date))
            If Object.Equals(m_dtfldProductLastWarning, value) Then Return
            m_dtfldProductLastWarning = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldProductLastWarning")
        End Set
    End Property

    Public Property fldProductMaxLevel2 As Nullable(Of Decimal)
        Get
            Return m_decfldProductMaxLevel2
        End Get
        Set(value As Nullable(Of Decimal))
            If Object.Equals(m_decfldProductMaxLevel2, value) Then Return
            m_decfldProductMaxLevel2 = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldProductMaxLevel2")
        End Set
    End Property

    Public Property fldProductLevelWeight As Nullable(Of Decimal)
        Get
            Return m_decfldProductLevelWeight
        End Get
        Set(value As Nullable(Of Decimal))
            If Object.Equals(m_decfldProductLevelWeight, value) Then Return
            m_decfldProductLevelWeight = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldProductLevelWeight")
        End Set
    End Property

    Public Property fldProductCounter As Nullable(Of Boolean)
        Get
            Return m_blnfldProductCounter
        End Get
        Set(value As Nullable(Of Boolean))
            If Object.Equals(m_blnfldProductCounter, value) Then Return
            m_blnfldProductCounter = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldProductCounter")
        End Set
    End Property

    Public Property fldProductShelfSize As Nullable(Of Integer)
        Get
            Return m_intfldProductShelfSize
        End Get
        Set(value As Nullable(Of Integer))
            If Object.Equals(m_intfldProductShelfSize, value) Then Return
            m_intfldProductShelfSize = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldProductShelfSize")
        End Set
    End Property

    Public Property fldProductPicked As Nullable(Of Integer)
        Get
            Return m_intfldProductPicked
        End Get
        Set(value As Nullable(Of Integer))
            If Object.Equals(m_intfldProductPicked, value) Then Return
            m_intfldProductPicked = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldProductPicked")
        End Set
    End Property

    Public Property fldProductLocationID As Nullable(Of Long)
        Get
            Return m_lngfldProductLocationID
        End Get
        Set(value As Nullable(Of Long))
            If Object.Equals(m_lngfldProductLocationID, value) Then Return
            m_lngfldProductLocationID = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldProductLocationID")
        End Set
    End Property

    Public Property fldProductCustCode As String
        Get
            Return m_strfldProductCustCode
        End Get
        Set(value As String)
            If Object.Equals(m_strfldProductCustCode, value) Then Return
            m_strfldProductCustCode = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldProductCustCode")
        End Set
    End Property

    Public Property fldProductNonInventory As Nullable(Of Boolean)
        Get
            Return m_blnfldProductNonInventory
        End Get
        Set(value As Nullable(Of Boolean))
            If Object.Equals(m_blnfldProductNonInventory, value) Then Return
            m_blnfldProductNonInventory = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldProductNonInventory")
        End Set
    End Property

    Public Property fldProductPackets As Nullable(Of Decimal)
        Get
            Return m_decfldProductPackets
        End Get
        Set(value As Nullable(Of Decimal))
            If Object.Equals(m_decfldProductPackets, value) Then Return
            m_decfldProductPackets = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldProductPackets")
        End Set
    End Property

    Public Property fldProductPacked As Nullable(Of Decimal)
        Get
            Return m_decfldProductPacked
        End Get
        Set(value As Nullable(Of Decimal))
            If Object.Equals(m_decfldProductPacked, value) Then Return
            m_decfldProductPacked = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldProductPacked")
        End Set
    End Property

    Public Property fldProductPackedWeight As Nullable(Of Decimal)
        Get
            Return m_decfldProductPackedWeight
        End Get
        Set(value As Nullable(Of Decimal))
            If Object.Equals(m_decfldProductPackedWeight, value) Then Return
            m_decfldProductPackedWeight = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldProductPackedWeight")
        End Set
    End Property

    Public Property fldProductNutritionAllergens As String
        Get
            Return m_strfldProductNutritionAllergens
        End Get
        Set(value As String)
            If Object.Equals(m_strfldProductNutritionAllergens, value) Then Return
            m_strfldProductNutritionAllergens = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldProductNutritionAllergens")
        End Set
    End Property

    Public Property fldProductNutritionIngredients As String
        Get
            Return m_strfldProductNutritionIngredients
        End Get
        Set(value As String)
            If Object.Equals(m_strfldProductNutritionIngredients, value) Then Return
            m_strfldProductNutritionIngredients = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldProductNutritionIngredients")
        End Set
    End Property

    Public Property fldProductNutritionPotassium As Nullable(Of Decimal)
        Get
            Return m_decfldProductNutritionPotassium
        End Get
        Set(value As Nullable(Of Decimal))
            If Object.Equals(m_decfldProductNutritionPotassium, value) Then Return
            m_decfldProductNutritionPotassium = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldProductNutritionPotassium")
        End Set
    End Property

    Public Property fldProductNutritionSodium As Nullable(Of Decimal)
        Get
            Return m_decfldProductNutritionSodium
        End Get
        Set(value As Nullable(Of Decimal))
            If Object.Equals(m_decfldProductNutritionSodium, value) Then Return
            m_decfldProductNutritionSodium = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldProductNutritionSodium")
        End Set
    End Property

    Public Property fldProductNutritionSugars As Nullable(Of Decimal)
        Get
            Return m_decfldProductNutritionSugars
        End Get
        Set(value As Nullable(Of Decimal))
            If Object.Equals(m_decfldProductNutritionSugars, value) Then Return
            m_decfldProductNutritionSugars = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldProductNutritionSugars")
        End Set
    End Property

    Public Property fldProductNutritionCarbTotal As Nullable(Of Decimal)
        Get
            Return m_decfldProductNutritionCarbTotal
        End Get
        Set(value As Nullable(Of Decimal))
            If Object.Equals(m_decfldProductNutritionCarbTotal, value) Then Return
            m_decfldProductNutritionCarbTotal = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldProductNutritionCarbTotal")
        End Set
    End Property

    Public Property fldProductNutritionFat As Nullable(Of Decimal)
        Get
            Return m_decfldProductNutritionFat
        End Get
        Set(value As Nullable(Of Decimal))
            If Object.Equals(m_decfldProductNutritionFat, value) Then Return
            m_decfldProductNutritionFat = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldProductNutritionFat")
        End Set
    End Property

    Public Property fldProductNutritionFatTotal As Nullable(Of Decimal)
        Get
            Return m_decfldProductNutritionFatTotal
        End Get
        Set(value As Nullable(Of Decimal))
            If Object.Equals(m_decfldProductNutritionFatTotal, value) Then Return
            m_decfldProductNutritionFatTotal = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldProductNutritionFatTotal")
        End Set
    End Property

    Public Property fldProductNutritionProtein As Nullable(Of Decimal)
        Get
            Return m_decfldProductNutritionProtein
        End Get
        Set(value As Nullable(Of Decimal))
            If Object.Equals(m_decfldProductNutritionProtein, value) Then Return
            m_decfldProductNutritionProtein = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldProductNutritionProtein")
        End Set
    End Property

    Public Property fldProductNutritionEnergy As Nullable(Of Decimal)
        Get
            Return m_decfldProductNutritionEnergy
        End Get
        Set(value As Nullable(Of Decimal))
            If Object.Equals(m_decfldProductNutritionEnergy, value) Then Return
            m_decfldProductNutritionEnergy = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldProductNutritionEnergy")
        End Set
    End Property

    Public Property fldProductNutritionSize As Nullable(Of Decimal)
        Get
            Return m_decfldProductNutritionSize
        End Get
        Set(value As Nullable(Of Decimal))
            If Object.Equals(m_decfldProductNutritionSize, value) Then Return
            m_decfldProductNutritionSize = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldProductNutritionSize")
        End Set
    End Property

    Public Property fldProductNutritionServes As Nullable(Of Decimal)
        Get
            Return m_decfldProductNutritionServes
        End Get
        Set(value As Nullable(Of Decimal))
            If Object.Equals(m_decfldProductNutritionServes, value) Then Return
            m_decfldProductNutritionServes = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldProductNutritionServes")
        End Set
    End Property

    Public Property fldProductCategoryID As Nullable(Of Long)
        Get
            Return m_lngfldProductCategoryID
        End Get
        Set(value As Nullable(Of Long))
            If Object.Equals(m_lngfldProductCategoryID, value) Then Return
            m_lngfldProductCategoryID = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldProductCategoryID")
        End Set
    End Property

    Public Property fldProductCustom1 As String
        Get
            Return m_strfldProductCustom1
        End Get
        Set(value As String)
            If Object.Equals(m_strfldProductCustom1, value) Then Return
            m_strfldProductCustom1 = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldProductCustom1")
        End Set
    End Property

    Public Property fldProductCustom2 As String
        Get
            Return m_strfldProductCustom2
        End Get
        Set(value As String)
            If Object.Equals(m_strfldProductCustom2, value) Then Return
            m_strfldProductCustom2 = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldProductCustom2")
        End Set
    End Property

    Public Property fldProductCustom3 As String
        Get
            Return m_strfldProductCustom3
        End Get
        Set(value As String)
            If Object.Equals(m_strfldProductCustom3, value) Then Return
            m_strfldProductCustom3 = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldProductCustom3")
        End Set
    End Property

    Public Property fldProductCustomText1 As String
        Get
            Return m_strfldProductCustomText1
        End Get
        Set(value As String)
            If Object.Equals(m_strfldProductCustomText1, value) Then Return
            m_strfldProductCustomText1 = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldProductCustomText1")
        End Set
    End Property

    Public Property fldProductCustomText2 As String
        Get
            Return m_strfldProductCustomText2
        End Get
        Set(value As String)
            If Object.Equals(m_strfldProductCustomText2, value) Then Return
            m_strfldProductCustomText2 = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldProductCustomText2")
        End Set
    End Property

    Public Property fldProductRetailReadyPackage As String
        Get
            Return m_strfldProductRetailReadyPackage
        End Get
        Set(value As String)
            If Object.Equals(m_strfldProductRetailReadyPackage, value) Then Return
            m_strfldProductRetailReadyPackage = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldProductRetailReadyPackage")
        End Set
    End Property

    Public Property fldPriceRetailCost As Nullable(Of Decimal)
        Get
            Return m_decfldPriceRetailCost
        End Get
        Set(value As Nullable(Of Decimal))
            If Object.Equals(m_decfldPriceRetailCost, value) Then Return
            m_decfldPriceRetailCost = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldPriceRetailCost")
        End Set
    End Property

    Public Property fldPriceRetailPrice1 As Nullable(Of Decimal)
        Get
            Return m_decfldPriceRetailPrice1
        End Get
        Set(value As Nullable(Of Decimal))
            If Object.Equals(m_decfldPriceRetailPrice1, value) Then Return
            m_decfldPriceRetailPrice1 = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldPriceRetailPrice1")
        End Set
    End Property

    Public Property fldPriceRetailPrice2 As Nullable(Of Decimal)
        Get
            Return m_decfldPriceRetailPrice2
        End Get
        Set(value As Nullable(Of Decimal))
            If Object.Equals(m_decfldPriceRetailPrice2, value) Then Return
            m_decfldPriceRetailPrice2 = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldPriceRetailPrice2")
        End Set
    End Property

    Public Property fldPriceRetailPrice3 As Nullable(Of Decimal)
        Get
            Return m_decfldPriceRetailPrice3
        End Get
        Set(value As Nullable(Of Decimal))
            If Object.Equals(m_decfldPriceRetailPrice3, value) Then Return
            m_decfldPriceRetailPrice3 = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldPriceRetailPrice3")
        End Set
    End Property

    Public Property fldPriceRetailPrice4 As Nullable(Of Decimal)
        Get
            Return m_decfldPriceRetailPrice4
        End Get
        Set(value As Nullable(Of Decimal))
            If Object.Equals(m_decfldPriceRetailPrice4, value) Then Return
            m_decfldPriceRetailPrice4 = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldPriceRetailPrice4")
        End Set
    End Property

    Public Property fldPriceRetailPrice5 As Nullable(Of Decimal)
        Get
            Return m_decfldPriceRetailPrice5
        End Get
        Set(value As Nullable(Of Decimal))
            If Object.Equals(m_decfldPriceRetailPrice5, value) Then Return
            m_decfldPriceRetailPrice5 = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldPriceRetailPrice5")
        End Set
    End Property

    Public Property fldPriceRetailPrice6 As Nullable(Of Decimal)
        Get
            Return m_decfldPriceRetailPrice6
        End Get
        Set(value As Nullable(Of Decimal))
            If Object.Equals(m_decfldPriceRetailPrice6, value) Then Return
            m_decfldPriceRetailPrice6 = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldPriceRetailPrice6")
        End Set
    End Property

    Public Property fldProductRetailReadyDescription As String
        Get
            Return m_strfldProductRetailReadyDescription
        End Get
        Set(value As String)
            If Object.Equals(m_strfldProductRetailReadyDescription, value) Then Return
            m_strfldProductRetailReadyDescription = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldProductRetailReadyDescription")
        End Set
    End Property

    Public Property fldProductPickedTarget As Nullable(Of Integer)
        Get
            Return m_intfldProductPickedTarget
        End Get
        Set(value As Nullable(Of Integer))
            If Object.Equals(m_intfldProductPickedTarget, value) Then Return
            m_intfldProductPickedTarget = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldProductPickedTarget")
        End Set
    End Property

    Public Property fldProductPickedTargetWeight As Nullable(Of Decimal)
        Get
            Return m_decfldProductPickedTargetWeight
        End Get
        Set(value As Nullable(Of Decimal))
            If Object.Equals(m_decfldProductPickedTargetWeight, value) Then Return
            m_decfldProductPickedTargetWeight = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldProductPickedTargetWeight")
        End Set
    End Property

    Public Property fldProductRetailReadyFixWeight As Nullable(Of Decimal)
        Get
            Return m_decfldProductRetailReadyFixWeight
        End Get
        Set(value As Nullable(Of Decimal))
            If Object.Equals(m_decfldProductRetailReadyFixWeight, value) Then Return
            m_decfldProductRetailReadyFixWeight = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldProductRetailReadyFixWeight")
        End Set
    End Property

    Public Property fldProductPiecesDependent As Nullable(Of Boolean)
        Get
            Return m_blnfldProductPiecesDependent
        End Get
        Set(value As Nullable(Of Boolean))
            If Object.Equals(m_blnfldProductPiecesDependent, value) Then Return
            m_blnfldProductPiecesDependent = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldProductPiecesDependent")
        End Set
    End Property

    Public Property fldPriceRetailPrice7 As Nullable(Of Decimal)
        Get
            Return m_decfldPriceRetailPrice7
        End Get
        Set(value As Nullable(Of Decimal))
            If Object.Equals(m_decfldPriceRetailPrice7, value) Then Return
            m_decfldPriceRetailPrice7 = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldPriceRetailPrice7")
        End Set
    End Property

    Public Property fldPriceRetailPrice8 As Nullable(Of Decimal)
        Get
            Return m_decfldPriceRetailPrice8
        End Get
        Set(value As Nullable(Of Decimal))
            If Object.Equals(m_decfldPriceRetailPrice8, value) Then Return
            m_decfldPriceRetailPrice8 = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldPriceRetailPrice8")
        End Set
    End Property

    Public Property fldPriceRetailPrice9 As Nullable(Of Decimal)
        Get
            Return m_decfldPriceRetailPrice9
        End Get
        Set(value As Nullable(Of Decimal))
            If Object.Equals(m_decfldPriceRetailPrice9, value) Then Return
            m_decfldPriceRetailPrice9 = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldPriceRetailPrice9")
        End Set
    End Property

    Public Property fldPriceRetailPrice10 As Nullable(Of Decimal)
        Get
            Return m_decfldPriceRetailPrice10
        End Get
        Set(value As Nullable(Of Decimal))
            If Object.Equals(m_decfldPriceRetailPrice10, value) Then Return
            m_decfldPriceRetailPrice10 = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldPriceRetailPrice10")
        End Set
    End Property

    Public Property fldProductHideReplenishment As Nullable(Of Boolean)
        Get
            Return m_blnfldProductHideReplenishment
        End Get
        Set(value As Nullable(Of Boolean))
            If Object.Equals(m_blnfldProductHideReplenishment, value) Then Return
            m_blnfldProductHideReplenishment = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldProductHideReplenishment")
        End Set
    End Property

    Public Property fldProductWarningDays As Nullable(Of Integer)
        Get
            Return m_intfldProductWarningDays
        End Get
        Set(value As Nullable(Of Integer))
            If Object.Equals(m_intfldProductWarningDays, value) Then Return
            m_intfldProductWarningDays = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldProductWarningDays")
        End Set
    End Property

    Public Property fldMSAShabuShabuGradeID As Long
        Get
            Return m_lngfldMSAShabuShabuGradeID
        End Get
        Set(value As Long)
            If Object.Equals(m_lngfldMSAShabuShabuGradeID, value) Then Return
            m_lngfldMSAShabuShabuGradeID = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldMSAShabuShabuGradeID")
        End Set
    End Property

    Public Property fldMSAYakinikuGradeID As Long
        Get
            Return m_lngfldMSAYakinikuGradeID
        End Get
        Set(value As Long)
            If Object.Equals(m_lngfldMSAYakinikuGradeID, value) Then Return
            m_lngfldMSAYakinikuGradeID = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldMSAYakinikuGradeID")
        End Set
    End Property

    Public Property fldProductFrozen As Nullable(Of Boolean)
        Get
            Return m_blnfldProductFrozen
        End Get
        Set(value As Nullable(Of Boolean))
            If Object.Equals(m_blnfldProductFrozen, value) Then Return
            m_blnfldProductFrozen = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldProductFrozen")
        End Set
    End Property

    Public Property fldProductExport As Nullable(Of Boolean)
        Get
            Return m_blnfldProductExport
        End Get
        Set(value As Nullable(Of Boolean))
            If Object.Equals(m_blnfldProductExport, value) Then Return
            m_blnfldProductExport = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldProductExport")
        End Set
    End Property

    Public Property fldProductCustom4 As String
        Get
            Return m_strfldProductCustom4
        End Get
        Set(value As String)
            If Object.Equals(m_strfldProductCustom4, value) Then Return
            m_strfldProductCustom4 = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldProductCustom4")
        End Set
    End Property

    Public Property fldProductCustom5 As String
        Get
            Return m_strfldProductCustom5
        End Get
        Set(value As String)
            If Object.Equals(m_strfldProductCustom5, value) Then Return
            m_strfldProductCustom5 = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldProductCustom5")
        End Set
    End Property

    Public Property ProductIsSynch As Nullable(Of Boolean)
        Get
            Return m_blnProductIsSynch
        End Get
        Set(value As Nullable(Of Boolean))
            If Object.Equals(m_blnProductIsSynch, value) Then Return
            m_blnProductIsSynch = value
            m_blnIsDirty = True
            RaisePropertyChanged("ProductIsSynch")
        End Set
    End Property

    Public Property ProductLabel As String
        Get
            Return m_strProductLabel
        End Get
        Set(value As String)
            If Object.Equals(m_strProductLabel, value) Then Return
            m_strProductLabel = value
            m_blnIsDirty = True
            RaisePropertyChanged("ProductLabel")
        End Set
    End Property

    Public Property ProductPrice2 As Nullable(Of Decimal)
        Get
            Return m_decProductPrice2
        End Get
        Set(value As Nullable(Of Decimal))
            If Object.Equals(m_decProductPrice2, value) Then Return
            m_decProductPrice2 = value
            m_blnIsDirty = True
            RaisePropertyChanged("ProductPrice2")
        End Set
    End Property

    Public Property ProductPosForeColor As String
        Get
            Return m_strProductPosForeColor
        End Get
        Set(value As String)
            If Object.Equals(m_strProductPosForeColor, value) Then Return
            m_strProductPosForeColor = value
            m_blnIsDirty = True
            RaisePropertyChanged("ProductPosForeColor")
        End Set
    End Property

    Public Property ProductPosBackColor As String
        Get
            Return m_strProductPosBackColor
        End Get
        Set(value As String)
            If Object.Equals(m_strProductPosBackColor, value) Then Return
            m_strProductPosBackColor = value
            m_blnIsDirty = True
            RaisePropertyChanged("ProductPosBackColor")
        End Set
    End Property

    Public Property ProductPosSortOrder As Nullable(Of Integer)
        Get
            Return m_intProductPosSortOrder
        End Get
        Set(value As Nullable(Of Integer))
            If Object.Equals(m_intProductPosSortOrder, value) Then Return
            m_intProductPosSortOrder = value
            m_blnIsDirty = True
            RaisePropertyChanged("ProductPosSortOrder")
        End Set
    End Property

    Public Property ProductMinPrice As Nullable(Of Decimal)
        Get
            Return m_decProductMinPrice
        End Get
        Set(value As Nullable(Of Decimal))
            If Object.Equals(m_decProductMinPrice, value) Then Return
            m_decProductMinPrice = value
            m_blnIsDirty = True
            RaisePropertyChanged("ProductMinPrice")
        End Set
    End Property
#End Region

#Region "Constructors"

    Public Sub New()
        m_blnIsNew = True
    End Sub

    ''' <summary>
    ''' Reads by position, in the order of EscapedSelectFields.
    ''' </summary>
    Protected Sub New(drReader As SqlDataReader)
        m_strfldProductCode = If(drReader.IsDBNull(0), Nothing, CType(drReader(0), String))
        m_lngfldProductEANBarcode = CType(drReader(1), Long)
        m_strfldProductGeneralStatement = If(drReader.IsDBNull(2), Nothing, CType(drReader(2), String))
        m_strfldProductDescription = If(drReader.IsDBNull(3), Nothing, CType(drReader(3), String))
        m_decfldProductFixWeight = If(drReader.IsDBNull(4), New Nullable(Of Decimal), CType(drReader(4), Decimal))
        m_decfldProductMinWeight = If(drReader.IsDBNull(5), New Nullable(Of Decimal), CType(drReader(5), Decimal))
        m_decfldProductMaxWeight = If(drReader.IsDBNull(6), New Nullable(Of Decimal), CType(drReader(6), Decimal))
        m_shtfldProductMSAGrade = If(drReader.IsDBNull(7), New Nullable(Of Short), CType(drReader(7), Short))
        m_strfldProductHungStyle = If(drReader.IsDBNull(8), Nothing, CType(drReader(8), String))
        m_lngfldMSAGrillGradeID = CType(drReader(9), Long)
        m_lngfldMSACornGradeID = CType(drReader(10), Long)
        m_lngfldMSARoastGradeID = CType(drReader(11), Long)
        m_lngfldMSAStirFryGradeID = CType(drReader(12), Long)
        m_lngfldMSASlowCookGradeID = CType(drReader(13), Long)
        m_lngfldMSAThinSliceGradeID = CType(drReader(14), Long)
        m_blnfldProductActive = CType(drReader(15), Boolean)
        m_blnfldProductEnterPieces = CType(drReader(16), Boolean)
        m_decfldProductPrice = If(drReader.IsDBNull(17), New Nullable(Of Decimal), CType(drReader(17), Decimal))
        m_blnfldProductUseExpiry = CType(drReader(18), Boolean)
        m_decfldProductTareWeight = If(drReader.IsDBNull(19), New Nullable(Of Decimal), CType(drReader(19), Decimal))
        m_intfldProductTypeID = If(drReader.IsDBNull(20), New Nullable(Of Integer), CType(drReader(20), Integer))
        m_blnfldProductTax = If(drReader.IsDBNull(21), New Nullable(Of Boolean), CType(drReader(21), Boolean))
        m_blnfldProductWeightBase = If(drReader.IsDBNull(22), New Nullable(Of Boolean), CType(drReader(22), Boolean))
        m_shtfldSpecieCode = If(drReader.IsDBNull(23), New Nullable(Of Short), CType(drReader(23), Short))
        m_strfldProductPackage = If(drReader.IsDBNull(24), Nothing, CType(drReader(24), String))
        m_strfldProductGrade = If(drReader.IsDBNull(25), Nothing, CType(drReader(25), String))
        m_strfldProductAccountingCode = If(drReader.IsDBNull(26), Nothing, CType(drReader(26), String))
        m_decfldProductMinLevel = If(drReader.IsDBNull(27), New Nullable(Of Decimal), CType(drReader(27), Decimal))
        m_decfldProductValue = If(drReader.IsDBNull(28), New Nullable(Of Decimal), CType(drReader(28), Decimal))
        m_decfldProductLevel = If(drReader.IsDBNull(29), New Nullable(Of Decimal), CType(drReader(29), Decimal))
        m_intfldProductPieces = If(drReader.IsDBNull(30), New Nullable(Of Integer), CType(drReader(30), Integer))
        m_decfldProductMinLevel2 = If(drReader.IsDBNull(31), New Nullable(Of Decimal), CType(drReader(31), Decimal))
        m_decfldProductMaxLevel = If(drReader.IsDBNull(32), New Nullable(Of Decimal), CType(drReader(32), Decimal))
        m_strfldProductLevelDays = If(drReader.IsDBNull(33), Nothing, CType(drReader(33), String))
        m_strfldProductLevelDays2 = If(drReader.IsDBNull(34), Nothing, CType(drReader(34), String))
        m_dtfldProductLastPrint = If(drReader.IsDBNull(35), New Nullable(Of Date), CType(drReader(35), Date))
        m_blnfldProductTriger = If(drReader.IsDBNull(36), New Nullable(Of Boolean), CType(drReader(36), Boolean))
        m_dtfldProductLastWarning = If(drReader.IsDBNull(37), New Nullable(Of Date), CType(drReader(37), Date))
        m_decfldProductMaxLevel2 = If(drReader.IsDBNull(38), New Nullable(Of Decimal), CType(drReader(38), Decimal))
        m_decfldProductLevelWeight = If(drReader.IsDBNull(39), New Nullable(Of Decimal), CType(drReader(39), Decimal))
        m_blnfldProductCounter = If(drReader.IsDBNull(40), New Nullable(Of Boolean), CType(drReader(40), Boolean))
        m_intfldProductShelfSize = If(drReader.IsDBNull(41), New Nullable(Of Integer), CType(drReader(41), Integer))
        m_intfldProductPicked = If(drReader.IsDBNull(42), New Nullable(Of Integer), CType(drReader(42), Integer))
        m_lngfldProductLocationID = If(drReader.IsDBNull(43), New Nullable(Of Long), CType(drReader(43), Long))
        m_strfldProductCustCode = If(drReader.IsDBNull(44), Nothing, CType(drReader(44), String))
        m_blnfldProductNonInventory = If(drReader.IsDBNull(45), New Nullable(Of Boolean), CType(drReader(45), Boolean))
        m_decfldProductPackets = If(drReader.IsDBNull(46), New Nullable(Of Decimal), CType(drReader(46), Decimal))
        m_decfldProductPacked = If(drReader.IsDBNull(47), New Nullable(Of Decimal), CType(drReader(47), Decimal))
        m_decfldProductPackedWeight = If(drReader.IsDBNull(48), New Nullable(Of Decimal), CType(drReader(48), Decimal))
        m_strfldProductNutritionAllergens = If(drReader.IsDBNull(49), Nothing, CType(drReader(49), String))
        m_strfldProductNutritionIngredients = If(drReader.IsDBNull(50), Nothing, CType(drReader(50), String))
        m_decfldProductNutritionPotassium = If(drReader.IsDBNull(51), New Nullable(Of Decimal), CType(drReader(51), Decimal))
        m_decfldProductNutritionSodium = If(drReader.IsDBNull(52), New Nullable(Of Decimal), CType(drReader(52), Decimal))
        m_decfldProductNutritionSugars = If(drReader.IsDBNull(53), New Nullable(Of Decimal), CType(drReader(53), Decimal))
        m_decfldProductNutritionCarbTotal = If(drReader.IsDBNull(54), New Nullable(Of Decimal), CType(drReader(54), Decimal))
        m_decfldProductNutritionFat = If(drReader.IsDBNull(55), New Nullable(Of Decimal), CType(drReader(55), Decimal))
        m_decfldProductNutritionFatTotal = If(drReader.IsDBNull(56), New Nullable(Of Decimal), CType(drReader(56), Decimal))
        m_decfldProductNutritionProtein = If(drReader.IsDBNull(57), New Nullable(Of Decimal), CType(drReader(57), Decimal))
        m_decfldProductNutritionEnergy = If(drReader.IsDBNull(58), New Nullable(Of Decimal), CType(drReader(58), Decimal))
        m_decfldProductNutritionSize = If(drReader.IsDBNull(59), New Nullable(Of Decimal), CType(drReader(59), Decimal))
        m_decfldProductNutritionServes = If(drReader.IsDBNull(60), New Nullable(Of Decimal), CType(drReader(60), Decimal))
        m_lngfldProductCategoryID = If(drReader.IsDBNull(61), New Nullable(Of Long), CType(drReader(61), Long))
        m_strfldProductCustom1 = If(drReader.IsDBNull(62), Nothing, CType(drReader(62), String))
        m_strfldProductCustom2 = If(drReader.IsDBNull(63), Nothing, CType(drReader(63), String))
        m_strfldProductCustom3 = If(drReader.IsDBNull(64), Nothing, CType(drReader(64), String))
        m_strfldProductCustomText1 = If(drReader.IsDBNull(65), Nothing, CType(drReader(65), String))
        m_strfldProductCustomText2 = If(drReader.IsDBNull(66), Nothing, CType(drReader(66), String))
        m_strfldProductRetailReadyPackage = If(drReader.IsDBNull(67), Nothing, CType(drReader(67), String))
        m_decfldPriceRetailCost = If(drReader.IsDBNull(68), New Nullable(Of Decimal), CType(drReader(68), Decimal))
        m_decfldPriceRetailPrice1 = If(drReader.IsDBNull(69), New Nullable(Of Decimal), CType(drReader(69), Decimal))
        m_decfldPriceRetailPrice2 = If(drReader.IsDBNull(70), New Nullable(Of Decimal), CType(drReader(70), Decimal))
        m_decfldPriceRetailPrice3 = If(drReader.IsDBNull(71), New Nullable(Of Decimal), CType(drReader(71), Decimal))
        m_decfldPriceRetailPrice4 = If(drReader.IsDBNull(72), New Nullable(Of Decimal), CType(drReader(72), Decimal))
        m_decfldPriceRetailPrice5 = If(drReader.IsDBNull(73), New Nullable(Of Decimal), CType(drReader(73), Decimal))
        m_decfldPriceRetailPrice6 = If(drReader.IsDBNull(74), New Nullable(Of Decimal), CType(drReader(74), Decimal))
        m_strfldProductRetailReadyDescription = If(drReader.IsDBNull(75), Nothing, CType(drReader(75), String))
        m_intfldProductPickedTarget = If(drReader.IsDBNull(76), New Nullable(Of Integer), CType(drReader(76), Integer))
        m_decfldProductPickedTargetWeight = If(drReader.IsDBNull(77), New Nullable(Of Decimal), CType(drReader(77), Decimal))
        m_decfldProductRetailReadyFixWeight = If(drReader.IsDBNull(78), New Nullable(Of Decimal), CType(drReader(78), Decimal))
        m_blnfldProductPiecesDependent = If(drReader.IsDBNull(79), New Nullable(Of Boolean), CType(drReader(79), Boolean))
        m_decfldPriceRetailPrice7 = If(drReader.IsDBNull(80), New Nullable(Of Decimal), CType(drReader(80), Decimal))
        m_decfldPriceRetailPrice8 = If(drReader.IsDBNull(81), New Nullable(Of Decimal), CType(drReader(81), Decimal))
        m_decfldPriceRetailPrice9 = If(drReader.IsDBNull(82), New Nullable(Of Decimal), CType(drReader(82), Decimal))
        m_decfldPriceRetailPrice10 = If(drReader.IsDBNull(83), New Nullable(Of Decimal), CType(drReader(83), Decimal))
        m_blnfldProductHideReplenishment = If(drReader.IsDBNull(84), New Nullable(Of Boolean), CType(drReader(84), Boolean))
        m_intfldProductWarningDays = If(drReader.IsDBNull(85), New Nullable(Of Integer), CType(drReader(85), Integer))
        m_lngfldMSAShabuShabuGradeID = CType(drReader(86), Long)
        m_lngfldMSAYakinikuGradeID = CType(drReader(87), Long)
        m_blnfldProductFrozen = If(drReader.IsDBNull(88), New Nullable(Of Boolean), CType(drReader(88), Boolean))
        m_blnfldProductExport = If(drReader.IsDBNull(89), New Nullable(Of Boolean), CType(drReader(89), Boolean))
        m_strfldProductCustom4 = If(drReader.IsDBNull(90), Nothing, CType(drReader(90), String))
        m_strfldProductCustom5 = If(drReader.IsDBNull(91), Nothing, CType(drReader(91), String))
        m_blnProductIsSynch = If(drReader.IsDBNull(92), New Nullable(Of Boolean), CType(drReader(92), Boolean))
        m_strProductLabel = If(drReader.IsDBNull(93), Nothing, CType(drReader(93), String))
        m_decProductPrice2 = If(drReader.IsDBNull(94), New Nullable(Of Decimal), CType(drReader(94), Decimal))
        m_strProductPosForeColor = If(drReader.IsDBNull(95), Nothing, CType(drReader(95), String))
        m_strProductPosBackColor = If(drReader.IsDBNull(96), Nothing, CType(drReader(96), String))
        m_intProductPosSortOrder = If(drReader.IsDBNull(97), New Nullable(Of Integer), CType(drReader(97), Integer))
        m_decProductMinPrice = If(drReader.IsDBNull(98), New Nullable(Of Decimal), CType(drReader(98), Decimal))
    End Sub

    ''' <summary>
    ''' A column whose ordinal is -1 is skipped and keeps its default.
    ''' </summary>
    Public Sub New(drReader As SqlDataReader, oOrdinals As Ordinals)
        If oOrdinals.FieldfldProductCode > -1 Then m_strfldProductCode = If(drReader.IsDBNull(oOrdinals.FieldfldProductCode), Nothing, CType(drReader(oOrdinals.FieldfldProductCode), String))
        If oOrdinals.FieldfldProductEANBarcode > -1 Then m_lngfldProductEANBarcode = CType(drReader(oOrdinals.FieldfldProductEANBarcode), Long)
        If oOrdinals.FieldfldProductGeneralStatement > -1 Then m_strfldProductGeneralStatement = If(drReader.IsDBNull(oOrdinals.FieldfldProductGeneralStatement), Nothing, CType(drReader(oOrdinals.FieldfldProductGeneralStatement), String))
        If oOrdinals.FieldfldProductDescription > -1 Then m_strfldProductDescription = If(drReader.IsDBNull(oOrdinals.FieldfldProductDescription), Nothing, CType(drReader(oOrdinals.FieldfldProductDescription), String))
        If oOrdinals.FieldfldProductFixWeight > -1 Then m_decfldProductFixWeight = If(drReader.IsDBNull(oOrdinals.FieldfldProductFixWeight), New Nullable(Of Decimal), CType(drReader(oOrdinals.FieldfldProductFixWeight), Decimal))
        If oOrdinals.FieldfldProductMinWeight > -1 Then m_decfldProductMinWeight = If(drReader.IsDBNull(oOrdinals.FieldfldProductMinWeight), New Nullable(Of Decimal), CType(drReader(oOrdinals.FieldfldProductMinWeight), Decimal))
        If oOrdinals.FieldfldProductMaxWeight > -1 Then m_decfldProductMaxWeight = If(drReader.IsDBNull(oOrdinals.FieldfldProductMaxWeight), New Nullable(Of Decimal), CType(drReader(oOrdinals.FieldfldProductMaxWeight), Decimal))
        If oOrdinals.FieldfldProductMSAGrade > -1 Then m_shtfldProductMSAGrade = If(drReader.IsDBNull(oOrdinals.FieldfldProductMSAGrade), New Nullable(Of Short), CType(drReader(oOrdinals.FieldfldProductMSAGrade), Short))
        If oOrdinals.FieldfldProductHungStyle > -1 Then m_strfldProductHungStyle = If(drReader.IsDBNull(oOrdinals.FieldfldProductHungStyle), Nothing, CType(drReader(oOrdinals.FieldfldProductHungStyle), String))
        If oOrdinals.FieldfldMSAGrillGradeID > -1 Then m_lngfldMSAGrillGradeID = CType(drReader(oOrdinals.FieldfldMSAGrillGradeID), Long)
        If oOrdinals.FieldfldMSACornGradeID > -1 Then m_lngfldMSACornGradeID = CType(drReader(oOrdinals.FieldfldMSACornGradeID), Long)
        If oOrdinals.FieldfldMSARoastGradeID > -1 Then m_lngfldMSARoastGradeID = CType(drReader(oOrdinals.FieldfldMSARoastGradeID), Long)
        If oOrdinals.FieldfldMSAStirFryGradeID > -1 Then m_lngfldMSAStirFryGradeID = CType(drReader(oOrdinals.FieldfldMSAStirFryGradeID), Long)
        If oOrdinals.FieldfldMSASlowCookGradeID > -1 Then m_lngfldMSASlowCookGradeID = CType(drReader(oOrdinals.FieldfldMSASlowCookGradeID), Long)
        If oOrdinals.FieldfldMSAThinSliceGradeID > -1 Then m_lngfldMSAThinSliceGradeID = CType(drReader(oOrdinals.FieldfldMSAThinSliceGradeID), Long)
        If oOrdinals.FieldfldProductActive > -1 Then m_blnfldProductActive = CType(drReader(oOrdinals.FieldfldProductActive), Boolean)
        If oOrdinals.FieldfldProductEnterPieces > -1 Then m_blnfldProductEnterPieces = CType(drReader(oOrdinals.FieldfldProductEnterPieces), Boolean)
        If oOrdinals.FieldfldProductPrice > -1 Then m_decfldProductPrice = If(drReader.IsDBNull(oOrdinals.FieldfldProductPrice), New Nullable(Of Decimal), CType(drReader(oOrdinals.FieldfldProductPrice), Decimal))
        If oOrdinals.FieldfldProductUseExpiry > -1 Then m_blnfldProductUseExpiry = CType(drReader(oOrdinals.FieldfldProductUseExpiry), Boolean)
        If oOrdinals.FieldfldProductTareWeight > -1 Then m_decfldProductTareWeight = If(drReader.IsDBNull(oOrdinals.FieldfldProductTareWeight), New Nullable(Of Decimal), CType(drReader(oOrdinals.FieldfldProductTareWeight), Decimal))
        If oOrdinals.FieldfldProductTypeID > -1 Then m_intfldProductTypeID = If(drReader.IsDBNull(oOrdinals.FieldfldProductTypeID), New Nullable(Of Integer), CType(drReader(oOrdinals.FieldfldProductTypeID), Integer))
        If oOrdinals.FieldfldProductTax > -1 Then m_blnfldProductTax = If(drReader.IsDBNull(oOrdinals.FieldfldProductTax), New Nullable(Of Boolean), CType(drReader(oOrdinals.FieldfldProductTax), Boolean))
        If oOrdinals.FieldfldProductWeightBase > -1 Then m_blnfldProductWeightBase = If(drReader.IsDBNull(oOrdinals.FieldfldProductWeightBase), New Nullable(Of Boolean), CType(drReader(oOrdinals.FieldfldProductWeightBase), Boolean))
        If oOrdinals.FieldfldSpecieCode > -1 Then m_shtfldSpecieCode = If(drReader.IsDBNull(oOrdinals.FieldfldSpecieCode), New Nullable(Of Short), CType(drReader(oOrdinals.FieldfldSpecieCode), Short))
        If oOrdinals.FieldfldProductPackage > -1 Then m_strfldProductPackage = If(drReader.IsDBNull(oOrdinals.FieldfldProductPackage), Nothing, CType(drReader(oOrdinals.FieldfldProductPackage), String))
        If oOrdinals.FieldfldProductGrade > -1 Then m_strfldProductGrade = If(drReader.IsDBNull(oOrdinals.FieldfldProductGrade), Nothing, CType(drReader(oOrdinals.FieldfldProductGrade), String))
        If oOrdinals.FieldfldProductAccountingCode > -1 Then m_strfldProductAccountingCode = If(drReader.IsDBNull(oOrdinals.FieldfldProductAccountingCode), Nothing, CType(drReader(oOrdinals.FieldfldProductAccountingCode), String))
        If oOrdinals.FieldfldProductMinLevel > -1 Then m_decfldProductMinLevel = If(drReader.IsDBNull(oOrdinals.FieldfldProductMinLevel), New Nullable(Of Decimal), CType(drReader(oOrdinals.FieldfldProductMinLevel), Decimal))
        If oOrdinals.FieldfldProductValue > -1 Then m_decfldProductValue = If(drReader.IsDBNull(oOrdinals.FieldfldProductValue), New Nullable(Of Decimal), CType(drReader(oOrdinals.FieldfldProductValue), Decimal))
        If oOrdinals.FieldfldProductLevel > -1 Then m_decfldProductLevel = If(drReader.IsDBNull(oOrdinals.FieldfldProductLevel), New Nullable(Of Decimal), CType(drReader(oOrdinals.FieldfldProductLevel), Decimal))
        If oOrdinals.FieldfldProductPieces > -1 Then m_intfldProductPieces = If(drReader.IsDBNull(oOrdinals.FieldfldProductPieces), New Nullable(Of Integer), CType(drReader(oOrdinals.FieldfldProductPieces), Integer))
        If oOrdinals.FieldfldProductMinLevel2 > -1 Then m_decfldProductMinLevel2 = If(drReader.IsDBNull(oOrdinals.FieldfldProductMinLevel2), New Nullable(Of Decimal), CType(drReader(oOrdinals.FieldfldProductMinLevel2), Decimal))
        If oOrdinals.FieldfldProductMaxLevel > -1 Then m_decfldProductMaxLevel = If(drReader.IsDBNull(oOrdinals.FieldfldProductMaxLevel), New Nullable(Of Decimal), CType(drReader(oOrdinals.FieldfldProductMaxLevel), Decimal))
        If oOrdinals.FieldfldProductLevelDays > -1 Then m_strfldProductLevelDays = If(drReader.IsDBNull(oOrdinals.FieldfldProductLevelDays), Nothing, CType(drReader(oOrdinals.FieldfldProductLevelDays), String))
        If oOrdinals.FieldfldProductLevelDays2 > -1 Then m_strfldProductLevelDays2 = If(drReader.IsDBNull(oOrdinals.FieldfldProductLevelDays2), Nothing, CType(drReader(oOrdinals.FieldfldProductLevelDays2), String))
        If oOrdinals.FieldfldProductLastPrint > -1 Then m_dtfldProductLastPrint = If(drReader.IsDBNull(oOrdinals.FieldfldProductLastPrint), New Nullable(Of Date), CType(drReader(oOrdinals.FieldfldProductLastPrint), Date))
        If oOrdinals.FieldfldProductTriger > -1 Then m_blnfldProductTriger = If(drReader.IsDBNull(oOrdinals.FieldfldProductTriger), New Nullable(Of Boolean), CType(drReader(oOrdinals.FieldfldProductTriger), Boolean))
        If oOrdinals.FieldfldProductLastWarning > -1 Then m_dtfldProductLastWarning = If(drReader.IsDBNull(oOrdinals.FieldfldProductLastWarning), New Nullable(Of Date), CType(drReader(oOrdinals.FieldfldProductLastWarning), Date))
        If oOrdinals.FieldfldProductMaxLevel2 > -1 Then m_decfldProductMaxLevel2 = If(drReader.IsDBNull(oOrdinals.FieldfldProductMaxLevel2), New Nullable(Of Decimal), CType(drReader(oOrdinals.FieldfldProductMaxLevel2), Decimal))
        If oOrdinals.FieldfldProductLevelWeight > -1 Then m_decfldProductLevelWeight = If(drReader.IsDBNull(oOrdinals.FieldfldProductLevelWeight), New Nullable(Of Decimal), CType(drReader(oOrdinals.FieldfldProductLevelWeight), Decimal))
        If oOrdinals.FieldfldProductCounter > -1 Then m_blnfldProductCounter = If(drReader.IsDBNull(oOrdinals.FieldfldProductCounter), New Nullable(Of Boolean), CType(drReader(oOrdinals.FieldfldProductCounter), Boolean))
        If oOrdinals.FieldfldProductShelfSize > -1 Then m_intfldProductShelfSize = If(drReader.IsDBNull(oOrdinals.FieldfldProductShelfSize), New Nullable(Of Integer), CType(drReader(oOrdinals.FieldfldProductShelfSize), Integer))
        If oOrdinals.FieldfldProductPicked > -1 Then m_intfldProductPicked = If(drReader.IsDBNull(oOrdinals.FieldfldProductPicked), New Nullable(Of Integer), CType(drReader(oOrdinals.FieldfldProductPicked), Integer))
        If oOrdinals.FieldfldProductLocationID > -1 Then m_lngfldProductLocationID = If(drReader.IsDBNull(oOrdinals.FieldfldProductLocationID), New Nullable(Of Long), CType(drReader(oOrdinals.FieldfldProductLocationID), Long))
        If oOrdinals.FieldfldProductCustCode > -1 Then m_strfldProductCustCode = If(drReader.IsDBNull(oOrdinals.FieldfldProductCustCode), Nothing, CType(drReader(oOrdinals.FieldfldProductCustCode), String))
        If oOrdinals.FieldfldProductNonInventory > -1 Then m_blnfldProductNonInventory = If(drReader.IsDBNull(oOrdinals.FieldfldProductNonInventory), New Nullable(Of Boolean), CType(drReader(oOrdinals.FieldfldProductNonInventory), Boolean))
        If oOrdinals.FieldfldProductPackets > -1 Then m_decfldProductPackets = If(drReader.IsDBNull(oOrdinals.FieldfldProductPackets), New Nullable(Of Decimal), CType(drReader(oOrdinals.FieldfldProductPackets), Decimal))
        If oOrdinals.FieldfldProductPacked > -1 Then m_decfldProductPacked = If(drReader.IsDBNull(oOrdinals.FieldfldProductPacked), New Nullable(Of Decimal), CType(drReader(oOrdinals.FieldfldProductPacked), Decimal))
        If oOrdinals.FieldfldProductPackedWeight > -1 Then m_decfldProductPackedWeight = If(drReader.IsDBNull(oOrdinals.FieldfldProductPackedWeight), New Nullable(Of Decimal), CType(drReader(oOrdinals.FieldfldProductPackedWeight), Decimal))
        If oOrdinals.FieldfldProductNutritionAllergens > -1 Then m_strfldProductNutritionAllergens = If(drReader.IsDBNull(oOrdinals.FieldfldProductNutritionAllergens), Nothing, CType(drReader(oOrdinals.FieldfldProductNutritionAllergens), String))
        If oOrdinals.FieldfldProductNutritionIngredients > -1 Then m_strfldProductNutritionIngredients = If(drReader.IsDBNull(oOrdinals.FieldfldProductNutritionIngredients), Nothing, CType(drReader(oOrdinals.FieldfldProductNutritionIngredients), String))
        If oOrdinals.FieldfldProductNutritionPotassium > -1 Then m_decfldProductNutritionPotassium = If(drReader.IsDBNull(oOrdinals.FieldfldProductNutritionPotassium), New Nullable(Of Decimal), CType(drReader(oOrdinals.FieldfldProductNutritionPotassium), Decimal))
        If oOrdinals.FieldfldProductNutritionSodium > -1 Then m_decfldProductNutritionSodium = If(drReader.IsDBNull(oOrdinals.FieldfldProductNutritionSodium), New Nullable(Of Decimal), CType(drReader(oOrdinals.FieldfldProductNutritionSodium), Decimal))
        If oOrdinals.FieldfldProductNutritionSugars > -1 Then m_decfldProductNutritionSugars = If(drReader.IsDBNull(oOrdinals.FieldfldProductNutritionSugars), New Nullable(Of Decimal), CType(drReader(oOrdinals.FieldfldProductNutritionSugars), Decimal))
        If oOrdinals.FieldfldProductNutritionCarbTotal > -1 Then m_decfldProductNutritionCarbTotal = If(drReader.IsDBNull(oOrdinals.FieldfldProductNutritionCarbTotal), New Nullable(Of Decimal), CType(drReader(oOrdinals.FieldfldProductNutritionCarbTotal), Decimal))
        If oOrdinals.FieldfldProductNutritionFat > -1 Then m_decfldProductNutritionFat = If(drReader.IsDBNull(oOrdinals.FieldfldProductNutritionFat), New Nullable(Of Decimal), CType(drReader(oOrdinals.FieldfldProductNutritionFat), Decimal))
        If oOrdinals.FieldfldProductNutritionFatTotal > -1 Then m_decfldProductNutritionFatTotal = If(drReader.IsDBNull(oOrdinals.FieldfldProductNutritionFatTotal), New Nullable(Of Decimal), CType(drReader(oOrdinals.FieldfldProductNutritionFatTotal), Decimal))
        If oOrdinals.FieldfldProductNutritionProtein > -1 Then m_decfldProductNutritionProtein = If(drReader.IsDBNull(oOrdinals.FieldfldProductNutritionProtein), New Nullable(Of Decimal), CType(drReader(oOrdinals.FieldfldProductNutritionProtein), Decimal))
        If oOrdinals.FieldfldProductNutritionEnergy > -1 Then m_decfldProductNutritionEnergy = If(drReader.IsDBNull(oOrdinals.FieldfldProductNutritionEnergy), New Nullable(Of Decimal), CType(drReader(oOrdinals.FieldfldProductNutritionEnergy), Decimal))
        If oOrdinals.FieldfldProductNutritionSize > -1 Then m_decfldProductNutritionSize = If(drReader.IsDBNull(oOrdinals.FieldfldProductNutritionSize), New Nullable(Of Decimal), CType(drReader(oOrdinals.FieldfldProductNutritionSize), Decimal))
        If oOrdinals.FieldfldProductNutritionServes > -1 Then m_decfldProductNutritionServes = If(drReader.IsDBNull(oOrdinals.FieldfldProductNutritionServes), New Nullable(Of Decimal), CType(drReader(oOrdinals.FieldfldProductNutritionServes), Decimal))
        If oOrdinals.FieldfldProductCategoryID > -1 Then m_lngfldProductCategoryID = If(drReader.IsDBNull(oOrdinals.FieldfldProductCategoryID), New Nullable(Of Long), CType(drReader(oOrdinals.FieldfldProductCategoryID), Long))
        If oOrdinals.FieldfldProductCustom1 > -1 Then m_strfldProductCustom1 = If(drReader.IsDBNull(oOrdinals.FieldfldProductCustom1), Nothing, CType(drReader(oOrdinals.FieldfldProductCustom1), String))
        If oOrdinals.FieldfldProductCustom2 > -1 Then m_strfldProductCustom2 = If(drReader.IsDBNull(oOrdinals.FieldfldProductCustom2), Nothing, CType(drReader(oOrdinals.FieldfldProductCustom2), String))
        If oOrdinals.FieldfldProductCustom3 > -1 Then m_strfldProductCustom3 = If(drReader.IsDBNull(oOrdinals.FieldfldProductCustom3), Nothing, CType(drReader(oOrdinals.FieldfldProductCustom3), String))
        If oOrdinals.FieldfldProductCustomText1 > -1 Then m_strfldProductCustomText1 = If(drReader.IsDBNull(oOrdinals.FieldfldProductCustomText1), Nothing, CType(drReader(oOrdinals.FieldfldProductCustomText1), String))
        If oOrdinals.FieldfldProductCustomText2 > -1 Then m_strfldProductCustomText2 = If(drReader.IsDBNull(oOrdinals.FieldfldProductCustomText2), Nothing, CType(drReader(oOrdinals.FieldfldProductCustomText2), String))
        If oOrdinals.FieldfldProductRetailReadyPackage > -1 Then m_strfldProductRetailReadyPackage = If(drReader.IsDBNull(oOrdinals.FieldfldProductRetailReadyPackage), Nothing, CType(drReader(oOrdinals.FieldfldProductRetailReadyPackage), String))
        If oOrdinals.FieldfldPriceRetailCost > -1 Then m_decfldPriceRetailCost = If(drReader.IsDBNull(oOrdinals.FieldfldPriceRetailCost), New Nullable(Of Decimal), CType(drReader(oOrdinals.FieldfldPriceRetailCost), Decimal))
        If oOrdinals.FieldfldPriceRetailPrice1 > -1 Then m_decfldPriceRetailPrice1 = If(drReader.IsDBNull(oOrdinals.FieldfldPriceRetailPrice1), New Nullable(Of Decimal), CType(drReader(oOrdinals.FieldfldPriceRetailPrice1), Decimal))
        If oOrdinals.FieldfldPriceRetailPrice2 > -1 Then m_decfldPriceRetailPrice2 = If(drReader.IsDBNull(oOrdinals.FieldfldPriceRetailPrice2), New Nullable(Of Decimal), CType(drReader(oOrdinals.FieldfldPriceRetailPrice2), Decimal))
        If oOrdinals.FieldfldPriceRetailPrice3 > -1 Then m_decfldPriceRetailPrice3 = If(drReader.IsDBNull(oOrdinals.FieldfldPriceRetailPrice3), New Nullable(Of Decimal), CType(drReader(oOrdinals.FieldfldPriceRetailPrice3), Decimal))
        If oOrdinals.FieldfldPriceRetailPrice4 > -1 Then m_decfldPriceRetailPrice4 = If(drReader.IsDBNull(oOrdinals.FieldfldPriceRetailPrice4), New Nullable(Of Decimal), CType(drReader(oOrdinals.FieldfldPriceRetailPrice4), Decimal))
        If oOrdinals.FieldfldPriceRetailPrice5 > -1 Then m_decfldPriceRetailPrice5 = If(drReader.IsDBNull(oOrdinals.FieldfldPriceRetailPrice5), New Nullable(Of Decimal), CType(drReader(oOrdinals.FieldfldPriceRetailPrice5), Decimal))
        If oOrdinals.FieldfldPriceRetailPrice6 > -1 Then m_decfldPriceRetailPrice6 = If(drReader.IsDBNull(oOrdinals.FieldfldPriceRetailPrice6), New Nullable(Of Decimal), CType(drReader(oOrdinals.FieldfldPriceRetailPrice6), Decimal))
        If oOrdinals.FieldfldProductRetailReadyDescription > -1 Then m_strfldProductRetailReadyDescription = If(drReader.IsDBNull(oOrdinals.FieldfldProductRetailReadyDescription), Nothing, CType(drReader(oOrdinals.FieldfldProductRetailReadyDescription), String))
        If oOrdinals.FieldfldProductPickedTarget > -1 Then m_intfldProductPickedTarget = If(drReader.IsDBNull(oOrdinals.FieldfldProductPickedTarget), New Nullable(Of Integer), CType(drReader(oOrdinals.FieldfldProductPickedTarget), Integer))
        If oOrdinals.FieldfldProductPickedTargetWeight > -1 Then m_decfldProductPickedTargetWeight = If(drReader.IsDBNull(oOrdinals.FieldfldProductPickedTargetWeight), New Nullable(Of Decimal), CType(drReader(oOrdinals.FieldfldProductPickedTargetWeight), Decimal))
        If oOrdinals.FieldfldProductRetailReadyFixWeight > -1 Then m_decfldProductRetailReadyFixWeight = If(drReader.IsDBNull(oOrdinals.FieldfldProductRetailReadyFixWeight), New Nullable(Of Decimal), CType(drReader(oOrdinals.FieldfldProductRetailReadyFixWeight), Decimal))
        If oOrdinals.FieldfldProductPiecesDependent > -1 Then m_blnfldProductPiecesDependent = If(drReader.IsDBNull(oOrdinals.FieldfldProductPiecesDependent), New Nullable(Of Boolean), CType(drReader(oOrdinals.FieldfldProductPiecesDependent), Boolean))
        If oOrdinals.FieldfldPriceRetailPrice7 > -1 Then m_decfldPriceRetailPrice7 = If(drReader.IsDBNull(oOrdinals.FieldfldPriceRetailPrice7), New Nullable(Of Decimal), CType(drReader(oOrdinals.FieldfldPriceRetailPrice7), Decimal))
        If oOrdinals.FieldfldPriceRetailPrice8 > -1 Then m_decfldPriceRetailPrice8 = If(drReader.IsDBNull(oOrdinals.FieldfldPriceRetailPrice8), New Nullable(Of Decimal), CType(drReader(oOrdinals.FieldfldPriceRetailPrice8), Decimal))
        If oOrdinals.FieldfldPriceRetailPrice9 > -1 Then m_decfldPriceRetailPrice9 = If(drReader.IsDBNull(oOrdinals.FieldfldPriceRetailPrice9), New Nullable(Of Decimal), CType(drReader(oOrdinals.FieldfldPriceRetailPrice9), Decimal))
        If oOrdinals.FieldfldPriceRetailPrice10 > -1 Then m_decfldPriceRetailPrice10 = If(drReader.IsDBNull(oOrdinals.FieldfldPriceRetailPrice10), New Nullable(Of Decimal), CType(drReader(oOrdinals.FieldfldPriceRetailPrice10), Decimal))
        If oOrdinals.FieldfldProductHideReplenishment > -1 Then m_blnfldProductHideReplenishment = If(drReader.IsDBNull(oOrdinals.FieldfldProductHideReplenishment), New Nullable(Of Boolean), CType(drReader(oOrdinals.FieldfldProductHideReplenishment), Boolean))
        If oOrdinals.FieldfldProductWarningDays > -1 Then m_intfldProductWarningDays = If(drReader.IsDBNull(oOrdinals.FieldfldProductWarningDays), New Nullable(Of Integer), CType(drReader(oOrdinals.FieldfldProductWarningDays), Integer))
        If oOrdinals.FieldfldMSAShabuShabuGradeID > -1 Then m_lngfldMSAShabuShabuGradeID = CType(drReader(oOrdinals.FieldfldMSAShabuShabuGradeID), Long)
        If oOrdinals.FieldfldMSAYakinikuGradeID > -1 Then m_lngfldMSAYakinikuGradeID = CType(drReader(oOrdinals.FieldfldMSAYakinikuGradeID), Long)
        If oOrdinals.FieldfldProductFrozen > -1 Then m_blnfldProductFrozen = If(drReader.IsDBNull(oOrdinals.FieldfldProductFrozen), New Nullable(Of Boolean), CType(drReader(oOrdinals.FieldfldProductFrozen), Boolean))
        If oOrdinals.FieldfldProductExport > -1 Then m_blnfldProductExport = If(drReader.IsDBNull(oOrdinals.FieldfldProductExport), New Nullable(Of Boolean), CType(drReader(oOrdinals.FieldfldProductExport), Boolean))
        If oOrdinals.FieldfldProductCustom4 > -1 Then m_strfldProductCustom4 = If(drReader.IsDBNull(oOrdinals.FieldfldProductCustom4), Nothing, CType(drReader(oOrdinals.FieldfldProductCustom4), String))
        If oOrdinals.FieldfldProductCustom5 > -1 Then m_strfldProductCustom5 = If(drReader.IsDBNull(oOrdinals.FieldfldProductCustom5), Nothing, CType(drReader(oOrdinals.FieldfldProductCustom5), String))
        If oOrdinals.FieldProductIsSynch > -1 Then m_blnProductIsSynch = If(drReader.IsDBNull(oOrdinals.FieldProductIsSynch), New Nullable(Of Boolean), CType(drReader(oOrdinals.FieldProductIsSynch), Boolean))
        If oOrdinals.FieldProductLabel > -1 Then m_strProductLabel = If(drReader.IsDBNull(oOrdinals.FieldProductLabel), Nothing, CType(drReader(oOrdinals.FieldProductLabel), String))
        If oOrdinals.FieldProductPrice2 > -1 Then m_decProductPrice2 = If(drReader.IsDBNull(oOrdinals.FieldProductPrice2), New Nullable(Of Decimal), CType(drReader(oOrdinals.FieldProductPrice2), Decimal))
        If oOrdinals.FieldProductPosForeColor > -1 Then m_strProductPosForeColor = If(drReader.IsDBNull(oOrdinals.FieldProductPosForeColor), Nothing, CType(drReader(oOrdinals.FieldProductPosForeColor), String))
        If oOrdinals.FieldProductPosBackColor > -1 Then m_strProductPosBackColor = If(drReader.IsDBNull(oOrdinals.FieldProductPosBackColor), Nothing, CType(drReader(oOrdinals.FieldProductPosBackColor), String))
        If oOrdinals.FieldProductPosSortOrder > -1 Then m_intProductPosSortOrder = If(drReader.IsDBNull(oOrdinals.FieldProductPosSortOrder), New Nullable(Of Integer), CType(drReader(oOrdinals.FieldProductPosSortOrder), Integer))
        If oOrdinals.FieldProductMinPrice > -1 Then m_decProductMinPrice = If(drReader.IsDBNull(oOrdinals.FieldProductMinPrice), New Nullable(Of Decimal), CType(drReader(oOrdinals.FieldProductMinPrice), Decimal))
    End Sub
#End Region

#Region "Helper Classes"

    Public NotInheritable Class Ordinals
        Public FieldfldProductCode As Integer
        Public FieldfldProductEANBarcode As Integer
        Public FieldfldProductGeneralStatement As Integer
        Public FieldfldProductDescription As Integer
        Public FieldfldProductFixWeight As Integer
        Public FieldfldProductMinWeight As Integer
        Public FieldfldProductMaxWeight As Integer
        Public FieldfldProductMSAGrade As Integer
        Public FieldfldProductHungStyle As Integer
        Public FieldfldMSAGrillGradeID As Integer
        Public FieldfldMSACornGradeID As Integer
        Public FieldfldMSARoastGradeID As Integer
        Public FieldfldMSAStirFryGradeID As Integer
        Public FieldfldMSASlowCookGradeID As Integer
        Public FieldfldMSAThinSliceGradeID As Integer
        Public FieldfldProductActive As Integer
        Public FieldfldProductEnterPieces As Integer
        Public FieldfldProductPrice As Integer
        Public FieldfldProductUseExpiry As Integer
        Public FieldfldProductTareWeight As Integer
        Public FieldfldProductTypeID As Integer
        Public FieldfldProductTax As Integer
        Public FieldfldProductWeightBase As Integer
        Public FieldfldSpecieCode As Integer
        Public FieldfldProductPackage As Integer
        Public FieldfldProductGrade As Integer
        Public FieldfldProductAccountingCode As Integer
        Public FieldfldProductMinLevel As Integer
        Public FieldfldProductValue As Integer
        Public FieldfldProductLevel As Integer
        Public FieldfldProductPieces As Integer
        Public FieldfldProductMinLevel2 As Integer
        Public FieldfldProductMaxLevel As Integer
        Public FieldfldProductLevelDays As Integer
        Public FieldfldProductLevelDays2 As Integer
        Public FieldfldProductLastPrint As Integer
        Public FieldfldProductTriger As Integer
        Public FieldfldProductLastWarning As Integer
        Public FieldfldProductMaxLevel2 As Integer
        Public FieldfldProductLevelWeight As Integer
        Public FieldfldProductCounter As Integer
        Public FieldfldProductShelfSize As Integer
        Public FieldfldProductPicked As Integer
        Public FieldfldProductLocationID As Integer
        Public FieldfldProductCustCode As Integer
        Public FieldfldProductNonInventory As Integer
        Public FieldfldProductPackets As Integer
        Public FieldfldProductPacked As Integer
        Public FieldfldProductPackedWeight As Integer
        Public FieldfldProductNutritionAllergens As Integer
        Public FieldfldProductNutritionIngredients As Integer
        Public FieldfldProductNutritionPotassium As Integer
        Public FieldfldProductNutritionSodium As Integer
        Public FieldfldProductNutritionSugars As Integer
        Public FieldfldProductNutritionCarbTotal As Integer
        Public FieldfldProductNutritionFat As Integer
        Public FieldfldProductNutritionFatTotal As Integer
        Public FieldfldProductNutritionProtein As Integer
        Public FieldfldProductNutritionEnergy As Integer
        Public FieldfldProductNutritionSize As Integer
        Public FieldfldProductNutritionServes As Integer
        Public FieldfldProductCategoryID As Integer
        Public FieldfldProductCustom1 As Integer
        Public FieldfldProductCustom2 As Integer
        Public FieldfldProductCustom3 As Integer
        Public FieldfldProductCustomText1 As Integer
        Public FieldfldProductCustomText2 As Integer
        Public FieldfldProductRetailReadyPackage As Integer
        Public FieldfldPriceRetailCost As Integer
        Public FieldfldPriceRetailPrice1 As Integer
        Public FieldfldPriceRetailPrice2 As Integer
        Public FieldfldPriceRetailPrice3 As Integer
        Public FieldfldPriceRetailPrice4 As Integer
        Public FieldfldPriceRetailPrice5 As Integer
        Public FieldfldPriceRetailPrice6 As Integer
        Public FieldfldProductRetailReadyDescription As Integer
        Public FieldfldProductPickedTarget As Integer
        Public FieldfldProductPickedTargetWeight As Integer
        Public FieldfldProductRetailReadyFixWeight As Integer
        Public FieldfldProductPiecesDependent As Integer
        Public FieldfldPriceRetailPrice7 As Integer
        Public FieldfldPriceRetailPrice8 As Integer
        Public FieldfldPriceRetailPrice9 As Integer
        Public FieldfldPriceRetailPrice10 As Integer
        Public FieldfldProductHideReplenishment As Integer
        Public FieldfldProductWarningDays As Integer
        Public FieldfldMSAShabuShabuGradeID As Integer
        Public FieldfldMSAYakinikuGradeID As Integer
        Public FieldfldProductFrozen As Integer
        Public FieldfldProductExport As Integer
        Public FieldfldProductCustom4 As Integer
        Public FieldfldProductCustom5 As Integer
        Public FieldProductIsSynch As Integer
        Public FieldProductLabel As Integer
        Public FieldProductPrice2 As Integer
        Public FieldProductPosForeColor As Integer
        Public FieldProductPosBackColor As Integer
        Public FieldProductPosSortOrder As Integer
        Public FieldProductMinPrice As Integer

        Public Sub New(drReader As SqlDataReader, Optional strFieldPrefix As String = Nothing)
            Dim lstFields As New List(Of String)
            For intField As Integer = 0 To drReader.FieldCount - 1
                lstFields.Add(drReader.GetName(intField).ToLower())
            Next
            Me.FieldfldProductCode = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldProductCode").ToLower())
            Me.FieldfldProductEANBarcode = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldProductEANBarcode").ToLower())
            Me.FieldfldProductGeneralStatement = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldProductGeneralStatement").ToLower())
            Me.FieldfldProductDescription = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldProductDescription").ToLower())
            Me.FieldfldProductFixWeight = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldProductFixWeight").ToLower())
            Me.FieldfldProductMinWeight = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldProductMinWeight").ToLower())
            Me.FieldfldProductMaxWeight = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldProductMaxWeight").ToLower())
            Me.FieldfldProductMSAGrade = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldProductMSAGrade").ToLower())
            Me.FieldfldProductHungStyle = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldProductHungStyle").ToLower())
            Me.FieldfldMSAGrillGradeID = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldMSAGrillGradeID").ToLower())
            Me.FieldfldMSACornGradeID = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldMSACornGradeID").ToLower())
            Me.FieldfldMSARoastGradeID = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldMSARoastGradeID").ToLower())
            Me.FieldfldMSAStirFryGradeID = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldMSAStirFryGradeID").ToLower())
            Me.FieldfldMSASlowCookGradeID = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldMSASlowCookGradeID").ToLower())
            Me.FieldfldMSAThinSliceGradeID = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldMSAThinSliceGradeID").ToLower())
            Me.FieldfldProductActive = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldProductActive").ToLower())
            Me.FieldfldProductEnterPieces = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldProductEnterPieces").ToLower())
            Me.FieldfldProductPrice = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldProductPrice").ToLower())
            Me.FieldfldProductUseExpiry = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldProductUseExpiry").ToLower())
            Me.FieldfldProductTareWeight = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldProductTareWeight").ToLower())
            Me.FieldfldProductTypeID = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldProductTypeID").ToLower())
            Me.FieldfldProductTax = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldProductTax").ToLower())
            Me.FieldfldProductWeightBase = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldProductWeightBase").ToLower())
            Me.FieldfldSpecieCode = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldSpecieCode").ToLower())
            Me.FieldfldProductPackage = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldProductPackage").ToLower())
            Me.FieldfldProductGrade = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldProductGrade").ToLower())
            Me.FieldfldProductAccountingCode = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldProductAccountingCode").ToLower())
            Me.FieldfldProductMinLevel = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldProductMinLevel").ToLower())
            Me.FieldfldProductValue = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldProductValue").ToLower())
            Me.FieldfldProductLevel = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldProductLevel").ToLower())
            Me.FieldfldProductPieces = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldProductPieces").ToLower())
            Me.FieldfldProductMinLevel2 = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldProductMinLevel2").ToLower())
            Me.FieldfldProductMaxLevel = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldProductMaxLevel").ToLower())
            Me.FieldfldProductLevelDays = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldProductLevelDays").ToLower())
            Me.FieldfldProductLevelDays2 = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldProductLevelDays2").ToLower())
            Me.FieldfldProductLastPrint = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldProductLastPrint").ToLower())
            Me.FieldfldProductTriger = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldProductTriger").ToLower())
            Me.FieldfldProductLastWarning = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldProductLastWarning").ToLower())
            Me.FieldfldProductMaxLevel2 = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldProductMaxLevel2").ToLower())
            Me.FieldfldProductLevelWeight = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldProductLevelWeight").ToLower())
            Me.FieldfldProductCounter = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldProductCounter").ToLower())
            Me.FieldfldProductShelfSize = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldProductShelfSize").ToLower())
            Me.FieldfldProductPicked = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldProductPicked").ToLower())
            Me.FieldfldProductLocationID = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldProductLocationID").ToLower())
            Me.FieldfldProductCustCode = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldProductCustCode").ToLower())
            Me.FieldfldProductNonInventory = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldProductNonInventory").ToLower())
            Me.FieldfldProductPackets = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldProductPackets").ToLower())
            Me.FieldfldProductPacked = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldProductPacked").ToLower())
            Me.FieldfldProductPackedWeight = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldProductPackedWeight").ToLower())
            Me.FieldfldProductNutritionAllergens = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldProductNutritionAllergens").ToLower())
            Me.FieldfldProductNutritionIngredients = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldProductNutritionIngredients").ToLower())
            Me.FieldfldProductNutritionPotassium = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldProductNutritionPotassium").ToLower())
            Me.FieldfldProductNutritionSodium = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldProductNutritionSodium").ToLower())
            Me.FieldfldProductNutritionSugars = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldProductNutritionSugars").ToLower())
            Me.FieldfldProductNutritionCarbTotal = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldProductNutritionCarbTotal").ToLower())
            Me.FieldfldProductNutritionFat = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldProductNutritionFat").ToLower())
            Me.FieldfldProductNutritionFatTotal = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldProductNutritionFatTotal").ToLower())
            Me.FieldfldProductNutritionProtein = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldProductNutritionProtein").ToLower())
            Me.FieldfldProductNutritionEnergy = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldProductNutritionEnergy").ToLower())
            Me.FieldfldProductNutritionSize = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldProductNutritionSize").ToLower())
            Me.FieldfldProductNutritionServes = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldProductNutritionServes").ToLower())
            Me.FieldfldProductCategoryID = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldProductCategoryID").ToLower())
            Me.FieldfldProductCustom1 = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldProductCustom1").ToLower())
            Me.FieldfldProductCustom2 = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldProductCustom2").ToLower())
            Me.FieldfldProductCustom3 = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldProductCustom3").ToLower())
            Me.FieldfldProductCustomText1 = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldProductCustomText1").ToLower())
            Me.FieldfldProductCustomText2 = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldProductCustomText2").ToLower())
            Me.FieldfldProductRetailReadyPackage = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldProductRetailReadyPackage").ToLower())
            Me.FieldfldPriceRetailCost = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldPriceRetailCost").ToLower())
            Me.FieldfldPriceRetailPrice1 = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldPriceRetailPrice1").ToLower())
            Me.FieldfldPriceRetailPrice2 = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldPriceRetailPrice2").ToLower())
            Me.FieldfldPriceRetailPrice3 = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldPriceRetailPrice3").ToLower())
            Me.FieldfldPriceRetailPrice4 = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldPriceRetailPrice4").ToLower())
            Me.FieldfldPriceRetailPrice5 = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldPriceRetailPrice5").ToLower())
            Me.FieldfldPriceRetailPrice6 = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldPriceRetailPrice6").ToLower())
            Me.FieldfldProductRetailReadyDescription = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldProductRetailReadyDescription").ToLower())
            Me.FieldfldProductPickedTarget = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldProductPickedTarget").ToLower())
            Me.FieldfldProductPickedTargetWeight = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldProductPickedTargetWeight").ToLower())
            Me.FieldfldProductRetailReadyFixWeight = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldProductRetailReadyFixWeight").ToLower())
            Me.FieldfldProductPiecesDependent = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldProductPiecesDependent").ToLower())
            Me.FieldfldPriceRetailPrice7 = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldPriceRetailPrice7").ToLower())
            Me.FieldfldPriceRetailPrice8 = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldPriceRetailPrice8").ToLower())
            Me.FieldfldPriceRetailPrice9 = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldPriceRetailPrice9").ToLower())
            Me.FieldfldPriceRetailPrice10 = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldPriceRetailPrice10").ToLower())
            Me.FieldfldProductHideReplenishment = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldProductHideReplenishment").ToLower())
            Me.FieldfldProductWarningDays = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldProductWarningDays").ToLower())
            Me.FieldfldMSAShabuShabuGradeID = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldMSAShabuShabuGradeID").ToLower())
            Me.FieldfldMSAYakinikuGradeID = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldMSAYakinikuGradeID").ToLower())
            Me.FieldfldProductFrozen = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldProductFrozen").ToLower())
            Me.FieldfldProductExport = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldProductExport").ToLower())
            Me.FieldfldProductCustom4 = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldProductCustom4").ToLower())
            Me.FieldfldProductCustom5 = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldProductCustom5").ToLower())
            Me.FieldProductIsSynch = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "ProductIsSynch").ToLower())
            Me.FieldProductLabel = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "ProductLabel").ToLower())
            Me.FieldProductPrice2 = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "ProductPrice2").ToLower())
            Me.FieldProductPosForeColor = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "ProductPosForeColor").ToLower())
            Me.FieldProductPosBackColor = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "ProductPosBackColor").ToLower())
            Me.FieldProductPosSortOrder = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "ProductPosSortOrder").ToLower())
            Me.FieldProductMinPrice = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "ProductMinPrice").ToLower())
        End Sub
    End Class

    Public Structure Changes
        Public Total As Integer
        Public Inserted As Integer
        Public Updated As Integer
        Public Deleted As Integer

        Public Sub New(intInserted As Integer, intUpdated As Integer, intDeleted As Integer)
            Me.Total = intInserted + intUpdated + intDeleted
            Me.Inserted = intInserted
            Me.Updated = intUpdated
            Me.Deleted = intDeleted
        End Sub
    End Structure
#End Region

    Protected Sub RaisePropertyChanged(strPropertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(strPropertyName))
    End Sub

#Region "Set parameters"

    Protected Sub SetParamsInsert(scCommand As SqlCommand)
        scCommand.Parameters(0).Value = If(m_strfldProductCode, DBNull.Value)
        scCommand.Parameters(1).Value = m_lngfldProductEANBarcode
        scCommand.Parameters(2).Value = If(m_strfldProductGeneralStatement, DBNull.Value)
        scCommand.Parameters(3).Value = If(m_strfldProductDescription, DBNull.Value)
        scCommand.Parameters(4).Value = If(m_decfldProductFixWeight.HasValue, CType(m_decfldProductFixWeight.Value, Object), DBNull.Value)
        scCommand.Parameters(5).Value = If(m_decfldProductMinWeight.HasValue, CType(m_decfldProductMinWeight.Value, Object), DBNull.Value)
        scCommand.Parameters(6).Value = If(m_decfldProductMaxWeight.HasValue, CType(m_decfldProductMaxWeight.Value, Object), DBNull.Value)
        scCommand.Parameters(7).Value = If(m_shtfldProductMSAGrade.HasValue, CType(m_shtfldProductMSAGrade.Value, Object), DBNull.Value)
        scCommand.Parameters(8).Value = If(m_strfldProductHungStyle, DBNull.Value)
        scCommand.Parameters(9).Value = m_lngfldMSAGrillGradeID
        scCommand.Parameters(10).Value = m_lngfldMSACornGradeID
        scCommand.Parameters(11).Value = m_lngfldMSARoastGradeID
        scCommand.Parameters(12).Value = m_lngfldMSAStirFryGradeID
        scCommand.Parameters(13).Value = m_lngfldMSASlowCookGradeID
        scCommand.Parameters(14).Value = m_lngfldMSAThinSliceGradeID
        scCommand.Parameters(15).Value = m_blnfldProductActive
        scCommand.Parameters(16).Value = m_blnfldProductEnterPieces
        scCommand.Parameters(17).Value = If(m_decfldProductPrice.HasValue, CType(m_decfldProductPrice.Value, Object), DBNull.Value)
        scCommand.Parameters(18).Value = m_blnfldProductUseExpiry
        scCommand.Parameters(19).Value = If(m_decfldProductTareWeight.HasValue, CType(m_decfldProductTareWeight.Value, Object), DBNull.Value)
        scCommand.Parameters(20).Value = If(m_intfldProductTypeID.HasValue, CType(m_intfldProductTypeID.Value, Object), DBNull.Value)
        scCommand.Parameters(21).Value = If(m_blnfldProductTax.HasValue, CType(m_blnfldProductTax.Value, Object), DBNull.Value)
        scCommand.Parameters(22).Value = If(m_blnfldProductWeightBase.HasValue, CType(m_blnfldProductWeightBase.Value, Object), DBNull.Value)
        scCommand.Parameters(23).Value = If(m_shtfldSpecieCode.HasValue, CType(m_shtfldSpecieCode.Value, Object), DBNull.Value)
        scCommand.Parameters(24).Value = If(m_strfldProductPackage, DBNull.Value)
        scCommand.Parameters(25).Value = If(m_strfldProductGrade, DBNull.Value)
        scCommand.Parameters(26).Value = If(m_strfldProductAccountingCode, DBNull.Value)
        scCommand.Parameters(27).Value = If(m_decfldProductMinLevel.HasValue, CType(m_decfldProductMinLevel.Value, Object), DBNull.Value)
        scCommand.Parameters(28).Value = If(m_decfldProductValue.HasValue, CType(m_decfldProductValue.Value, Object), DBNull.Value)
        scCommand.Parameters(29).Value = If(m_decfldProductLevel.HasValue, CType(m_decfldProductLevel.Value, Object), DBNull.Value)
        scCommand.Parameters(30).Value = If(m_intfldProductPieces.HasValue, CType(m_intfldProductPieces.Value, Object), DBNull.Value)
        scCommand.Parameters(31).Value = If(m_decfldProductMinLevel2.HasValue, CType(m_decfldProductMinLevel2.Value, Object), DBNull.Value)
        scCommand.Parameters(32).Value = If(m_decfldProductMaxLevel.HasValue, CType(m_decfldProductMaxLevel.Value, Object), DBNull.Value)
        scCommand.Parameters(33).Value = If(m_strfldProductLevelDays, DBNull.Value)
        scCommand.Parameters(34).Value = If(m_strfldProductLevelDays2, DBNull.Value)
        scCommand.Parameters(35).Value = If(m_dtfldProductLastPrint.HasValue, CType(m_dtfldProductLastPrint.Value, Object), DBNull.Value)
        scCommand.Parameters(36).Value = If(m_blnfldProductTriger.HasValue, CType(m_blnfldProductTriger.Value, Object), DBNull.Value)
        scCommand.Parameters(37).Value = If(m_dtfldProductLastWarning.HasValue, CType(m_dtfldProductLastWarning.Value, Object), DBNull.Value)
        scCommand.Parameters(38).Value = If(m_decfldProductMaxLevel2.HasValue, CType(m_decfldProductMaxLevel2.Value, Object), DBNull.Value)
        scCommand.Parameters(39).Value = If(m_decfldProductLevelWeight.HasValue, CType(m_decfldProductLevelWeight.Value, Object), DBNull.Value)
        scCommand.Parameters(40).Value = If(m_blnfldProductCounter.HasValue, CType(m_blnfldProductCounter.Value, Object), DBNull.Value)
        scCommand.Parameters(41).Value = If(m_intfldProductShelfSize.HasValue, CType(m_intfldProductShelfSize.Value, Object), DBNull.Value)
        scCommand.Parameters(42).Value = If(m_intfldProductPicked.HasValue, CType(m_intfldProductPicked.Value, Object), DBNull.Value)
        scCommand.Parameters(43).Value = If(m_lngfldProductLocationID.HasValue, CType(m_lngfldProductLocationID.Value, Object), DBNull.Value)
        scCommand.Parameters(44).Value = If(m_strfldProductCustCode, DBNull.Value)
        scCommand.Parameters(45).Value = If(m_blnfldProductNonInventory.HasValue, CType(m_blnfldProductNonInventory.Value, Object), DBNull.Value)
        scCommand.Parameters(46).Value = If(m_decfldProductPackets.HasValue, CType(m_decfldProductPackets.Value, Object), DBNull.Value)
        scCommand.Parameters(47).Value = If(m_decfldProductPacked.HasValue, CType(m_decfldProductPacked.Value, Object), DBNull.Value)
        scCommand.Parameters(48).Value = If(m_decfldProductPackedWeight.HasValue, CType(m_decfldProductPackedWeight.Value, Object), DBNull.Value)
        scCommand.Parameters(49).Value = If(m_strfldProductNutritionAllergens, DBNull.Value)
        scCommand.Parameters(50).Value = If(m_strfldProductNutritionIngredients, DBNull.Value)
        scCommand.Parameters(51).Value = If(m_decfldProductNutritionPotassium.HasValue, CType(m_decfldProductNutritionPotassium.Value, Object), DBNull.Value)
        scCommand.Parameters(52).Value = If(m_decfldProductNutritionSodium.HasValue, CType(m_decfldProductNutritionSodium.Value, Object), DBNull.Value)
        scCommand.Parameters(53).Value = If(m_decfldProductNutritionSugars.HasValue, CType(m_decfldProductNutritionSugars.Value, Object), DBNull.Value)
        scCommand.Parameters(54).Value = If(m_decfldProductNutritionCarbTotal.HasValue, CType(m_decfldProductNutritionCarbTotal.Value, Object), DBNull.Value)
        scCommand.Parameters(55).Value = If(m_decfldProductNutritionFat.HasValue, CType(m_decfldProductNutritionFat.Value, Object), DBNull.Value)
        scCommand.Parameters(56).Value = If(m_decfldProductNutritionFatTotal.HasValue, CType(m_decfldProductNutritionFatTotal.Value, Object), DBNull.Value)
        scCommand.Parameters(57).Value = If(m_decfldProductNutritionProtein.HasValue, CType(m_decfldProductNutritionProtein.Value, Object), DBNull.Value)
        scCommand.Parameters(58).Value = If(m_decfldProductNutritionEnergy.HasValue, CType(m_decfldProductNutritionEnergy.Value, Object), DBNull.Value)
        scCommand.Parameters(59).Value = If(m_decfldProductNutritionSize.HasValue, CType(m_decfldProductNutritionSize.Value, Object), DBNull.Value)
        scCommand.Parameters(60).Value = If(m_decfldProductNutritionServes.HasValue, CType(m_decfldProductNutritionServes.Value, Object), DBNull.Value)
        scCommand.Parameters(61).Value = If(m_lngfldProductCategoryID.HasValue, CType(m_lngfldProductCategoryID.Value, Object), DBNull.Value)
        scCommand.Parameters(62).Value = If(m_strfldProductCustom1, DBNull.Value)
        scCommand.Parameters(63).Value = If(m_strfldProductCustom2, DBNull.Value)
        scCommand.Parameters(64).Value = If(m_strfldProductCustom3, DBNull.Value)
        scCommand.Parameters(65).Value = If(m_strfldProductCustomText1, DBNull.Value)
        scCommand.Parameters(66).Value = If(m_strfldProductCustomText2, DBNull.Value)
        scCommand.Parameters(67).Value = If(m_strfldProductRetailReadyPackage, DBNull.Value)
        scCommand.Parameters(68).Value = If(m_decfldPriceRetailCost.HasValue, CType(m_decfldPriceRetailCost.Value, Object), DBNull.Value)
        scCommand.Parameters(69).Value = If(m_decfldPriceRetailPrice1.HasValue, CType(m_decfldPriceRetailPrice1.Value, Object), DBNull.Value)
        scCommand.Parameters(70).Value = If(m_decfldPriceRetailPrice2.HasValue, CType(m_decfldPriceRetailPrice2.Value, Object), DBNull.Value)
        scCommand.Parameters(71).Value = If(m_decfldPriceRetailPrice3.HasValue, CType(m_decfldPriceRetailPrice3.Value, Object), DBNull.Value)
        scCommand.Parameters(72).Value = If(m_decfldPriceRetailPrice4.HasValue, CType(m_decfldPriceRetailPrice4.Value, Object), DBNull.Value)
        scCommand.Parameters(73).Value = If(m_decfldPriceRetailPrice5.HasValue, CType(m_decfldPriceRetailPrice5.Value, Object), DBNull.Value)
        scCommand.Parameters(74).Value = If(m_decfldPriceRetailPrice6.HasValue, CType(m_decfldPriceRetailPrice6.Value, Object), DBNull.Value)
        scCommand.Parameters(75).Value = If(m_strfldProductRetailReadyDescription, DBNull.Value)
        scCommand.Parameters(76).Value = If(m_intfldProductPickedTarget.HasValue, CType(m_intfldProductPickedTarget.Value, Object), DBNull.Value)
        scCommand.Parameters(77).Value = If(m_decfldProductPickedTargetWeight.HasValue, CType(m_decfldProductPickedTargetWeight.Value, Object), DBNull.Value)
        scCommand.Parameters(78).Value = If(m_decfldProductRetailReadyFixWeight.HasValue, CType(m_decfldProductRetailReadyFixWeight.Value, Object), DBNull.Value)
        scCommand.Parameters(79).Value = If(m_blnfldProductPiecesDependent.HasValue, CType(m_blnfldProductPiecesDependent.Value, Object), DBNull.Value)
        scCommand.Parameters(80).Value = If(m_decfldPriceRetailPrice7.HasValue, CType(m_decfldPriceRetailPrice7.Value, Object), DBNull.Value)
        scCommand.Parameters(81).Value = If(m_decfldPriceRetailPrice8.HasValue, CType(m_decfldPriceRetailPrice8.Value, Object), DBNull.Value)
        scCommand.Parameters(82).Value = If(m_decfldPriceRetailPrice9.HasValue, CType(m_decfldPriceRetailPrice9.Value, Object), DBNull.Value)
        scCommand.Parameters(83).Value = If(m_decfldPriceRetailPrice10.HasValue, CType(m_decfldPriceRetailPrice10.Value, Object), DBNull.Value)
        scCommand.Parameters(84).Value = If(m_blnfldProductHideReplenishment.HasValue, CType(m_blnfldProductHideReplenishment.Value, Object), DBNull.Value)
        scCommand.Parameters(85).Value = If(m_intfldProductWarningDays.HasValue, CType(m_intfldProductWarningDays.Value, Object), DBNull.Value)
        scCommand.Parameters(86).Value = m_lngfldMSAShabuShabuGradeID
        scCommand.Parameters(87).Value = m_lngfldMSAYakinikuGradeID
        scCommand.Parameters(88).Value = If(m_blnfldProductFrozen.HasValue, CType(m_blnfldProductFrozen.Value, Object), DBNull.Value)
        scCommand.Parameters(89).Value = If(m_blnfldProductExport.HasValue, CType(m_blnfldProductExport.Value, Object), DBNull.Value)
        scCommand.Parameters(90).Value = If(m_strfldProductCustom4, DBNull.Value)
        scCommand.Parameters(91).Value = If(m_strfldProductCustom5, DBNull.Value)
        scCommand.Parameters(92).Value = If(m_blnProductIsSynch.HasValue, CType(m_blnProductIsSynch.Value, Object), DBNull.Value)
        scCommand.Parameters(93).Value = If(m_strProductLabel, DBNull.Value)
        scCommand.Parameters(94).Value = If(m_decProductPrice2.HasValue, CType(m_decProductPrice2.Value, Object), DBNull.Value)
        scCommand.Parameters(95).Value = If(m_strProductPosForeColor, DBNull.Value)
        scCommand.Parameters(96).Value = If(m_strProductPosBackColor, DBNull.Value)
        scCommand.Parameters(97).Value = If(m_intProductPosSortOrder.HasValue, CType(m_intProductPosSortOrder.Value, Object), DBNull.Value)
        scCommand.Parameters(98).Value = If(m_decProductMinPrice.HasValue, CType(m_decProductMinPrice.Value, Object), DBNull.Value)
    End Sub

    Protected Sub SetParamsUpdate(scCommand As SqlCommand)
        scCommand.Parameters(0).Value = If(m_strfldProductCode, DBNull.Value)
        scCommand.Parameters(1).Value = m_lngfldProductEANBarcode
        scCommand.Parameters(2).Value = If(m_strfldProductGeneralStatement, DBNull.Value)
        scCommand.Parameters(3).Value = If(m_strfldProductDescription, DBNull.Value)
        scCommand.Parameters(4).Value = If(m_decfldProductFixWeight.HasValue, CType(m_decfldProductFixWeight.Value, Object), DBNull.Value)
        scCommand.Parameters(5).Value = If(m_decfldProductMinWeight.HasValue, CType(m_decfldProductMinWeight.Value, Object), DBNull.Value)
        scCommand.Parameters(6).Value = If(m_decfldProductMaxWeight.HasValue, CType(m_decfldProductMaxWeight.Value, Object), DBNull.Value)
        scCommand.Parameters(7).Value = If(m_shtfldProductMSAGrade.HasValue, CType(m_shtfldProductMSAGrade.Value, Object), DBNull.Value)
        scCommand.Parameters(8).Value = If(m_strfldProductHungStyle, DBNull.Value)
        scCommand.Parameters(9).Value = m_lngfldMSAGrillGradeID
        scCommand.Parameters(10).Value = m_lngfldMSACornGradeID
        scCommand.Parameters(11).Value = m_lngfldMSARoastGradeID
        scCommand.Parameters(12).Value = m_lngfldMSAStirFryGradeID
        scCommand.Parameters(13).Value = m_lngfldMSASlowCookGradeID
        scCommand.Parameters(14).Value = m_lngfldMSAThinSliceGradeID
        scCommand.Parameters(15).Value = m_blnfldProductActive
        scCommand.Parameters(16).Value = m_blnfldProductEnterPieces
        scCommand.Parameters(17).Value = If(m_decfldProductPrice.HasValue, CType(m_decfldProductPrice.Value, Object), DBNull.Value)
        scCommand.Parameters(18).Value = m_blnfldProductUseExpiry
        scCommand.Parameters(19).Value = If(m_decfldProductTareWeight.HasValue, CType(m_decfldProductTareWeight.Value, Object), DBNull.Value)
        scCommand.Parameters(20).Value = If(m_intfldProductTypeID.HasValue, CType(m_intfldProductTypeID.Value, Object), DBNull.Value)
        scCommand.Parameters(21).Value = If(m_blnfldProductTax.HasValue, CType(m_blnfldProductTax.Value, Object), DBNull.Value)
        scCommand.Parameters(22).Value = If(m_blnfldProductWeightBase.HasValue, CType(m_blnfldProductWeightBase.Value, Object), DBNull.Value)
        scCommand.Parameters(23).Value = If(m_shtfldSpecieCode.HasValue, CType(m_shtfldSpecieCode.Value, Object), DBNull.Value)
        scCommand.Parameters(24).Value = If(m_strfldProductPackage, DBNull.Value)
        scCommand.Parameters(25).Value = If(m_strfldProductGrade, DBNull.Value)
        scCommand.Parameters(26).Value = If(m_strfldProductAccountingCode, DBNull.Value)
        scCommand.Parameters(27).Value = If(m_decfldProductMinLevel.HasValue, CType(m_decfldProductMinLevel.Value, Object), DBNull.Value)
        scCommand.Parameters(28).Value = If(m_decfldProductValue.HasValue, CType(m_decfldProductValue.Value, Object), DBNull.Value)
        scCommand.Parameters(29).Value = If(m_decfldProductLevel.HasValue, CType(m_decfldProductLevel.Value, Object), DBNull.Value)
        scCommand.Parameters(30).Value = If(m_intfldProductPieces.HasValue, CType(m_intfldProductPieces.Value, Object), DBNull.Value)
        scCommand.Parameters(31).Value = If(m_decfldProductMinLevel2.HasValue, CType(m_decfldProductMinLevel2.Value, Object), DBNull.Value)
        scCommand.Parameters(32).Value = If(m_decfldProductMaxLevel.HasValue, CType(m_decfldProductMaxLevel.Value, Object), DBNull.Value)
        scCommand.Parameters(33).Value = If(m_strfldProductLevelDays, DBNull.Value)
        scCommand.Parameters(34).Value = If(m_strfldProductLevelDays2, DBNull.Value)
        scCommand.Parameters(35).Value = If(m_dtfldProductLastPrint.HasValue, CType(m_dtfldProductLastPrint.Value, Object), DBNull.Value)
        scCommand.Parameters(36).Value = If(m_blnfldProductTriger.HasValue, CType(m_blnfldProductTriger.Value, Object), DBNull.Value)
        scCommand.Parameters(37).Value = If(m_dtfldProductLastWarning.HasValue, CType(m_dtfldProductLastWarning.Value, Object), DBNull.Value)
        scCommand.Parameters(38).Value = If(m_decfldProductMaxLevel2.HasValue, CType(m_decfldProductMaxLevel2.Value, Object), DBNull.Value)
        scCommand.Parameters(39).Value = If(m_decfldProductLevelWeight.HasValue, CType(m_decfldProductLevelWeight.Value, Object), DBNull.Value)
        scCommand.Parameters(40).Value = If(m_blnfldProductCounter.HasValue, CType(m_blnfldProductCounter.Value, Object), DBNull.Value)
        scCommand.Parameters(41).Value = If(m_intfldProductShelfSize.HasValue, CType(m_intfldProductShelfSize.Value, Object), DBNull.Value)
        scCommand.Parameters(42).Value = If(m_intfldProductPicked.HasValue, CType(m_intfldProductPicked.Value, Object), DBNull.Value)
        scCommand.Parameters(43).Value = If(m_lngfldProductLocationID.HasValue, CType(m_lngfldProductLocationID.Value, Object), DBNull.Value)
        scCommand.Parameters(44).Value = If(m_strfldProductCustCode, DBNull.Value)
        scCommand.Parameters(45).Value = If(m_blnfldProductNonInventory.HasValue, CType(m_blnfldProductNonInventory.Value, Object), DBNull.Value)
        scCommand.Parameters(46).Value = If(m_decfldProductPackets.HasValue, CType(m_decfldProductPackets.Value, Object), DBNull.Value)
        scCommand.Parameters(47).Value = If(m_decfldProductPacked.HasValue, CType(m_decfldProductPacked.Value, Object), DBNull.Value)
        scCommand.Parameters(48).Value = If(m_decfldProductPackedWeight.HasValue, CType(m_decfldProductPackedWeight.Value, Object), DBNull.Value)
        scCommand.Parameters(49).Value = If(m_strfldProductNutritionAllergens, DBNull.Value)
        scCommand.Parameters(50).Value = If(m_strfldProductNutritionIngredients, DBNull.Value)
        scCommand.Parameters(51).Value = If(m_decfldProductNutritionPotassium.HasValue, CType(m_decfldProductNutritionPotassium.Value, Object), DBNull.Value)
        scCommand.Parameters(52).Value = If(m_decfldProductNutritionSodium.HasValue, CType(m_decfldProductNutritionSodium.Value, Object), DBNull.Value)
        scCommand.Parameters(53).Value = If(m_decfldProductNutritionSugars.HasValue, CType(m_decfldProductNutritionSugars.Value, Object), DBNull.Value)
        scCommand.Parameters(54).Value = If(m_decfldProductNutritionCarbTotal.HasValue, CType(m_decfldProductNutritionCarbTotal.Value, Object), DBNull.Value)
        scCommand.Parameters(55).Value = If(m_decfldProductNutritionFat.HasValue, CType(m_decfldProductNutritionFat.Value, Object), DBNull.Value)
        scCommand.Parameters(56).Value = If(m_decfldProductNutritionFatTotal.HasValue, CType(m_decfldProductNutritionFatTotal.Value, Object), DBNull.Value)
        scCommand.Parameters(57).Value = If(m_decfldProductNutritionProtein.HasValue, CType(m_decfldProductNutritionProtein.Value, Object), DBNull.Value)
        scCommand.Parameters(58).Value = If(m_decfldProductNutritionEnergy.HasValue, CType(m_decfldProductNutritionEnergy.Value, Object), DBNull.Value)
        scCommand.Parameters(59).Value = If(m_decfldProductNutritionSize.HasValue, CType(m_decfldProductNutritionSize.Value, Object), DBNull.Value)
        scCommand.Parameters(60).Value = If(m_decfldProductNutritionServes.HasValue, CType(m_decfldProductNutritionServes.Value, Object), DBNull.Value)
        scCommand.Parameters(61).Value = If(m_lngfldProductCategoryID.HasValue, CType(m_lngfldProductCategoryID.Value, Object), DBNull.Value)
        scCommand.Parameters(62).Value = If(m_strfldProductCustom1, DBNull.Value)
        scCommand.Parameters(63).Value = If(m_strfldProductCustom2, DBNull.Value)
        scCommand.Parameters(64).Value = If(m_strfldProductCustom3, DBNull.Value)
        scCommand.Parameters(65).Value = If(m_strfldProductCustomText1, DBNull.Value)
        scCommand.Parameters(66).Value = If(m_strfldProductCustomText2, DBNull.Value)
        scCommand.Parameters(67).Value = If(m_strfldProductRetailReadyPackage, DBNull.Value)
        scCommand.Parameters(68).Value = If(m_decfldPriceRetailCost.HasValue, CType(m_decfldPriceRetailCost.Value, Object), DBNull.Value)
        scCommand.Parameters(69).Value = If(m_decfldPriceRetailPrice1.HasValue, CType(m_decfldPriceRetailPrice1.Value, Object), DBNull.Value)
        scCommand.Parameters(70).Value = If(m_decfldPriceRetailPrice2.HasValue, CType(m_decfldPriceRetailPrice2.Value, Object), DBNull.Value)
        scCommand.Parameters(71).Value = If(m_decfldPriceRetailPrice3.HasValue, CType(m_decfldPriceRetailPrice3.Value, Object), DBNull.Value)
        scCommand.Parameters(72).Value = If(m_decfldPriceRetailPrice4.HasValue, CType(m_decfldPriceRetailPrice4.Value, Object), DBNull.Value)
        scCommand.Parameters(73).Value = If(m_decfldPriceRetailPrice5.HasValue, CType(m_decfldPriceRetailPrice5.Value, Object), DBNull.Value)
        scCommand.Parameters(74).Value = If(m_decfldPriceRetailPrice6.HasValue, CType(m_decfldPriceRetailPrice6.Value, Object), DBNull.Value)
        scCommand.Parameters(75).Value = If(m_strfldProductRetailReadyDescription, DBNull.Value)
        scCommand.Parameters(76).Value = If(m_intfldProductPickedTarget.HasValue, CType(m_intfldProductPickedTarget.Value, Object), DBNull.Value)
        scCommand.Parameters(77).Value = If(m_decfldProductPickedTargetWeight.HasValue, CType(m_decfldProductPickedTargetWeight.Value, Object), DBNull.Value)
        scCommand.Parameters(78).Value = If(m_decfldProductRetailReadyFixWeight.HasValue, CType(m_decfldProductRetailReadyFixWeight.Value, Object), DBNull.Value)
        scCommand.Parameters(79).Value = If(m_blnfldProductPiecesDependent.HasValue, CType(m_blnfldProductPiecesDependent.Value, Object), DBNull.Value)
        scCommand.Parameters(80).Value = If(m_decfldPriceRetailPrice7.HasValue, CType(m_decfldPriceRetailPrice7.Value, Object), DBNull.Value)
        scCommand.Parameters(81).Value = If(m_decfldPriceRetailPrice8.HasValue, CType(m_decfldPriceRetailPrice8.Value, Object), DBNull.Value)
        scCommand.Parameters(82).Value = If(m_decfldPriceRetailPrice9.HasValue, CType(m_decfldPriceRetailPrice9.Value, Object), DBNull.Value)
        scCommand.Parameters(83).Value = If(m_decfldPriceRetailPrice10.HasValue, CType(m_decfldPriceRetailPrice10.Value, Object), DBNull.Value)
        scCommand.Parameters(84).Value = If(m_blnfldProductHideReplenishment.HasValue, CType(m_blnfldProductHideReplenishment.Value, Object), DBNull.Value)
        scCommand.Parameters(85).Value = If(m_intfldProductWarningDays.HasValue, CType(m_intfldProductWarningDays.Value, Object), DBNull.Value)
        scCommand.Parameters(86).Value = m_lngfldMSAShabuShabuGradeID
        scCommand.Parameters(87).Value = m_lngfldMSAYakinikuGradeID
        scCommand.Parameters(88).Value = If(m_blnfldProductFrozen.HasValue, CType(m_blnfldProductFrozen.Value, Object), DBNull.Value)
        scCommand.Parameters(89).Value = If(m_blnfldProductExport.HasValue, CType(m_blnfldProductExport.Value, Object), DBNull.Value)
        scCommand.Parameters(90).Value = If(m_strfldProductCustom4, DBNull.Value)
        scCommand.Parameters(91).Value = If(m_strfldProductCustom5, DBNull.Value)
        scCommand.Parameters(92).Value = If(m_blnProductIsSynch.HasValue, CType(m_blnProductIsSynch.Value, Object), DBNull.Value)
        scCommand.Parameters(93).Value = If(m_strProductLabel, DBNull.Value)
        scCommand.Parameters(94).Value = If(m_decProductPrice2.HasValue, CType(m_decProductPrice2.Value, Object), DBNull.Value)
        scCommand.Parameters(95).Value = If(m_strProductPosForeColor, DBNull.Value)
        scCommand.Parameters(96).Value = If(m_strProductPosBackColor, DBNull.Value)
        scCommand.Parameters(97).Value = If(m_intProductPosSortOrder.HasValue, CType(m_intProductPosSortOrder.Value, Object), DBNull.Value)
        scCommand.Parameters(98).Value = If(m_decProductMinPrice.HasValue, CType(m_decProductMinPrice.Value, Object), DBNull.Value)
    End Sub

    Protected Sub SetRowMerge(drRow As DataRow)
        drRow(0) = If(m_strfldProductCode, DBNull.Value)
        drRow(1) = m_lngfldProductEANBarcode
        drRow(2) = If(m_strfldProductGeneralStatement, DBNull.Value)
        drRow(3) = If(m_strfldProductDescription, DBNull.Value)
        drRow(4) = If(m_decfldProductFixWeight.HasValue, CType(m_decfldProductFixWeight.Value, Object), DBNull.Value)
        drRow(5) = If(m_decfldProductMinWeight.HasValue, CType(m_decfldProductMinWeight.Value, Object), DBNull.Value)
        drRow(6) = If(m_decfldProductMaxWeight.HasValue, CType(m_decfldProductMaxWeight.Value, Object), DBNull.Value)
        drRow(7) = If(m_shtfldProductMSAGrade.HasValue, CType(m_shtfldProductMSAGrade.Value, Object), DBNull.Value)
        drRow(8) = If(m_strfldProductHungStyle, DBNull.Value)
        drRow(9) = m_lngfldMSAGrillGradeID
        drRow(10) = m_lngfldMSACornGradeID
        drRow(11) = m_lngfldMSARoastGradeID
        drRow(12) = m_lngfldMSAStirFryGradeID
        drRow(13) = m_lngfldMSASlowCookGradeID
        drRow(14) = m_lngfldMSAThinSliceGradeID
        drRow(15) = m_blnfldProductActive
        drRow(16) = m_blnfldProductEnterPieces
        drRow(17) = If(m_decfldProductPrice.HasValue, CType(m_decfldProductPrice.Value, Object), DBNull.Value)
        drRow(18) = m_blnfldProductUseExpiry
        drRow(19) = If(m_decfldProductTareWeight.HasValue, CType(m_decfldProductTareWeight.Value, Object), DBNull.Value)
        drRow(20) = If(m_intfldProductTypeID.HasValue, CType(m_intfldProductTypeID.Value, Object), DBNull.Value)
        drRow(21) = If(m_blnfldProductTax.HasValue, CType(m_blnfldProductTax.Value, Object), DBNull.Value)
        drRow(22) = If(m_blnfldProductWeightBase.HasValue, CType(m_blnfldProductWeightBase.Value, Object), DBNull.Value)
        drRow(23) = If(m_shtfldSpecieCode.HasValue, CType(m_shtfldSpecieCode.Value, Object), DBNull.Value)
        drRow(24) = If(m_strfldProductPackage, DBNull.Value)
        drRow(25) = If(m_strfldProductGrade, DBNull.Value)
        drRow(26) = If(m_strfldProductAccountingCode, DBNull.Value)
        drRow(27) = If(m_decfldProductMinLevel.HasValue, CType(m_decfldProductMinLevel.Value, Object), DBNull.Value)
        drRow(28) = If(m_decfldProductValue.HasValue, CType(m_decfldProductValue.Value, Object), DBNull.Value)
        drRow(29) = If(m_decfldProductLevel.HasValue, CType(m_decfldProductLevel.Value, Object), DBNull.Value)
        drRow(30) = If(m_intfldProductPieces.HasValue, CType(m_intfldProductPieces.Value, Object), DBNull.Value)
        drRow(31) = If(m_decfldProductMinLevel2.HasValue, CType(m_decfldProductMinLevel2.Value, Object), DBNull.Value)
        drRow(32) = If(m_decfldProductMaxLevel.HasValue, CType(m_decfldProductMaxLevel.Value, Object), DBNull.Value)
        drRow(33) = If(m_strfldProductLevelDays, DBNull.Value)
        drRow(34) = If(m_strfldProductLevelDays2, DBNull.Value)
        drRow(35) = If(m_dtfldProductLastPrint.HasValue, CType(m_dtfldProductLastPrint.Value, Object), DBNull.Value)
        drRow(36) = If(m_blnfldProductTriger.HasValue, CType(m_blnfldProductTriger.Value, Object), DBNull.Value)
        drRow(37) = If(m_dtfldProductLastWarning.HasValue, CType(m_dtfldProductLastWarning.Value, Object), DBNull.Value)
        drRow(38) = If(m_decfldProductMaxLevel2.HasValue, CType(m_decfldProductMaxLevel2.Value, Object), DBNull.Value)
        drRow(39) = If(m_decfldProductLevelWeight.HasValue, CType(m_decfldProductLevelWeight.Value, Object), DBNull.Value)
        drRow(40) = If(m_blnfldProductCounter.HasValue, CType(m_blnfldProductCounter.Value, Object), DBNull.Value)
        drRow(41) = If(m_intfldProductShelfSize.HasValue, CType(m_intfldProductShelfSize.Value, Object), DBNull.Value)
        drRow(42) = If(m_intfldProductPicked.HasValue, CType(m_intfldProductPicked.Value, Object), DBNull.Value)
        drRow(43) = If(m_lngfldProductLocationID.HasValue, CType(m_lngfldProductLocationID.Value, Object), DBNull.Value)
        drRow(44) = If(m_strfldProductCustCode, DBNull.Value)
        drRow(45) = If(m_blnfldProductNonInventory.HasValue, CType(m_blnfldProductNonInventory.Value, Object), DBNull.Value)
        drRow(46) = If(m_decfldProductPackets.HasValue, CType(m_decfldProductPackets.Value, Object), DBNull.Value)
        drRow(47) = If(m_decfldProductPacked.HasValue, CType(m_decfldProductPacked.Value, Object), DBNull.Value)
        drRow(48) = If(m_decfldProductPackedWeight.HasValue, CType(m_decfldProductPackedWeight.Value, Object), DBNull.Value)
        drRow(49) = If(m_strfldProductNutritionAllergens, DBNull.Value)
        drRow(50) = If(m_strfldProductNutritionIngredients, DBNull.Value)
        drRow(51) = If(m_decfldProductNutritionPotassium.HasValue, CType(m_decfldProductNutritionPotassium.Value, Object), DBNull.Value)
        drRow(52) = If(m_decfldProductNutritionSodium.HasValue, CType(m_decfldProductNutritionSodium.Value, Object), DBNull.Value)
        drRow(53) = If(m_decfldProductNutritionSugars.HasValue, CType(m_decfldProductNutritionSugars.Value, Object), DBNull.Value)
        drRow(54) = If(m_decfldProductNutritionCarbTotal.HasValue, CType(m_decfldProductNutritionCarbTotal.Value, Object), DBNull.Value)
        drRow(55) = If(m_decfldProductNutritionFat.HasValue, CType(m_decfldProductNutritionFat.Value, Object), DBNull.Value)
        drRow(56) = If(m_decfldProductNutritionFatTotal.HasValue, CType(m_decfldProductNutritionFatTotal.Value, Object), DBNull.Value)
        drRow(57) = If(m_decfldProductNutritionProtein.HasValue, CType(m_decfldProductNutritionProtein.Value, Object), DBNull.Value)
        drRow(58) = If(m_decfldProductNutritionEnergy.HasValue, CType(m_decfldProductNutritionEnergy.Value, Object), DBNull.Value)
        drRow(59) = If(m_decfldProductNutritionSize.HasValue, CType(m_decfldProductNutritionSize.Value, Object), DBNull.Value)
        drRow(60) = If(m_decfldProductNutritionServes.HasValue, CType(m_decfldProductNutritionServes.Value, Object), DBNull.Value)
        drRow(61) = If(m_lngfldProductCategoryID.HasValue, CType(m_lngfldProductCategoryID.Value, Object), DBNull.Value)
        drRow(62) = If(m_strfldProductCustom1, DBNull.Value)
        drRow(63) = If(m_strfldProductCustom2, DBNull.Value)
        drRow(64) = If(m_strfldProductCustom3, DBNull.Value)
        drRow(65) = If(m_strfldProductCustomText1, DBNull.Value)
        drRow(66) = If(m_strfldProductCustomText2, DBNull.Value)
        drRow(67) = If(m_strfldProductRetailReadyPackage, DBNull.Value)
        drRow(68) = If(m_decfldPriceRetailCost.HasValue, CType(m_decfldPriceRetailCost.Value, Object), DBNull.Value)
        drRow(69) = If(m_decfldPriceRetailPrice1.HasValue, CType(m_decfldPriceRetailPrice1.Value, Object), DBNull.Value)
        drRow(70) = If(m_decfldPriceRetailPrice2.HasValue, CType(m_decfldPriceRetailPrice2.Value, Object), DBNull.Value)
        drRow(71) = If(m_decfldPriceRetailPrice3.HasValue, CType(m_decfldPriceRetailPrice3.Value, Object), DBNull.Value)
        drRow(72) = If(m_decfldPriceRetailPrice4.HasValue, CType(m_decfldPriceRetailPrice4.Value, Object), DBNull.Value)
        drRow(73) = If(m_decfldPriceRetailPrice5.HasValue, CType(m_decfldPriceRetailPrice5.Value, Object), DBNull.Value)
        drRow(74) = If(m_decfldPriceRetailPrice6.HasValue, CType(m_decfldPriceRetailPrice6.Value, Object), DBNull.Value)
        drRow(75) = If(m_strfldProductRetailReadyDescription, DBNull.Value)
        drRow(76) = If(m_intfldProductPickedTarget.HasValue, CType(m_intfldProductPickedTarget.Value, Object), DBNull.Value)
        drRow(77) = If(m_decfldProductPickedTargetWeight.HasValue, CType(m_decfldProductPickedTargetWeight.Value, Object), DBNull.Value)
        drRow(78) = If(m_decfldProductRetailReadyFixWeight.HasValue, CType(m_decfldProductRetailReadyFixWeight.Value, Object), DBNull.Value)
        drRow(79) = If(m_blnfldProductPiecesDependent.HasValue, CType(m_blnfldProductPiecesDependent.Value, Object), DBNull.Value)
        drRow(80) = If(m_decfldPriceRetailPrice7.HasValue, CType(m_decfldPriceRetailPrice7.Value, Object), DBNull.Value)
        drRow(81) = If(m_decfldPriceRetailPrice8.HasValue, CType(m_decfldPriceRetailPrice8.Value, Object), DBNull.Value)
        drRow(82) = If(m_decfldPriceRetailPrice9.HasValue, CType(m_decfldPriceRetailPrice9.Value, Object), DBNull.Value)
        drRow(83) = If(m_decfldPriceRetailPrice10.HasValue, CType(m_decfldPriceRetailPrice10.Value, Object), DBNull.Value)
        drRow(84) = If(m_blnfldProductHideReplenishment.HasValue, CType(m_blnfldProductHideReplenishment.Value, Object), DBNull.Value)
        drRow(85) = If(m_intfldProductWarningDays.HasValue, CType(m_intfldProductWarningDays.Value, Object), DBNull.Value)
        drRow(86) = m_lngfldMSAShabuShabuGradeID
        drRow(87) = m_lngfldMSAYakinikuGradeID
        drRow(88) = If(m_blnfldProductFrozen.HasValue, CType(m_blnfldProductFrozen.Value, Object), DBNull.Value)
        drRow(89) = If(m_blnfldProductExport.HasValue, CType(m_blnfldProductExport.Value, Object), DBNull.Value)
        drRow(90) = If(m_strfldProductCustom4, DBNull.Value)
        drRow(91) = If(m_strfldProductCustom5, DBNull.Value)
        drRow(92) = If(m_blnProductIsSynch.HasValue, CType(m_blnProductIsSynch.Value, Object), DBNull.Value)
        drRow(93) = If(m_strProductLabel, DBNull.Value)
        drRow(94) = If(m_decProductPrice2.HasValue, CType(m_decProductPrice2.Value, Object), DBNull.Value)
        drRow(95) = If(m_strProductPosForeColor, DBNull.Value)
        drRow(96) = If(m_strProductPosBackColor, DBNull.Value)
        drRow(97) = If(m_intProductPosSortOrder.HasValue, CType(m_intProductPosSortOrder.Value, Object), DBNull.Value)
        drRow(98) = If(m_decProductMinPrice.HasValue, CType(m_decProductMinPrice.Value, Object), DBNull.Value)
        drRow(99) = m_blnIsDirty
    End Sub
#End Region

#Region "Loaders"

    Public Shared Function LoadAll(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As List(Of DbPcsProduct)
        Using scCommand As SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
            Return LoadFromCommandList(scCommand)
        End Using
    End Function

    Public Shared Function LoadByID(strfldProductCode As String, scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As DbPcsProduct
        Using scCommand As SqlCommand = CreateSelect(New String() {"[fldProductCode] = @fldProductCode"}, New SqlParameter() {CreateParam("@fldProductCode", SqlDbType.VarChar, strfldProductCode)}, Nothing, scConnection, stTransaction)
            Return LoadFromCommand(scCommand)
        End Using
    End Function
#End Region

#Region "Savers"

    ''' <summary>
    ''' Inserts a new record, updates a dirty one and sends nothing for a clean one.
    ''' </summary>
    Public Sub Save(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing)
        If m_blnIsNew Then
            Using scCommand As SqlCommand = CreateInsert(scConnection, stTransaction)
                SetParamsInsert(scCommand)
                scCommand.ExecuteNonQuery()
            End Using
        ElseIf m_blnIsDirty Then
            Using scCommand As SqlCommand = CreateUpdate(scConnection, stTransaction)
                SetParamsUpdate(scCommand)
                scCommand.ExecuteNonQuery()
            End Using
        Else
            Return
        End If
        m_blnIsNew = False
        m_blnIsDirty = False
    End Sub

    ''' <summary>
    ''' Only new or dirty records are uploaded; nothing else in the table is touched.
    ''' </summary>
    Public Shared Function Save(lstRecords As List(Of DbPcsProduct), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Changes
        Dim llstRecords As New LinkedList(Of DbPcsProduct)
        For Each oRecord As DbPcsProduct In lstRecords
            If oRecord.m_blnIsNew OrElse oRecord.m_blnIsDirty Then llstRecords.AddLast(oRecord)
        Next
        Return BulkMerge(llstRecords.ToArray(), True, True, False, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Creates #Source, uploads the records, merges them, then drops #Source. Inside a caller's
    ''' transaction the drop is skipped after a failure, which the rollback undoes.
    ''' </summary>
    Protected Shared Function BulkMerge(atRecords As DbPcsProduct(), blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, scConnection As SqlConnection, stTransaction As SqlTransaction) As Changes
        Dim oChanges As Changes
        Dim oException As Exception = Nothing

        CreateMergeSourceTempTable(scConnection, stTransaction)
        Try
            UploadMergeRecordsToTemp(atRecords, scConnection, stTransaction)
            Using scMerge As SqlCommand = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, scConnection, stTransaction)
                oChanges = ProcessMerge(atRecords, scMerge)
            End Using
        Catch oEx As Exception
            oException = oEx
        Finally
            If oException Is Nothing OrElse stTransaction Is Nothing Then DropSourceTempTable(scConnection, stTransaction)
        End Try
        If oException IsNot Nothing Then Throw oException

        For Each oRecord As DbPcsProduct In atRecords
            oRecord.m_blnIsNew = False
            oRecord.m_blnIsDirty = False
        Next
        Return oChanges
    End Function

    Protected Shared Function ProcessMerge(atRecords As DbPcsProduct(), scMerge As SqlCommand) As Changes
        Dim intInserted As Integer
        Dim intUpdated As Integer
        Dim intDeleted As Integer
        Using drChanges As SqlDataReader = scMerge.ExecuteReader()
            Try
                While drChanges.Read()
                    Select Case CStr(drChanges(0)).ToLowerInvariant()
                        Case "insert"
                            intInserted += 1
                        Case "update"
                            intUpdated += 1
                        Case "delete"
                            intDeleted += 1
                    End Select
                End While
            Finally
                drChanges.Close()
            End Try
        End Using
        Return New Changes(intInserted, intUpdated, intDeleted)
    End Function

    Protected Shared Sub UploadMergeRecordsToTemp(atRecords As DbPcsProduct(), scConnection As SqlConnection, stTransaction As SqlTransaction)
        Using dt As DataTable = CreateBulkMergeTable()
            Dim drRow As DataRow
            For Each oRecord As DbPcsProduct In atRecords
                drRow = dt.NewRow()
                oRecord.SetRowMerge(drRow)
                dt.Rows.Add(drRow)
            Next
            Using bc As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                bc.DestinationTableName = "#Source"
                ' Mapped by name: [__RecordIndex__] has no source column and numbers the rows from 0.
                For Each oColumn As DataColumn In dt.Columns
                    bc.ColumnMappings.Add(New SqlBulkCopyColumnMapping(oColumn.ColumnName, oColumn.ColumnName))
                Next
                bc.WriteToServer(dt)
            End Using
        End Using
    End Sub

    Protected Shared Sub CreateMergeSourceTempTable(scConnection As SqlConnection, stTransaction As SqlTransaction)
        Const strSQL As String = "CREATE TABLE [#Source] ([fldProductCode] VARCHAR(MAX), [fldProductEANBarcode] BIGINT, [fldProductGeneralStatement] VARCHAR(MAX), [fldProductDescription] VARCHAR(MAX), [fldProductFixWeight] MONEY, [fldProductMinWeight] MONEY, [fldProductMaxWeight] MONEY, [fldProductMSAGrade] SMALLINT, [fldProductHungStyle] VARCHAR(MAX), [fldMSAGrillGradeID] BIGINT, [fldMSACornGradeID] BIGINT, [fldMSARoastGradeID] BIGINT, [fldMSAStirFryGradeID] BIGINT, [fldMSASlowCookGradeID] BIGINT, [fldMSAThinSliceGradeID] BIGINT, [fldProductActive] BIT, [fldProductEnterPieces] BIT, [fldProductPrice] MONEY, [fldProductUseExpiry] BIT, [fldProductTareWeight] MONEY, [fldProductTypeID] INT, [fldProductTax] BIT, [fldProductWeightBase] BIT, [fldSpecieCode] SMALLINT, [fldProductPackage] VARCHAR(MAX), [fldProductGrade] VARCHAR(MAX), [fldProductAccountingCode] VARCHAR(MAX), [fldProductMinLevel] MONEY, [fldProductValue] MONEY, [fldProductLevel] MONEY, [fldProductPieces] INT, [fldProductMinLevel2] MONEY, [fldProductMaxLevel] MONEY, [fldProductLevelDays] VARCHAR(MAX), [fldProductLevelDays2] VARCHAR(MAX), [fldProductLastPrint] DATETIME, [fldProductTriger] BIT, [fldProductLastWarning] DATETIME, [fldProductMaxLevel2] MONEY, [fldProductLevelWeight] MONEY, [fldProductCounter] BIT, [fldProductShelfSize] INT, [fldProductPicked] INT, [fldProductLocationID] BIGINT, [fldProductCustCode] VARCHAR(MAX), [fldProductNonInventory] BIT, [fldProductPackets] MONEY, [fldProductPacked] MONEY, [fldProductPackedWeight] MONEY, [fldProductNutritionAllergens] VARCHAR(MAX), [fldProductNutritionIngredients] VARCHAR(MAX), [fldProductNutritionPotassium] MONEY, [fldProductNutritionSodium] MONEY, [fldProductNutritionSugars] MONEY, [fldProductNutritionCarbTotal] MONEY, [fldProductNutritionFat] MONEY, [fldProductNutritionFatTotal] MONEY, [fldProductNutritionProtein] MONEY, [fldProductNutritionEnergy] MONEY, [fldProductNutritionSize] MONEY, [fldProductNutritionServes] MONEY, [fldProductCategoryID] BIGINT, [fldProductCustom1] VARCHAR(MAX), [fldProductCustom2] VARCHAR(MAX), [fldProductCustom3] VARCHAR(MAX), [fldProductCustomText1] VARCHAR(MAX), [fldProductCustomText2] VARCHAR(MAX), [fldProductRetailReadyPackage] VARCHAR(MAX), [fldPriceRetailCost] MONEY, [fldPriceRetailPrice1] MONEY, [fldPriceRetailPrice2] MONEY, [fldPriceRetailPrice3] MONEY, [fldPriceRetailPrice4] MONEY, [fldPriceRetailPrice5] MONEY, [fldPriceRetailPrice6] MONEY, [fldProductRetailReadyDescription] VARCHAR(MAX), [fldProductPickedTarget] INT, [fldProductPickedTargetWeight] MONEY, [fldProductRetailReadyFixWeight] MONEY, [fldProductPiecesDependent] BIT, [fldPriceRetailPrice7] MONEY, [fldPriceRetailPrice8] MONEY, [fldPriceRetailPrice9] MONEY, [fldPriceRetailPrice10] MONEY, [fldProductHideReplenishment] BIT, [fldProductWarningDays] INT, [fldMSAShabuShabuGradeID] BIGINT, [fldMSAYakinikuGradeID] BIGINT, [fldProductFrozen] BIT, [fldProductExport] BIT, [fldProductCustom4] VARCHAR(MAX), [fldProductCustom5] VARCHAR(MAX), [ProductIsSynch] BIT, [ProductLabel] NVARCHAR(MAX), [ProductPrice2] DECIMAL(29, 9), [ProductPosForeColor] NVARCHAR(MAX), [ProductPosBackColor] NVARCHAR(MAX), [ProductPosSortOrder] INT, [ProductMinPrice] DECIMAL(29, 9), [__RecordIndex__] BIGINT IDENTITY(0, 1), [__MODIFIED__] BIT NOT NULL)"
        Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            scCommand.ExecuteNonQuery()
        End Using
    End Sub

    Protected Shared Sub DropSourceTempTable(scConnection As SqlConnection, stTransaction As SqlTransaction)
        Using scCommand As New SqlCommand("DROP TABLE [#Source]", scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            scCommand.ExecuteNonQuery()
        End Using
    End Sub

    Protected Shared Function CreateBulkMergeTable() As DataTable
        Dim dt As New DataTable("Product")
        dt.Columns.Add("fldProductCode", GetType(String))
        dt.Columns.Add("fldProductEANBarcode", GetType(Long))
        dt.Columns.Add("fldProductGeneralStatement", GetType(String))
        dt.Columns.Add("fldProductDescription", GetType(String))
        dt.Columns.Add("fldProductFixWeight", GetType(Decimal))
        dt.Columns.Add("fldProductMinWeight", GetType(Decimal))
        dt.Columns.Add("fldProductMaxWeight", GetType(Decimal))
        dt.Columns.Add("fldProductMSAGrade", GetType(Short))
        dt.Columns.Add("fldProductHungStyle", GetType(String))
        dt.Columns.Add("fldMSAGrillGradeID", GetType(Long))
        dt.Columns.Add("fldMSACornGradeID", GetType(Long))
        dt.Columns.Add("fldMSARoastGradeID", GetType(Long))
        dt.Columns.Add("fldMSAStirFryGradeID", GetType(Long))
        dt.Columns.Add("fldMSASlowCookGradeID", GetType(Long))
        dt.Columns.Add("fldMSAThinSliceGradeID", GetType(Long))
        dt.Columns.Add("fldProductActive", GetType(Boolean))
        dt.Columns.Add("fldProductEnterPieces", GetType(Boolean))
        dt.Columns.Add("fldProductPrice", GetType(Decimal))
        dt.Columns.Add("fldProductUseExpiry", GetType(Boolean))
        dt.Columns.Add("fldProductTareWeight", GetType(Decimal))
        dt.Columns.Add("fldProductTypeID", GetType(Integer))
        dt.Columns.Add("fldProductTax", GetType(Boolean))
        dt.Columns.Add("fldProductWeightBase", GetType(Boolean))
        dt.Columns.Add("fldSpecieCode", GetType(Short))
        dt.Columns.Add("fldProductPackage", GetType(String))
        dt.Columns.Add("fldProductGrade", GetType(String))
        dt.Columns.Add("fldProductAccountingCode", GetType(String))
        dt.Columns.Add("fldProductMinLevel", GetType(Decimal))
        dt.Columns.Add("fldProductValue", GetType(Decimal))
        dt.Columns.Add("fldProductLevel", GetType(Decimal))
        dt.Columns.Add("fldProductPieces", GetType(Integer))
        dt.Columns.Add("fldProductMinLevel2", GetType(Decimal))
        dt.Columns.Add("fldProductMaxLevel", GetType(Decimal))
        dt.Columns.Add("fldProductLevelDays", GetType(String))
        dt.Columns.Add("fldProductLevelDays2", GetType(String))
        dt.Columns.Add("fldProductLastPrint", GetType(Date))
        dt.Columns.Add("fldProductTriger", GetType(Boolean))
        dt.Columns.Add("fldProductLastWarning", GetType(Date))
        dt.Columns.Add("fldProductMaxLevel2", GetType(Decimal))
        dt.Columns.Add("fldProductLevelWeight", GetType(Decimal))
        dt.Columns.Add("fldProductCounter", GetType(Boolean))
        dt.Columns.Add("fldProductShelfSize", GetType(Integer))
        dt.Columns.Add("fldProductPicked", GetType(Integer))
        dt.Columns.Add("fldProductLocationID", GetType(Long))
        dt.Columns.Add("fldProductCustCode", GetType(String))
        dt.Columns.Add("fldProductNonInventory", GetType(Boolean))
        dt.Columns.Add("fldProductPackets", GetType(Decimal))
        dt.Columns.Add("fldProductPacked", GetType(Decimal))
        dt.Columns.Add("fldProductPackedWeight", GetType(Decimal))
        dt.Columns.Add("fldProductNutritionAllergens", GetType(String))
        dt.Columns.Add("fldProductNutritionIngredients", GetType(String))
        dt.Columns.Add("fldProductNutritionPotassium", GetType(Decimal))
        dt.Columns.Add("fldProductNutritionSodium", GetType(Decimal))
        dt.Columns.Add("fldProductNutritionSugars", GetType(Decimal))
        dt.Columns.Add("fldProductNutritionCarbTotal", GetType(Decimal))
        dt.Columns.Add("fldProductNutritionFat", GetType(Decimal))
        dt.Columns.Add("fldProductNutritionFatTotal", GetType(Decimal))
        dt.Columns.Add("fldProductNutritionProtein", GetType(Decimal))
        dt.Columns.Add("fldProductNutritionEnergy", GetType(Decimal))
        dt.Columns.Add("fldProductNutritionSize", GetType(Decimal))
        dt.Columns.Add("fldProductNutritionServes", GetType(Decimal))
        dt.Columns.Add("fldProductCategoryID", GetType(Long))
        dt.Columns.Add("fldProductCustom1", GetType(String))
        dt.Columns.Add("fldProductCustom2", GetType(String))
        dt.Columns.Add("fldProductCustom3", GetType(String))
        dt.Columns.Add("fldProductCustomText1", GetType(String))
        dt.Columns.Add("fldProductCustomText2", GetType(String))
        dt.Columns.Add("fldProductRetailReadyPackage", GetType(String))
        dt.Columns.Add("fldPriceRetailCost", GetType(Decimal))
        dt.Columns.Add("fldPriceRetailPrice1", GetType(Decimal))
        dt.Columns.Add("fldPriceRetailPrice2", GetType(Decimal))
        dt.Columns.Add("fldPriceRetailPrice3", GetType(Decimal))
        dt.Columns.Add("fldPriceRetailPrice4", GetType(Decimal))
        dt.Columns.Add("fldPriceRetailPrice5", GetType(Decimal))
        dt.Columns.Add("fldPriceRetailPrice6", GetType(Decimal))
        dt.Columns.Add("fldProductRetailReadyDescription", GetType(String))
        dt.Columns.Add("fldProductPickedTarget", GetType(Integer))
        dt.Columns.Add("fldProductPickedTargetWeight", GetType(Decimal))
        dt.Columns.Add("fldProductRetailReadyFixWeight", GetType(Decimal))
        dt.Columns.Add("fldProductPiecesDependent", GetType(Boolean))
        dt.Columns.Add("fldPriceRetailPrice7", GetType(Decimal))
        dt.Columns.Add("fldPriceRetailPrice8", GetType(Decimal))
        dt.Columns.Add("fldPriceRetailPrice9", GetType(Decimal))
        dt.Columns.Add("fldPriceRetailPrice10", GetType(Decimal))
        dt.Columns.Add("fldProductHideReplenishment", GetType(Boolean))
        dt.Columns.Add("fldProductWarningDays", GetType(Integer))
        dt.Columns.Add("fldMSAShabuShabuGradeID", GetType(Long))
        dt.Columns.Add("fldMSAYakinikuGradeID", GetType(Long))
        dt.Columns.Add("fldProductFrozen", GetType(Boolean))
        dt.Columns.Add("fldProductExport", GetType(Boolean))
        dt.Columns.Add("fldProductCustom4", GetType(String))
        dt.Columns.Add("fldProductCustom5", GetType(String))
        dt.Columns.Add("ProductIsSynch", GetType(Boolean))
        dt.Columns.Add("ProductLabel", GetType(String))
        dt.Columns.Add("ProductPrice2", GetType(Decimal))
        dt.Columns.Add("ProductPosForeColor", GetType(String))
        dt.Columns.Add("ProductPosBackColor", GetType(String))
        dt.Columns.Add("ProductPosSortOrder", GetType(Integer))
        dt.Columns.Add("ProductMinPrice", GetType(Decimal))
        dt.Columns.Add(BULK_MERGE_MODIFIED_FLAG_FIELD, GetType(Boolean))
        Return dt
    End Function
#End Region

#Region "Data access helper functions"

    Protected Shared Function LoadFromCommand(scCommand As SqlCommand) As DbPcsProduct
        Dim oRecord As DbPcsProduct = Nothing
        Using drReader As SqlDataReader = scCommand.ExecuteReader()
            Try
                If drReader.Read() Then oRecord = New DbPcsProduct(drReader)
            Finally
                drReader.Close()
            End Try
        End Using
        Return oRecord
    End Function

    Protected Shared Function LoadFromCommandList(scCommand As SqlCommand) As List(Of DbPcsProduct)
        Dim lstRecords As New List(Of DbPcsProduct)
        Using drReader As SqlDataReader = scCommand.ExecuteReader()
            Try
                While drReader.Read()
                    lstRecords.Add(New DbPcsProduct(drReader))
                End While
            Finally
                drReader.Close()
            End Try
        End Using
        Return lstRecords
    End Function

    Protected Shared Function CreateParam(strName As String, sdtType As SqlDbType, objValue As Object) As SqlParameter
        Return New SqlParameter(strName, sdtType) With {.Value = objValue}
    End Function

    ''' <summary>
    ''' Conditions are ANDed, each in brackets; values go in through aspParams. A negative limit
    ''' means no TOP clause.
    ''' </summary>
    Protected Shared Function CreateSelect(astrWhere As String(), aspParams As SqlParameter(), astrSort As String(), scConnection As SqlConnection, stTransaction As SqlTransaction, Optional intLimit As Integer = -1) As SqlCommand
        Dim strSQL As String = If(intLimit < 0, "SELECT ", "SELECT TOP (" & intLimit & ") ")
        strSQL &= String.Join(", ", EscapedSelectFields) & vbCrLf & "FROM [Product]"
        If astrWhere IsNot Nothing AndAlso astrWhere.Length > 0 Then
            strSQL &= vbCrLf & "WHERE (" & String.Join(")" & vbCrLf & "AND (", astrWhere) & ")"
        End If
        If astrSort IsNot Nothing AndAlso astrSort.Length > 0 Then
            strSQL &= vbCrLf & "ORDER BY " & String.Join(", ", astrSort)
        End If
        Dim scCommand As New SqlCommand(strSQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
        If aspParams IsNot Nothing AndAlso aspParams.Length > 0 Then scCommand.Parameters.AddRange(aspParams)
        Return scCommand
    End Function

    Protected Shared Function CreateInsert(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Const strSQL As String = "INSERT INTO [Product] ([fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductMinLevel2], [fldProductMaxLevel], [fldProductLevelDays], [fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], [fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductNonInventory], [fldProductPackets], [fldProductPacked], [fldProductPackedWeight], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionFatTotal], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductCustom1], [fldProductCustom2], [fldProductCustom3], [fldProductCustomText1], [fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [fldProductFrozen], [fldProductExport], [fldProductCustom4], [fldProductCustom5], [ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice])" & vbCrLf & "VALUES (@fldProductCode, @fldProductEANBarcode, @fldProductGeneralStatement, @fldProductDescription, @fldProductFixWeight, @fldProductMinWeight, @fldProductMaxWeight, @fldProductMSAGrade, @fldProductHungStyle, @fldMSAGrillGradeID, @fldMSACornGradeID, @fldMSARoastGradeID, @fldMSAStirFryGradeID, @fldMSASlowCookGradeID, @fldMSAThinSliceGradeID, @fldProductActive, @fldProductEnterPieces, @fldProductPrice, @fldProductUseExpiry, @fldProductTareWeight, @fldProductTypeID, @fldProductTax, @fldProductWeightBase, @fldSpecieCode, @fldProductPackage, @fldProductGrade, @fldProductAccountingCode, @fldProductMinLevel, @fldProductValue, @fldProductLevel, @fldProductPieces, @fldProductMinLevel2, @fldProductMaxLevel, @fldProductLevelDays, @fldProductLevelDays2, @fldProductLastPrint, @fldProductTriger, @fldProductLastWarning, @fldProductMaxLevel2, @fldProductLevelWeight, @fldProductCounter, @fldProductShelfSize, @fldProductPicked, @fldProductLocationID, @fldProductCustCode, @fldProductNonInventory, @fldProductPackets, @fldProductPacked, @fldProductPackedWeight, @fldProductNutritionAllergens, @fldProductNutritionIngredients, @fldProductNutritionPotassium, @fldProductNutritionSodium, @fldProductNutritionSugars, @fldProductNutritionCarbTotal, @fldProductNutritionFat, @fldProductNutritionFatTotal, @fldProductNutritionProtein, @fldProductNutritionEnergy, @fldProductNutritionSize, @fldProductNutritionServes, @fldProductCategoryID, @fldProductCustom1, @fldProductCustom2, @fldProductCustom3, @fldProductCustomText1, @fldProductCustomText2, @fldProductRetailReadyPackage, @fldPriceRetailCost, @fldPriceRetailPrice1, @fldPriceRetailPrice2, @fldPriceRetailPrice3, @fldPriceRetailPrice4, @fldPriceRetailPrice5, @fldPriceRetailPrice6, @fldProductRetailReadyDescription, @fldProductPickedTarget, @fldProductPickedTargetWeight, @fldProductRetailReadyFixWeight, @fldProductPiecesDependent, @fldPriceRetailPrice7, @fldPriceRetailPrice8, @fldPriceRetailPrice9, @fldPriceRetailPrice10, @fldProductHideReplenishment, @fldProductWarningDays, @fldMSAShabuShabuGradeID, @fldMSAYakinikuGradeID, @fldProductFrozen, @fldProductExport, @fldProductCustom4, @fldProductCustom5, @ProductIsSynch, @ProductLabel, @ProductPrice2, @ProductPosForeColor, @ProductPosBackColor, @ProductPosSortOrder, @ProductMinPrice)"
        Dim scCommand As New SqlCommand(strSQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
        scCommand.Parameters.Add("@fldProductCode", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldProductEANBarcode", SqlDbType.BigInt)
        scCommand.Parameters.Add("@fldProductGeneralStatement", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldProductDescription", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldProductFixWeight", SqlDbType.Money)
        scCommand.Parameters.Add("@fldProductMinWeight", SqlDbType.Money)
        scCommand.Parameters.Add("@fldProductMaxWeight", SqlDbType.Money)
        scCommand.Parameters.Add("@fldProductMSAGrade", SqlDbType.SmallInt)
        scCommand.Parameters.Add("@fldProductHungStyle", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldMSAGrillGradeID", SqlDbType.BigInt)
        scCommand.Parameters.Add("@fldMSACornGradeID", SqlDbType.BigInt)
        scCommand.Parameters.Add("@fldMSARoastGradeID", SqlDbType.BigInt)
        scCommand.Parameters.Add("@fldMSAStirFryGradeID", SqlDbType.BigInt)
        scCommand.Parameters.Add("@fldMSASlowCookGradeID", SqlDbType.BigInt)
        scCommand.Parameters.Add("@fldMSAThinSliceGradeID", SqlDbType.BigInt)
        scCommand.Parameters.Add("@fldProductActive", SqlDbType.Bit)
        scCommand.Parameters.Add("@fldProductEnterPieces", SqlDbType.Bit)
        scCommand.Parameters.Add("@fldProductPrice", SqlDbType.Money)
        scCommand.Parameters.Add("@fldProductUseExpiry", SqlDbType.Bit)
        scCommand.Parameters.Add("@fldProductTareWeight", SqlDbType.Money)
        scCommand.Parameters.Add("@fldProductTypeID", SqlDbType.Int)
        scCommand.Parameters.Add("@fldProductTax", SqlDbType.Bit)
        scCommand.Parameters.Add("@fldProductWeightBase", SqlDbType.Bit)
        scCommand.Parameters.Add("@fldSpecieCode", SqlDbType.SmallInt)
        scCommand.Parameters.Add("@fldProductPackage", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldProductGrade", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldProductAccountingCode", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldProductMinLevel", SqlDbType.Money)
        scCommand.Parameters.Add("@fldProductValue", SqlDbType.Money)
        scCommand.Parameters.Add("@fldProductLevel", SqlDbType.Money)
        scCommand.Parameters.Add("@fldProductPieces", SqlDbType.Int)
        scCommand.Parameters.Add("@fldProductMinLevel2", SqlDbType.Money)
        scCommand.Parameters.Add("@fldProductMaxLevel", SqlDbType.Money)
        scCommand.Parameters.Add("@fldProductLevelDays", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldProductLevelDays2", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldProductLastPrint", SqlDbType.DateTime)
        scCommand.Parameters.Add("@fldProductTriger", SqlDbType.Bit)
        scCommand.Parameters.Add("@fldProductLastWarning", SqlDbType.DateTime)
        scCommand.Parameters.Add("@fldProductMaxLevel2", SqlDbType.Money)
        scCommand.Parameters.Add("@fldProductLevelWeight", SqlDbType.Money)
        scCommand.Parameters.Add("@fldProductCounter", SqlDbType.Bit)
        scCommand.Parameters.Add("@fldProductShelfSize", SqlDbType.Int)
        scCommand.Parameters.Add("@fldProductPicked", SqlDbType.Int)
        scCommand.Parameters.Add("@fldProductLocationID", SqlDbType.BigInt)
        scCommand.Parameters.Add("@fldProductCustCode", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldProductNonInventory", SqlDbType.Bit)
        scCommand.Parameters.Add("@fldProductPackets", SqlDbType.Money)
        scCommand.Parameters.Add("@fldProductPacked", SqlDbType.Money)
        scCommand.Parameters.Add("@fldProductPackedWeight", SqlDbType.Money)
        scCommand.Parameters.Add("@fldProductNutritionAllergens", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldProductNutritionIngredients", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldProductNutritionPotassium", SqlDbType.Money)
        scCommand.Parameters.Add("@fldProductNutritionSodium", SqlDbType.Money)
        scCommand.Parameters.Add("@fldProductNutritionSugars", SqlDbType.Money)
        scCommand.Parameters.Add("@fldProductNutritionCarbTotal", SqlDbType.Money)
        scCommand.Parameters.Add("@fldProductNutritionFat", SqlDbType.Money)
        scCommand.Parameters.Add("@fldProductNutritionFatTotal", SqlDbType.Money)
        scCommand.Parameters.Add("@fldProductNutritionProtein", SqlDbType.Money)
        scCommand.Parameters.Add("@fldProductNutritionEnergy", SqlDbType.Money)
        scCommand.Parameters.Add("@fldProductNutritionSize", SqlDbType.Money)
        scCommand.Parameters.Add("@fldProductNutritionServes", SqlDbType.Money)
        scCommand.Parameters.Add("@fldProductCategoryID", SqlDbType.BigInt)
        scCommand.Parameters.Add("@fldProductCustom1", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldProductCustom2", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldProductCustom3", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldProductCustomText1", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldProductCustomText2", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldProductRetailReadyPackage", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldPriceRetailCost", SqlDbType.Money)
        scCommand.Parameters.Add("@fldPriceRetailPrice1", SqlDbType.Money)
        scCommand.Parameters.Add("@fldPriceRetailPrice2", SqlDbType.Money)
        scCommand.Parameters.Add("@fldPriceRetailPrice3", SqlDbType.Money)
        scCommand.Parameters.Add("@fldPriceRetailPrice4", SqlDbType.Money)
        scCommand.Parameters.Add("@fldPriceRetailPrice5", SqlDbType.Money)
        scCommand.Parameters.Add("@fldPriceRetailPrice6", SqlDbType.Money)
        scCommand.Parameters.Add("@fldProductRetailReadyDescription", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldProductPickedTarget", SqlDbType.Int)
        scCommand.Parameters.Add("@fldProductPickedTargetWeight", SqlDbType.Money)
        scCommand.Parameters.Add("@fldProductRetailReadyFixWeight", SqlDbType.Money)
        scCommand.Parameters.Add("@fldProductPiecesDependent", SqlDbType.Bit)
        scCommand.Parameters.Add("@fldPriceRetailPrice7", SqlDbType.Money)
        scCommand.Parameters.Add("@fldPriceRetailPrice8", SqlDbType.Money)
        scCommand.Parameters.Add("@fldPriceRetailPrice9", SqlDbType.Money)
        scCommand.Parameters.Add("@fldPriceRetailPrice10", SqlDbType.Money)
        scCommand.Parameters.Add("@fldProductHideReplenishment", SqlDbType.Bit)
        scCommand.Parameters.Add("@fldProductWarningDays", SqlDbType.Int)
        scCommand.Parameters.Add("@fldMSAShabuShabuGradeID", SqlDbType.BigInt)
        scCommand.Parameters.Add("@fldMSAYakinikuGradeID", SqlDbType.BigInt)
        scCommand.Parameters.Add("@fldProductFrozen", SqlDbType.Bit)
        scCommand.Parameters.Add("@fldProductExport", SqlDbType.Bit)
        scCommand.Parameters.Add("@fldProductCustom4", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldProductCustom5", SqlDbType.VarChar)
        scCommand.Parameters.Add("@ProductIsSynch", SqlDbType.Bit)
        scCommand.Parameters.Add("@ProductLabel", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@ProductPrice2", SqlDbType.Decimal)
        scCommand.Parameters.Add("@ProductPosForeColor", SqlDbType.Char)
        scCommand.Parameters.Add("@ProductPosBackColor", SqlDbType.Char)
        scCommand.Parameters.Add("@ProductPosSortOrder", SqlDbType.Int)
        scCommand.Parameters.Add("@ProductMinPrice", SqlDbType.Decimal)
        Return scCommand
    End Function

    Protected Shared Function CreateUpdate(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Const strSQL As String = "UPDATE [Product]" & vbCrLf & "SET [fldProductEANBarcode] = @fldProductEANBarcode, [fldProductGeneralStatement] = @fldProductGeneralStatement, [fldProductDescription] = @fldProductDescription, [fldProductFixWeight] = @fldProductFixWeight, [fldProductMinWeight] = @fldProductMinWeight, [fldProductMaxWeight] = @fldProductMaxWeight, [fldProductMSAGrade] = @fldProductMSAGrade, [fldProductHungStyle] = @fldProductHungStyle, [fldMSAGrillGradeID] = @fldMSAGrillGradeID, [fldMSACornGradeID] = @fldMSACornGradeID, [fldMSARoastGradeID] = @fldMSARoastGradeID, [fldMSAStirFryGradeID] = @fldMSAStirFryGradeID, [fldMSASlowCookGradeID] = @fldMSASlowCookGradeID, [fldMSAThinSliceGradeID] = @fldMSAThinSliceGradeID, [fldProductActive] = @fldProductActive, [fldProductEnterPieces] = @fldProductEnterPieces, [fldProductPrice] = @fldProductPrice, [fldProductUseExpiry] = @fldProductUseExpiry, [fldProductTareWeight] = @fldProductTareWeight, [fldProductTypeID] = @fldProductTypeID, [fldProductTax] = @fldProductTax, [fldProductWeightBase] = @fldProductWeightBase, [fldSpecieCode] = @fldSpecieCode, [fldProductPackage] = @fldProductPackage, [fldProductGrade] = @fldProductGrade, [fldProductAccountingCode] = @fldProductAccountingCode, [fldProductMinLevel] = @fldProductMinLevel, [fldProductValue] = @fldProductValue, [fldProductLevel] = @fldProductLevel, [fldProductPieces] = @fldProductPieces, [fldProductMinLevel2] = @fldProductMinLevel2, [fldProductMaxLevel] = @fldProductMaxLevel, [fldProductLevelDays] = @fldProductLevelDays, [fldProductLevelDays2] = @fldProductLevelDays2, [fldProductLastPrint] = @fldProductLastPrint, [fldProductTriger] = @fldProductTriger, [fldProductLastWarning] = @fldProductLastWarning, [fldProductMaxLevel2] = @fldProductMaxLevel2, [fldProductLevelWeight] = @fldProductLevelWeight, [fldProductCounter] = @fldProductCounter, [fldProductShelfSize] = @fldProductShelfSize, [fldProductPicked] = @fldProductPicked, [fldProductLocationID] = @fldProductLocationID, [fldProductCustCode] = @fldProductCustCode, [fldProductNonInventory] = @fldProductNonInventory, [fldProductPackets] = @fldProductPackets, [fldProductPacked] = @fldProductPacked, [fldProductPackedWeight] = @fldProductPackedWeight, [fldProductNutritionAllergens] = @fldProductNutritionAllergens, [fldProductNutritionIngredients] = @fldProductNutritionIngredients, [fldProductNutritionPotassium] = @fldProductNutritionPotassium, [fldProductNutritionSodium] = @fldProductNutritionSodium, [fldProductNutritionSugars] = @fldProductNutritionSugars, [fldProductNutritionCarbTotal] = @fldProductNutritionCarbTotal, [fldProductNutritionFat] = @fldProductNutritionFat, [fldProductNutritionFatTotal] = @fldProductNutritionFatTotal, [fldProductNutritionProtein] = @fldProductNutritionProtein, [fldProductNutritionEnergy] = @fldProductNutritionEnergy, [fldProductNutritionSize] = @fldProductNutritionSize, [fldProductNutritionServes] = @fldProductNutritionServes, [fldProductCategoryID] = @fldProductCategoryID, [fldProductCustom1] = @fldProductCustom1, [fldProductCustom2] = @fldProductCustom2, [fldProductCustom3] = @fldProductCustom3, [fldProductCustomText1] = @fldProductCustomText1, [fldProductCustomText2] = @fldProductCustomText2, [fldProductRetailReadyPackage] = @fldProductRetailReadyPackage, [fldPriceRetailCost] = @fldPriceRetailCost, [fldPriceRetailPrice1] = @fldPriceRetailPrice1, [fldPriceRetailPrice2] = @fldPriceRetailPrice2, [fldPriceRetailPrice3] = @fldPriceRetailPrice3, [fldPriceRetailPrice4] = @fldPriceRetailPrice4, [fldPriceRetailPrice5] = @fldPriceRetailPrice5, [fldPriceRetailPrice6] = @fldPriceRetailPrice6, [fldProductRetailReadyDescription] = @fldProductRetailReadyDescription, [fldProductPickedTarget] = @fldProductPickedTarget, [fldProductPickedTargetWeight] = @fldProductPickedTargetWeight, [fldProductRetailReadyFixWeight] = @fldProductRetailReadyFixWeight, [fldProductPiecesDependent] = @fldProductPiecesDependent, [fldPriceRetailPrice7] = @fldPriceRetailPrice7, [fldPriceRetailPrice8] = @fldPriceRetailPrice8, [fldPriceRetailPrice9] = @fldPriceRetailPrice9, [fldPriceRetailPrice10] = @fldPriceRetailPrice10, [fldProductHideReplenishment] = @fldProductHideReplenishment, [fldProductWarningDays] = @fldProductWarningDays, [fldMSAShabuShabuGradeID] = @fldMSAShabuShabuGradeID, [fldMSAYakinikuGradeID] = @fldMSAYakinikuGradeID, [fldProductFrozen] = @fldProductFrozen, [fldProductExport] = @fldProductExport, [fldProductCustom4] = @fldProductCustom4, [fldProductCustom5] = @fldProductCustom5, [ProductIsSynch] = @ProductIsSynch, [ProductLabel] = @ProductLabel, [ProductPrice2] = @ProductPrice2, [ProductPosForeColor] = @ProductPosForeColor, [ProductPosBackColor] = @ProductPosBackColor, [ProductPosSortOrder] = @ProductPosSortOrder, [ProductMinPrice] = @ProductMinPrice" & vbCrLf & "WHERE ([fldProductCode] = @fldProductCode)"
        Dim scCommand As New SqlCommand(strSQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
        scCommand.Parameters.Add("@fldProductCode", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldProductEANBarcode", SqlDbType.BigInt)
        scCommand.Parameters.Add("@fldProductGeneralStatement", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldProductDescription", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldProductFixWeight", SqlDbType.Money)
        scCommand.Parameters.Add("@fldProductMinWeight", SqlDbType.Money)
        scCommand.Parameters.Add("@fldProductMaxWeight", SqlDbType.Money)
        scCommand.Parameters.Add("@fldProductMSAGrade", SqlDbType.SmallInt)
        scCommand.Parameters.Add("@fldProductHungStyle", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldMSAGrillGradeID", SqlDbType.BigInt)
        scCommand.Parameters.Add("@fldMSACornGradeID", SqlDbType.BigInt)
        scCommand.Parameters.Add("@fldMSARoastGradeID", SqlDbType.BigInt)
        scCommand.Parameters.Add("@fldMSAStirFryGradeID", SqlDbType.BigInt)
        scCommand.Parameters.Add("@fldMSASlowCookGradeID", SqlDbType.BigInt)
        scCommand.Parameters.Add("@fldMSAThinSliceGradeID", SqlDbType.BigInt)
        scCommand.Parameters.Add("@fldProductActive", SqlDbType.Bit)
        scCommand.Parameters.Add("@fldProductEnterPieces", SqlDbType.Bit)
        scCommand.Parameters.Add("@fldProductPrice", SqlDbType.Money)
        scCommand.Parameters.Add("@fldProductUseExpiry", SqlDbType.Bit)
        scCommand.Parameters.Add("@fldProductTareWeight", SqlDbType.Money)
        scCommand.Parameters.Add("@fldProductTypeID", SqlDbType.Int)
        scCommand.Parameters.Add("@fldProductTax", SqlDbType.Bit)
        scCommand.Parameters.Add("@fldProductWeightBase", SqlDbType.Bit)
        scCommand.Parameters.Add("@fldSpecieCode", SqlDbType.SmallInt)
        scCommand.Parameters.Add("@fldProductPackage", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldProductGrade", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldProductAccountingCode", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldProductMinLevel", SqlDbType.Money)
        scCommand.Parameters.Add("@fldProductValue", SqlDbType.Money)
        scCommand.Parameters.Add("@fldProductLevel", SqlDbType.Money)
        scCommand.Parameters.Add("@fldProductPieces", SqlDbType.Int)
        scCommand.Parameters.Add("@fldProductMinLevel2", SqlDbType.Money)
        scCommand.Parameters.Add("@fldProductMaxLevel", SqlDbType.Money)
        scCommand.Parameters.Add("@fldProductLevelDays", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldProductLevelDays2", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldProductLastPrint", SqlDbType.DateTime)
        scCommand.Parameters.Add("@fldProductTriger", SqlDbType.Bit)
        scCommand.Parameters.Add("@fldProductLastWarning", SqlDbType.DateTime)
        scCommand.Parameters.Add("@fldProductMaxLevel2", SqlDbType.Money)
        scCommand.Parameters.Add("@fldProductLevelWeight", SqlDbType.Money)
        scCommand.Parameters.Add("@fldProductCounter", SqlDbType.Bit)
        scCommand.Parameters.Add("@fldProductShelfSize", SqlDbType.Int)
        scCommand.Parameters.Add("@fldProductPicked", SqlDbType.Int)
        scCommand.Parameters.Add("@fldProductLocationID", SqlDbType.BigInt)
        scCommand.Parameters.Add("@fldProductCustCode", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldProductNonInventory", SqlDbType.Bit)
        scCommand.Parameters.Add("@fldProductPackets", SqlDbType.Money)
        scCommand.Parameters.Add("@fldProductPacked", SqlDbType.Money)
        scCommand.Parameters.Add("@fldProductPackedWeight", SqlDbType.Money)
        scCommand.Parameters.Add("@fldProductNutritionAllergens", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldProductNutritionIngredients", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldProductNutritionPotassium", SqlDbType.Money)
        scCommand.Parameters.Add("@fldProductNutritionSodium", SqlDbType.Money)
        scCommand.Parameters.Add("@fldProductNutritionSugars", SqlDbType.Money)
        scCommand.Parameters.Add("@fldProductNutritionCarbTotal", SqlDbType.Money)
        scCommand.Parameters.Add("@fldProductNutritionFat", SqlDbType.Money)
        scCommand.Parameters.Add("@fldProductNutritionFatTotal", SqlDbType.Money)
        scCommand.Parameters.Add("@fldProductNutritionProtein", SqlDbType.Money)
        scCommand.Parameters.Add("@fldProductNutritionEnergy", SqlDbType.Money)
        scCommand.Parameters.Add("@fldProductNutritionSize", SqlDbType.Money)
        scCommand.Parameters.Add("@fldProductNutritionServes", SqlDbType.Money)
        scCommand.Parameters.Add("@fldProductCategoryID", SqlDbType.BigInt)
        scCommand.Parameters.Add("@fldProductCustom1", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldProductCustom2", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldProductCustom3", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldProductCustomText1", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldProductCustomText2", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldProductRetailReadyPackage", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldPriceRetailCost", SqlDbType.Money)
        scCommand.Parameters.Add("@fldPriceRetailPrice1", SqlDbType.Money)
        scCommand.Parameters.Add("@fldPriceRetailPrice2", SqlDbType.Money)
        scCommand.Parameters.Add("@fldPriceRetailPrice3", SqlDbType.Money)
        scCommand.Parameters.Add("@fldPriceRetailPrice4", SqlDbType.Money)
        scCommand.Parameters.Add("@fldPriceRetailPrice5", SqlDbType.Money)
        scCommand.Parameters.Add("@fldPriceRetailPrice6", SqlDbType.Money)
        scCommand.Parameters.Add("@fldProductRetailReadyDescription", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldProductPickedTarget", SqlDbType.Int)
        scCommand.Parameters.Add("@fldProductPickedTargetWeight", SqlDbType.Money)
        scCommand.Parameters.Add("@fldProductRetailReadyFixWeight", SqlDbType.Money)
        scCommand.Parameters.Add("@fldProductPiecesDependent", SqlDbType.Bit)
        scCommand.Parameters.Add("@fldPriceRetailPrice7", SqlDbType.Money)
        scCommand.Parameters.Add("@fldPriceRetailPrice8", SqlDbType.Money)
        scCommand.Parameters.Add("@fldPriceRetailPrice9", SqlDbType.Money)
        scCommand.Parameters.Add("@fldPriceRetailPrice10", SqlDbType.Money)
        scCommand.Parameters.Add("@fldProductHideReplenishment", SqlDbType.Bit)
        scCommand.Parameters.Add("@fldProductWarningDays", SqlDbType.Int)
        scCommand.Parameters.Add("@fldMSAShabuShabuGradeID", SqlDbType.BigInt)
        scCommand.Parameters.Add("@fldMSAYakinikuGradeID", SqlDbType.BigInt)
        scCommand.Parameters.Add("@fldProductFrozen", SqlDbType.Bit)
        scCommand.Parameters.Add("@fldProductExport", SqlDbType.Bit)
        scCommand.Parameters.Add("@fldProductCustom4", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldProductCustom5", SqlDbType.VarChar)
        scCommand.Parameters.Add("@ProductIsSynch", SqlDbType.Bit)
        scCommand.Parameters.Add("@ProductLabel", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@ProductPrice2", SqlDbType.Decimal)
        scCommand.Parameters.Add("@ProductPosForeColor", SqlDbType.Char)
        scCommand.Parameters.Add("@ProductPosBackColor", SqlDbType.Char)
        scCommand.Parameters.Add("@ProductPosSortOrder", SqlDbType.Int)
        scCommand.Parameters.Add("@ProductMinPrice", SqlDbType.Decimal)
        Return scCommand
    End Function

    ''' <summary>
    ''' Rows pair on the key. A matched row is updated only when its __MODIFIED__ flag is set, and
    ''' with delete on, every row missing from #Source is removed.
    ''' </summary>
    Protected Shared Function CreateBulkMerge(blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Dim strSQL As String = "DECLARE @Output TABLE([__Action__] NVARCHAR(10), [__RecordIndex__] BIGINT);" & vbCrLf
        strSQL &= "MERGE INTO [Product] AS d" & vbCrLf & "USING [#Source] AS s" & vbCrLf & "ON (d.[fldProductCode] = s.[fldProductCode])" & vbCrLf
        If blnInsert Then
            strSQL &= "WHEN NOT MATCHED BY TARGET" & vbCrLf & "    THEN INSERT ([fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductMinLevel2], [fldProductMaxLevel], [fldProductLevelDays], [fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], [fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductNonInventory], [fldProductPackets], [fldProductPacked], [fldProductPackedWeight], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionFatTotal], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductCustom1], [fldProductCustom2], [fldProductCustom3], [fldProductCustomText1], [fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [fldProductFrozen], [fldProductExport], [fldProductCustom4], [fldProductCustom5], [ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice])" & vbCrLf & "    VALUES (s.[fldProductCode], s.[fldProductEANBarcode], s.[fldProductGeneralStatement], s.[fldProductDescription], s.[fldProductFixWeight], s.[fldProductMinWeight], s.[fldProductMaxWeight], s.[fldProductMSAGrade], s.[fldProductHungStyle], s.[fldMSAGrillGradeID], s.[fldMSACornGradeID], s.[fldMSARoastGradeID], s.[fldMSAStirFryGradeID], s.[fldMSASlowCookGradeID], s.[fldMSAThinSliceGradeID], s.[fldProductActive], s.[fldProductEnterPieces], s.[fldProductPrice], s.[fldProductUseExpiry], s.[fldProductTareWeight], s.[fldProductTypeID], s.[fldProductTax], s.[fldProductWeightBase], s.[fldSpecieCode], s.[fldProductPackage], s.[fldProductGrade], s.[fldProductAccountingCode], s.[fldProductMinLevel], s.[fldProductValue], s.[fldProductLevel], s.[fldProductPieces], s.[fldProductMinLevel2], s.[fldProductMaxLevel], s.[fldProductLevelDays], s.[fldProductLevelDays2], s.[fldProductLastPrint], s.[fldProductTriger], s.[fldProductLastWarning], s.[fldProductMaxLevel2], s.[fldProductLevelWeight], s.[fldProductCounter], s.[fldProductShelfSize], s.[fldProductPicked], s.[fldProductLocationID], s.[fldProductCustCode], s.[fldProductNonInventory], s.[fldProductPackets], s.[fldProductPacked], s.[fldProductPackedWeight], s.[fldProductNutritionAllergens], s.[fldProductNutritionIngredients], s.[fldProductNutritionPotassium], s.[fldProductNutritionSodium], s.[fldProductNutritionSugars], s.[fldProductNutritionCarbTotal], s.[fldProductNutritionFat], s.[fldProductNutritionFatTotal], s.[fldProductNutritionProtein], s.[fldProductNutritionEnergy], s.[fldProductNutritionSize], s.[fldProductNutritionServes], s.[fldProductCategoryID], s.[fldProductCustom1], s.[fldProductCustom2], s.[fldProductCustom3], s.[fldProductCustomText1], s.[fldProductCustomText2], s.[fldProductRetailReadyPackage], s.[fldPriceRetailCost], s.[fldPriceRetailPrice1], s.[fldPriceRetailPrice2], s.[fldPriceRetailPrice3], s.[fldPriceRetailPrice4], s.[fldPriceRetailPrice5], s.[fldPriceRetailPrice6], s.[fldProductRetailReadyDescription], s.[fldProductPickedTarget], s.[fldProductPickedTargetWeight], s.[fldProductRetailReadyFixWeight], s.[fldProductPiecesDependent], s.[fldPriceRetailPrice7], s.[fldPriceRetailPrice8], s.[fldPriceRetailPrice9], s.[fldPriceRetailPrice10], s.[fldProductHideReplenishment], s.[fldProductWarningDays], s.[fldMSAShabuShabuGradeID], s.[fldMSAYakinikuGradeID], s.[fldProductFrozen], s.[fldProductExport], s.[fldProductCustom4], s.[fldProductCustom5], s.[ProductIsSynch], s.[ProductLabel], s.[ProductPrice2], s.[ProductPosForeColor], s.[ProductPosBackColor], s.[ProductPosSortOrder], s.[ProductMinPrice])" & vbCrLf
        End If
        If blnDelete Then
            strSQL &= "WHEN NOT MATCHED BY SOURCE" & vbCrLf & "    THEN DELETE" & vbCrLf
        End If
        If blnUpdate Then
            strSQL &= "WHEN MATCHED AND [" & BULK_MERGE_MODIFIED_FLAG_FIELD & "] = 1" & vbCrLf & "    THEN UPDATE SET d.[fldProductEANBarcode] = s.[fldProductEANBarcode], d.[fldProductGeneralStatement] = s.[fldProductGeneralStatement], d.[fldProductDescription] = s.[fldProductDescription], d.[fldProductFixWeight] = s.[fldProductFixWeight], d.[fldProductMinWeight] = s.[fldProductMinWeight], d.[fldProductMaxWeight] = s.[fldProductMaxWeight], d.[fldProductMSAGrade] = s.[fldProductMSAGrade], d.[fldProductHungStyle] = s.[fldProductHungStyle], d.[fldMSAGrillGradeID] = s.[fldMSAGrillGradeID], d.[fldMSACornGradeID] = s.[fldMSACornGradeID], d.[fldMSARoastGradeID] = s.[fldMSARoastGradeID], d.[fldMSAStirFryGradeID] = s.[fldMSAStirFryGradeID], d.[fldMSASlowCookGradeID] = s.[fldMSASlowCookGradeID], d.[fldMSAThinSliceGradeID] = s.[fldMSAThinSliceGradeID], d.[fldProductActive] = s.[fldProductActive], d.[fldProductEnterPieces] = s.[fldProductEnterPieces], d.[fldProductPrice] = s.[fldProductPrice], d.[fldProductUseExpiry] = s.[fldProductUseExpiry], d.[fldProductTareWeight] = s.[fldProductTareWeight], d.[fldProductTypeID] = s.[fldProductTypeID], d.[fldProductTax] = s.[fldProductTax], d.[fldProductWeightBase] = s.[fldProductWeightBase], d.[fldSpecieCode] = s.[fldSpecieCode], d.[fldProductPackage] = s.[fldProductPackage], d.[fldProductGrade] = s.[fldProductGrade], d.[fldProductAccountingCode] = s.[fldProductAccountingCode], d.[fldProductMinLevel] = s.[fldProductMinLevel], d.[fldProductValue] = s.[fldProductValue], d.[fldProductLevel] = s.[fldProductLevel], d.[fldProductPieces] = s.[fldProductPieces], d.[fldProductMinLevel2] = s.[fldProductMinLevel2], d.[fldProductMaxLevel] = s.[fldProductMaxLevel], d.[fldProductLevelDays] = s.[fldProductLevelDays], d.[fldProductLevelDays2] = s.[fldProductLevelDays2], d.[fldProductLastPrint] = s.[fldProductLastPrint], d.[fldProductTriger] = s.[fldProductTriger], d.[fldProductLastWarning] = s.[fldProductLastWarning], d.[fldProductMaxLevel2] = s.[fldProductMaxLevel2], d.[fldProductLevelWeight] = s.[fldProductLevelWeight], d.[fldProductCounter] = s.[fldProductCounter], d.[fldProductShelfSize] = s.[fldProductShelfSize], d.[fldProductPicked] = s.[fldProductPicked], d.[fldProductLocationID] = s.[fldProductLocationID], d.[fldProductCustCode] = s.[fldProductCustCode], d.[fldProductNonInventory] = s.[fldProductNonInventory], d.[fldProductPackets] = s.[fldProductPackets], d.[fldProductPacked] = s.[fldProductPacked], d.[fldProductPackedWeight] = s.[fldProductPackedWeight], d.[fldProductNutritionAllergens] = s.[fldProductNutritionAllergens], d.[fldProductNutritionIngredients] = s.[fldProductNutritionIngredients], d.[fldProductNutritionPotassium] = s.[fldProductNutritionPotassium], d.[fldProductNutritionSodium] = s.[fldProductNutritionSodium], d.[fldProductNutritionSugars] = s.[fldProductNutritionSugars], d.[fldProductNutritionCarbTotal] = s.[fldProductNutritionCarbTotal], d.[fldProductNutritionFat] = s.[fldProductNutritionFat], d.[fldProductNutritionFatTotal] = s.[fldProductNutritionFatTotal], d.[fldProductNutritionProtein] = s.[fldProductNutritionProtein], d.[fldProductNutritionEnergy] = s.[fldProductNutritionEnergy], d.[fldProductNutritionSize] = s.[fldProductNutritionSize], d.[fldProductNutritionServes] = s.[fldProductNutritionServes], d.[fldProductCategoryID] = s.[fldProductCategoryID], d.[fldProductCustom1] = s.[fldProductCustom1], d.[fldProductCustom2] = s.[fldProductCustom2], d.[fldProductCustom3] = s.[fldProductCustom3], d.[fldProductCustomText1] = s.[fldProductCustomText1], d.[fldProductCustomText2] = s.[fldProductCustomText2], d.[fldProductRetailReadyPackage] = s.[fldProductRetailReadyPackage], d.[fldPriceRetailCost] = s.[fldPriceRetailCost], d.[fldPriceRetailPrice1] = s.[fldPriceRetailPrice1], d.[fldPriceRetailPrice2] = s.[fldPriceRetailPrice2], d.[fldPriceRetailPrice3] = s.[fldPriceRetailPrice3], d.[fldPriceRetailPrice4] = s.[fldPriceRetailPrice4], d.[fldPriceRetailPrice5] = s.[fldPriceRetailPrice5], d.[fldPriceRetailPrice6] = s.[fldPriceRetailPrice6], d.[fldProductRetailReadyDescription] = s.[fldProductRetailReadyDescription], d.[fldProductPickedTarget] = s.[fldProductPickedTarget], d.[fldProductPickedTargetWeight] = s.[fldProductPickedTargetWeight], d.[fldProductRetailReadyFixWeight] = s.[fldProductRetailReadyFixWeight], d.[fldProductPiecesDependent] = s.[fldProductPiecesDependent], d.[fldPriceRetailPrice7] = s.[fldPriceRetailPrice7], d.[fldPriceRetailPrice8] = s.[fldPriceRetailPrice8], d.[fldPriceRetailPrice9] = s.[fldPriceRetailPrice9], d.[fldPriceRetailPrice10] = s.[fldPriceRetailPrice10], d.[fldProductHideReplenishment] = s.[fldProductHideReplenishment], d.[fldProductWarningDays] = s.[fldProductWarningDays], d.[fldMSAShabuShabuGradeID] = s.[fldMSAShabuShabuGradeID], d.[fldMSAYakinikuGradeID] = s.[fldMSAYakinikuGradeID], d.[fldProductFrozen] = s.[fldProductFrozen], d.[fldProductExport] = s.[fldProductExport], d.[fldProductCustom4] = s.[fldProductCustom4], d.[fldProductCustom5] = s.[fldProductCustom5], d.[ProductIsSynch] = s.[ProductIsSynch], d.[ProductLabel] = s.[ProductLabel], d.[ProductPrice2] = s.[ProductPrice2], d.[ProductPosForeColor] = s.[ProductPosForeColor], d.[ProductPosBackColor] = s.[ProductPosBackColor], d.[ProductPosSortOrder] = s.[ProductPosSortOrder], d.[ProductMinPrice] = s.[ProductMinPrice]" & vbCrLf
        End If
        strSQL &= "OUTPUT $action, s.[__RecordIndex__] INTO @Output;" & vbCrLf
        strSQL &= "SELECT * FROM @Output"
        Return New SqlCommand(strSQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
    End Function
#End Region

#Region "Selector Methods"
    Public Shared Function LoadAllActive(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As List(Of DbPcsProduct)
        Using scCommand As SqlCommand = CreateSelect(New String() {"[fldProductActive] = 1"}, Nothing, Nothing, scConnection, stTransaction)
            Return LoadFromCommandList(scCommand)
        End Using
    End Function
    Public Shared Function LoadByProductCode(strProductCode As String, scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As DbPcsProduct
        Using scCommand As SqlCommand = CreateSelect(New String() {"[fldProductCode] = @fldProductCode"}, New SqlParameter() {CreateParam("@fldProductCode", SqlDbType.VarChar, strProductCode)}, Nothing, scConnection, stTransaction)
            Return LoadFromCommand(scCommand)
        End Using
    End Function
    Public Shared Function LoadByEANBarcodeActive(strBarcode As String, scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As DbPcsProduct
        Using scCommand As SqlCommand = CreateSelect(New String() {"[fldProductEANBarcode] = @fldProductEANBarcode", "[fldProductActive] = 1"}, New SqlParameter() {CreateParam("@fldProductEANBarcode", SqlDbType.BigInt, CLng(strBarcode))}, Nothing, scConnection, stTransaction)
            Return LoadFromCommand(scCommand)
        End Using
    End Function
    Public Shared Function LoadAllByCategoryIDWeightBase(lngCategoryID As Long, blnWeightBase As Boolean, scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As List(Of DbPcsProduct)
        Using scCommand As SqlCommand = CreateSelect(New String() {"[fldProductCategoryID] = @fldProductCategoryID", "[fldProductWeightBase] = @fldProductWeightBase", "[fldProductActive] = 1"}, New SqlParameter() {CreateParam("@fldProductCategoryID", SqlDbType.BigInt, lngCategoryID), CreateParam("@fldProductWeightBase", SqlDbType.Bit, blnWeightBase)}, Nothing, scConnection, stTransaction)
            Return LoadFromCommandList(scCommand)
        End Using
    End Function

    ' Barcode and description are matched anywhere in the text; an empty one matches all.
    Public Shared Function LoadAllSearch(strBarcode As String, strDescription As String, scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As List(Of DbPcsProduct)
        Using scCommand As SqlCommand = CreateSelect(New String() {"CAST([fldProductEANBarcode] AS VARCHAR(20)) LIKE @Barcode", "[fldProductDescription] LIKE @Description"}, New SqlParameter() {CreateParam("@Barcode", SqlDbType.VarChar, "%" & strBarcode & "%"), CreateParam("@Description", SqlDbType.VarChar, "%" & strDescription & "%")}, New String() {"[fldProductDescription] ASC"}, scConnection, stTransaction)
            Return LoadFromCommandList(scCommand)
        End Using
    End Function

    ''' <summary>
    ''' Active products, narrowed by each filter that has a value.
    ''' </summary>
    Public Shared Function LoadAllActiveFiltered(intCategoryID As Integer?, intLocationID As Integer?, intTypeID As Integer?, strGrade As String, scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As List(Of DbPcsProduct)
        Dim lstWhere As New List(Of String) From {"[fldProductActive] = 1"}
        Dim lstParams As New List(Of SqlParameter)
        If intCategoryID.HasValue Then
            lstWhere.Add("[fldProductCategoryID] = @fldProductCategoryID")
            lstParams.Add(CreateParam("@fldProductCategoryID", SqlDbType.BigInt, intCategoryID.Value))
        End If
        If intLocationID.HasValue Then
            lstWhere.Add("[fldProductLocationID] = @fldProductLocationID")
            lstParams.Add(CreateParam("@fldProductLocationID", SqlDbType.BigInt, intLocationID.Value))
        End If
        If intTypeID.HasValue Then
            lstWhere.Add("[fldProductTypeID] = @fldProductTypeID")
            lstParams.Add(CreateParam("@fldProductTypeID", SqlDbType.Int, intTypeID.Value))
        End If
        If Not String.IsNullOrEmpty(strGrade) Then
            lstWhere.Add("[fldProductGrade] = @fldProductGrade")
            lstParams.Add(CreateParam("@fldProductGrade", SqlDbType.VarChar, strGrade))
        End If
        Using scCommand As SqlCommand = CreateSelect(lstWhere.ToArray(), lstParams.ToArray(), Nothing, scConnection, stTransaction)
            Return LoadFromCommandList(scCommand)
        End Using
    End Function

    Public Shared Function GetBarcodeToProductCodeDictionary(scConnection As SqlConnection) As Dictionary(Of String, String)
        Return clsDbProduct.GetBarcodeToProductCodeDictionary(scConnection)
    End Function

    ''' <summary>
    ''' Takes the quantity and weight off the stock of the active product with this code.
    ''' </summary>
    Public Shared Sub RemoveItemFromStockByProductCode(strProductCode As String, intQuantity As Integer, decWeight As Decimal, scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing)
        Using scCommand As New SqlCommand("UPDATE [Product] SET [fldProductLevel] = [fldProductLevel] - @Quantity, [fldProductLevelWeight] = [fldProductLevelWeight] - @Weight WHERE [fldProductCode] = @fldProductCode AND [fldProductActive] = 1", scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
            scCommand.Parameters.Add("@fldProductCode", SqlDbType.VarChar).Value = strProductCode
            scCommand.Parameters.Add("@Quantity", SqlDbType.Int).Value = intQuantity
            scCommand.Parameters.Add("@Weight", SqlDbType.Decimal).Value = decWeight
            scCommand.ExecuteNonQuery()
        End Using
    End Sub

    Public Shared Sub RemoveItemsFromStock(lstRemoval As List(Of ItemStockRemovalEntry), scConnection As SqlConnection)
        clsDbProduct.RemoveItemsFromStock(scConnection, lstRemoval.Cast(Of clsDbProduct.ItemStockRemovalEntry)().ToList())
    End Sub

    ''' <summary>
    ''' The stock-removal line of clsDbProduct, under the name that the sale logic uses.
    ''' </summary>
    Public Class ItemStockRemovalEntry
        Inherits clsDbProduct.ItemStockRemovalEntry

        Public Sub New(strProductCode As String, intQuantity As Integer, decWeight As Decimal)
            MyBase.New(strProductCode, intQuantity, decWeight)
        End Sub
    End Class
#End Region

End Class
