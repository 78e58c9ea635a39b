Imports System.Data.SqlClient
Imports System.ComponentModel

''' <summary>
''' One row of [Sales]. New objects are new, loaded ones are clean, and every setter but the
''' key's marks the record dirty. The shared Save moves a list through the temp table #Source.
''' </summary>
Public Class DbPcsSale
    Implements INotifyPropertyChanged

    Public Const SQLTIMEOUT As Integer = 30
    Protected Const BULK_MERGE_MODIFIED_FLAG_FIELD As String = "__MODIFIED__"

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

#Region "Fields"
    Private m_lngfldSaleID As Long
    Private m_dtfldSaleDateTime As Date
    Private m_shtfldOperatorCode As Nullable(Of Short)
    Private m_lngfldCustomerID As Long
    Private m_decfldSaleMoneyReceived As Decimal
    Private m_lngfldDiscountResonID As Nullable(Of Long)
    Private m_lngfldDiscountTypeID As Nullable(Of Long)
    Private m_decfldSaleDiscount As Nullable(Of Decimal)
    Private m_strfldSaleInvoiceNumber As String
    Private m_decfldSaleMarkDown As Nullable(Of Decimal)
    Private m_strfldSaleComputerName As String
    Private m_lngfldSalesShiftID As Nullable(Of Long)
    Private m_decfldSaleGrandTotalEx As Nullable(Of Decimal)
    Private m_strfldSaleHoldComment As String
    Private m_blnfldSaledHold As Nullable(Of Boolean)
    Private m_strfldSalePostcode As String
    Private m_blnfldSaleComplete As Nullable(Of Boolean)
    Private m_strfldSaleInTender As String
    Private m_decfldSaleTaxTotal As Nullable(Of Decimal)
    Private m_blnfldSaleExported As Nullable(Of Boolean)
    Private m_strSaleNotes As String
    Private m_dtSaleInTenderTimestampUtc As Nullable(Of Date)
    Private m_gTableID As Nullable(Of Guid)
    Private m_gLoyaltyCardID As Nullable(Of Guid)
    Private m_strLastExportError As String
    Private m_intSmsOrderID As Nullable(Of Integer)

    Private m_blnIsNew As Boolean
    Private m_blnIsDirty As Boolean

    Public Shared ReadOnly EscapedSelectFields As String() = New String() {"[fldSaleID]", "[fldSaleDateTime]", "[fldOperatorCode]", "[fldCustomerID]", "[fldSaleMoneyReceived]", "[fldDiscountResonID]", "[fldDiscountTypeID]", "[fldSaleDiscount]", "[fldSaleInvoiceNumber]", "[fldSaleMarkDown]", "[fldSaleComputerName]", "[fldSalesShiftID]", "[fldSaleGrandTotalEx]", "[fldSaleHoldComment]", "[fldSaledHold]", "[fldSalePostcode]", "[fldSaleComplete]", "[fldSaleInTender]", "[fldSaleTaxTotal]", "[fldSaleExported]", "[SaleNotes]", "[SaleInTenderTimestampUtc]", "[TableID]", "[LoyaltyCardID]", "[LastExportError]", "[SmsOrderID]"}
#End Region

#Region "Properties"

    Public Property fldSaleID As Long
        Get
            Return m_lngfldSaleID
        End Get
        Set(value As Long)
            If Object.Equals(m_lngfldSaleID, value) Then Return
            m_lngfldSaleID = value
            RaisePropertyChanged("fldSaleID")
        End Set
    End Property

    Public Property fldSaleDateTime As Date
        Get
            Return m_dtfldSaleDateTime
        End Get
        Set(value As Date)
            If Object.Equals(m_dtfldSaleDateTime, value) Then Return
            m_dtfldSaleDateTime = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldSaleDateTime")
        End Set
    End Property

    Public Property fldOperatorCode As Nullable(Of Short)
        Get
            Return m_shtfldOperatorCode
        End Get
        Set(value As Nullable(Of Short))
            If Object.Equals(m_shtfldOperatorCode, value) Then Return
            m_shtfldOperatorCode = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldOperatorCode")
        End Set
    End Property

    Public Property fldCustomerID As Long
        Get
            Return m_lngfldCustomerID
        End Get
        Set(value As Long)
            If Object.Equals(m_lngfldCustomerID, value) Then Return
            m_lngfldCustomerID = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldCustomerID")
        End Set
    End Property

    Public Property fldSaleMoneyReceived As Decimal
        Get
            Return m_decfldSaleMoneyReceived
        End Get
        Set(value As Decimal)
            If Object.Equals(m_decfldSaleMoneyReceived, value) Then Return
            m_decfldSaleMoneyReceived = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldSaleMoneyReceived")
        End Set
    End Property

    Public Property fldDiscountResonID As Nullable(Of Long)
        Get
            Return m_lngfldDiscountResonID
        End Get
        Set(value As Nullable(Of Long))
            If Object.Equals(m_lngfldDiscountResonID, value) Then Return
            m_lngfldDiscountResonID = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldDiscountResonID")
        End Set
    End Property

    Public Property fldDiscountTypeID As Nullable(Of Long)
        Get
            Return m_lngfldDiscountTypeID
        End Get
        Set(value As Nullable(Of Long))
            If Object.Equals(m_lngfldDiscountTypeID, value) Then Return
            m_lngfldDiscountTypeID = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldDiscountTypeID")
        End Set
    End Property

    Public Property fldSaleDiscount As Nullable(Of Decimal)
        Get
            Return m_decfldSaleDiscount
        End Get
        Set(value As Nullable(Of Decimal))
            If Object.Equals(m_decfldSaleDiscount, value) Then Return
            m_decfldSaleDiscount = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldSaleDiscount")
        End Set
    End Property

    Public Property fldSaleInvoiceNumber As String
        Get
            Return m_strfldSaleInvoiceNumber
        End Get
        Set(value As String)
            If Object.Equals(m_strfldSaleInvoiceNumber, value) Then Return
            m_strfldSaleInvoiceNumber = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldSaleInvoiceNumber")
        End Set
    End Property

    Public Property fldSaleMarkDown As Nullable(Of Decimal)
        Get
            Return m_decfldSaleMarkDown
        End Get
        Set(value As Nullable(Of Decimal))
            If Object.Equals(m_decfldSaleMarkDown, value) Then Return
            m_decfldSaleMarkDown = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldSaleMarkDown")
        End Set
    End Property

    Public Property fldSaleComputerName As String
        Get
            Return m_strfldSaleComputerName
        End Get
        Set(value As String)
            If Object.Equals(m_strfldSaleComputerName, value) Then Return
            m_strfldSaleComputerName = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldSaleComputerName")
        End Set
    End Property

    Public Property fldSalesShiftID As Nullable(Of Long)
        Get
            Return m_lngfldSalesShiftID
        End Get
        Set(value As Nullable(Of Long))
            If Object.Equals(m_lngfldSalesShiftID, value) Then Return
            m_lngfldSalesShiftID = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldSalesShiftID")
        End Set
    End Property

    Public Property fldSaleGrandTotalEx As Nullable(Of Decimal)
        Get
            Return m_decfldSaleGrandTotalEx
        End Get
        Set(value As Nullable(Of Decimal))
            If Object.Equals(m_decfldSaleGrandTotalEx, value) Then Return
            m_decfldSaleGrandTotalEx = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldSaleGrandTotalEx")
        End Set
    End Property

    Public Property fldSaleHoldComment As String
        Get
            Return m_strfldSaleHoldComment
        End Get
        Set(value As String)
            If Object.Equals(m_strfldSaleHoldComment, value) Then Return
            m_strfldSaleHoldComment = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldSaleHoldComment")
        End Set
    End Property

    Public Property fldSaledHold As Nullable(Of Boolean)
        Get
            Return m_blnfldSaledHold
        End Get
        Set(value As Nullable(Of Boolean))
            If Object.Equals(m_blnfldSaledHold, value) Then Return
            m_blnfldSaledHold = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldSaledHold")
        End Set
    End Property

    Public Property fldSalePostcode As String
        Get
            Return m_strfldSalePostcode
        End Get
        Set(value As String)
            If Object.Equals(m_strfldSalePostcode, value) Then Return
            m_strfldSalePostcode = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldSalePostcode")
        End Set
    End Property

    Public Property fldSaleComplete As Nullable(Of Boolean)
        Get
            Return m_blnfldSaleComplete
        End Get
        Set(value As Nullable(Of Boolean))
            If Object.Equals(m_blnfldSaleComplete, value) Then Return
            m_blnfldSaleComplete = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldSaleComplete")
        End Set
    End Property

    Public Property fldSaleInTender As String
        Get
            Return m_strfldSaleInTender
        End Get
        Set(value As String)
            If Object.Equals(m_strfldSaleInTender, value) Then Return
            m_strfldSaleInTender = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldSaleInTender")
        End Set
    End Property

    Public Property fldSaleTaxTotal As Nullable(Of Decimal)
        Get
            Return m_decfldSaleTaxTotal
        End Get
        Set(value As Nullable(Of Decimal))
            If Object.Equals(m_decfldSaleTaxTotal, value) Then Return
            m_decfldSaleTaxTotal = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldSaleTaxTotal")
        End Set
    End Property

    Public Property fldSaleExported As Nullable(Of Boolean)
        Get
            Return m_blnfldSaleExported
        End Get
        Set(value As Nullable(Of Boolean))
            If Object.Equals(m_blnfldSaleExported, value) Then Return
            m_blnfldSaleExported = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldSaleExported")
        End Set
    End Property

    Public Property SaleNotes As String
        Get
            Return m_strSaleNotes
        End Get
        Set(value As String)
            If Object.Equals(m_strSaleNotes, value) Then Return
            m_strSaleNotes = value
            m_blnIsDirty = True
            RaisePropertyChanged("SaleNotes")
        End Set
    End Property

    Public Property SaleInTenderTimestampUtc As Nullable(Of Date)
        Get
            Return m_dtSaleInTenderTimestampUtc
        End Get
        Set(value As Nullable(Of Date))
            If Object.Equals(m_dtSaleInTenderTimestampUtc, value) Then Return
            m_dtSaleInTenderTimestampUtc = value
            m_blnIsDirty = True
            RaisePropertyChanged("SaleInTenderTimestampUtc")
        End Set
    End Property

    Public Property TableID As Nullable(Of Guid)
        Get
            Return m_gTableID
        End Get
        Set(value As Nullable(Of Guid))
            If Object.Equals(m_gTableID, value) Then Return
            m_gTableID = value
            m_blnIsDirty = True
            RaisePropertyChanged("TableID")
        End Set
    End Property

    Public Property LoyaltyCardID As Nullable(Of Guid)
        Get
            Return m_gLoyaltyCardID
        End Get
        Set(value As Nullable(Of Guid))
            If Object.Equals(m_gLoyaltyCardID, value) Then Return
            m_gLoyaltyCardID = value
            m_blnIsDirty = True
            RaisePropertyChanged("LoyaltyCardID")
        End Set
    End Property

    Public Property LastExportError As String
        Get
            Return m_strLastExportError
        End Get
        Set(value As String)
            If Object.Equals(m_strLastExportError, value) Then Return
            m_strLastExportError = value
            m_blnIsDirty = True
            RaisePropertyChanged("LastExportError")
        End Set
    End Property

    Public Property SmsOrderID As Nullable(Of Integer)
        Get
            Return m_intSmsOrderID
        End Get
        Set(value As Nullable(Of Integer))
            If Object.Equals(m_intSmsOrderID, value) Then Return
            m_intSmsOrderID = value
            m_blnIsDirty = True
            RaisePropertyChanged("SmsOrderID")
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
        m_lngfldSaleID = CType(drReader(0), Long)
        m_dtfldSaleDateTime = CType(drReader(1), Date)
        m_shtfldOperatorCode = If(drReader.IsDBNull(2), New Nullable(Of Short), CType(drReader(2), Short))
        m_lngfldCustomerID = CType(drReader(3), Long)
        m_decfldSaleMoneyReceived = CType(drReader(4), Decimal)
        m_lngfldDiscountResonID = If(drReader.IsDBNull(5), New Nullable(Of Long), CType(drReader(5), Long))
        m_lngfldDiscountTypeID = If(drReader.IsDBNull(6), New Nullable(Of Long), CType(drReader(6), Long))
        m_decfldSaleDiscount = If(drReader.IsDBNull(7), New Nullable(Of Decimal), CType(drReader(7), Decimal))
        m_strfldSaleInvoiceNumber = If(drReader.IsDBNull(8), Nothing, CType(drReader(8), String))
        m_decfldSaleMarkDown = If(drReader.IsDBNull(9), New Nullable(Of Decimal), CType(drReader(9), Decimal))
        m_strfldSaleComputerName = If(drReader.IsDBNull(10), Nothing, CType(drReader(10), String))
        m_lngfldSalesShiftID = If(drReader.IsDBNull(11), New Nullable(Of Long), CType(drReader(11), Long))
        m_decfldSaleGrandTotalEx = If(drReader.IsDBNull(12), New Nullable(Of Decimal), CType(drReader(12), Decimal))
        m_strfldSaleHoldComment = If(drReader.IsDBNull(13), Nothing, CType(drReader(13), String))
        m_blnfldSaledHold = If(drReader.IsDBNull(14), New Nullable(Of Boolean), CType(drReader(14), Boolean))
        m_strfldSalePostcode = If(drReader.IsDBNull(15), Nothing, CType(drReader(15), String))
        m_blnfldSaleComplete = If(drReader.IsDBNull(16), New Nullable(Of Boolean), CType(drReader(16), Boolean))
        m_strfldSaleInTender = If(drReader.IsDBNull(17), Nothing, CType(drReader(17), String))
        m_decfldSaleTaxTotal = If(drReader.IsDBNull(18), New Nullable(Of Decimal), CType(drReader(18), Decimal))
        m_blnfldSaleExported = If(drReader.IsDBNull(19), New Nullable(Of Boolean), CType(drReader(19), Boolean))
        m_strSaleNotes = If(drReader.IsDBNull(20), Nothing, CType(drReader(20), String))
        m_dtSaleInTenderTimestampUtc = If(drReader.IsDBNull(21), New Nullable(Of Date), CType(drReader(21), Date))
        m_gTableID = If(drReader.IsDBNull(22), New Nullable(Of Guid), CType(drReader(22), Guid))
        m_gLoyaltyCardID = If(drReader.IsDBNull(23), New Nullable(Of Guid), CType(drReader(23), Guid))
        m_strLastExportError = If(drReader.IsDBNull(24), Nothing, CType(drReader(24), String))
        m_intSmsOrderID = If(drReader.IsDBNull(25), New Nullable(Of Integer), CType(drReader(25), Integer))
    End Sub

    ''' <summary>
    ''' A column whose ordinal is -1 is skipped and keeps its default.
    ''' </summary>
    Public Sub New(drReader As SqlDataReader, oOrdinals As Ordinals)
        If oOrdinals.FieldfldSaleID > -1 Then m_lngfldSaleID = CType(drReader(oOrdinals.FieldfldSaleID), Long)
        If oOrdinals.FieldfldSaleDateTime > -1 Then m_dtfldSaleDateTime = CType(drReader(oOrdinals.FieldfldSaleDateTime), Date)
        If oOrdinals.FieldfldOperatorCode > -1 Then m_shtfldOperatorCode = If(drReader.IsDBNull(oOrdinals.FieldfldOperatorCode), New Nullable(Of Short), CType(drReader(oOrdinals.FieldfldOperatorCode), Short))
        If oOrdinals.FieldfldCustomerID > -1 Then m_lngfldCustomerID = CType(drReader(oOrdinals.FieldfldCustomerID), Long)
        If oOrdinals.FieldfldSaleMoneyReceived > -1 Then m_decfldSaleMoneyReceived = CType(drReader(oOrdinals.FieldfldSaleMoneyReceived), Decimal)
        If oOrdinals.FieldfldDiscountResonID > -1 Then m_lngfldDiscountResonID = If(drReader.IsDBNull(oOrdinals.FieldfldDiscountResonID), New Nullable(Of Long), CType(drReader(oOrdinals.FieldfldDiscountResonID), Long))
        If oOrdinals.FieldfldDiscountTypeID > -1 Then m_lngfldDiscountTypeID = If(drReader.IsDBNull(oOrdinals.FieldfldDiscountTypeID), New Nullable(Of Long), CType(drReader(oOrdinals.FieldfldDiscountTypeID), Long))
        If oOrdinals.FieldfldSaleDiscount > -1 Then m_decfldSaleDiscount = If(drReader.IsDBNull(oOrdinals.FieldfldSaleDiscount), New Nullable(Of Decimal), CType(drReader(oOrdinals.FieldfldSaleDiscount), Decimal))
        If oOrdinals.FieldfldSaleInvoiceNumber > -1 Then m_strfldSaleInvoiceNumber = If(drReader.IsDBNull(oOrdinals.FieldfldSaleInvoiceNumber), Nothing, CType(drReader(oOrdinals.FieldfldSaleInvoiceNumber), String))
        If oOrdinals.FieldfldSaleMarkDown > -1 Then m_decfldSaleMarkDown = If(drReader.IsDBNull(oOrdinals.FieldfldSaleMarkDown), New Nullable(Of Decimal), CType(drReader(oOrdinals.FieldfldSaleMarkDown), Decimal))
        If oOrdinals.FieldfldSaleComputerName > -1 Then m_strfldSaleComputerName = If(drReader.IsDBNull(oOrdinals.FieldfldSaleComputerName), Nothing, CType(drReader(oOrdinals.FieldfldSaleComputerName), String))
        If oOrdinals.FieldfldSalesShiftID > -1 Then m_lngfldSalesShiftID = If(drReader.IsDBNull(oOrdinals.FieldfldSalesShiftID), New Nullable(Of Long), CType(drReader(oOrdinals.FieldfldSalesShiftID), Long))
        If oOrdinals.FieldfldSaleGrandTotalEx > -1 Then m_decfldSaleGrandTotalEx = If(drReader.IsDBNull(oOrdinals.FieldfldSaleGrandTotalEx), New Nullable(Of Decimal), CType(drReader(oOrdinals.FieldfldSaleGrandTotalEx), Decimal))
        If oOrdinals.FieldfldSaleHoldComment > -1 Then m_strfldSaleHoldComment = If(drReader.IsDBNull(oOrdinals.FieldfldSaleHoldComment), Nothing, CType(drReader(oOrdinals.FieldfldSaleHoldComment), String))
        If oOrdinals.FieldfldSaledHold > -1 Then m_blnfldSaledHold = If(drReader.IsDBNull(oOrdinals.FieldfldSaledHold), New Nullable(Of Boolean), CType(drReader(oOrdinals.FieldfldSaledHold), Boolean))
        If oOrdinals.FieldfldSalePostcode > -1 Then m_strfldSalePostcode = If(drReader.IsDBNull(oOrdinals.FieldfldSalePostcode), Nothing, CType(drReader(oOrdinals.FieldfldSalePostcode), String))
        If oOrdinals.FieldfldSaleComplete > -1 Then m_blnfldSaleComplete = If(drReader.IsDBNull(oOrdinals.FieldfldSaleComplete), New Nullable(Of Boolean), CType(drReader(oOrdinals.FieldfldSaleComplete), Boolean))
        If oOrdinals.FieldfldSaleInTender > -1 Then m_strfldSaleInTender = If(drReader.IsDBNull(oOrdinals.FieldfldSaleInTender), Nothing, CType(drReader(oOrdinals.FieldfldSaleInTender), String))
        If oOrdinals.FieldfldSaleTaxTotal > -1 Then m_decfldSaleTaxTotal = If(drReader.IsDBNull(oOrdinals.FieldfldSaleTaxTotal), New Nullable(Of Decimal), CType(drReader(oOrdinals.FieldfldSaleTaxTotal), Decimal))
        If oOrdinals.FieldfldSaleExported > -1 Then m_blnfldSaleExported = If(drReader.IsDBNull(oOrdinals.FieldfldSaleExported), New Nullable(Of Boolean), CType(drReader(oOrdinals.FieldfldSaleExported), Boolean))
        If oOrdinals.FieldSaleNotes > -1 Then m_strSaleNotes = If(drReader.IsDBNull(oOrdinals.FieldSaleNotes), Nothing, CType(drReader(oOrdinals.FieldSaleNotes), String))
        If oOrdinals.FieldSaleInTenderTimestampUtc > -1 Then m_dtSaleInTenderTimestampUtc = If(drReader.IsDBNull(oOrdinals.FieldSaleInTenderTimestampUtc), New Nullable(Of Date), CType(drReader(oOrdinals.FieldSaleInTenderTimestampUtc), Date))
        If oOrdinals.FieldTableID > -1 Then m_gTableID = If(drReader.IsDBNull(oOrdinals.FieldTableID), New Nullable(Of Guid), CType(drReader(oOrdinals.FieldTableID), Guid))
        If oOrdinals.FieldLoyaltyCardID > -1 Then m_gLoyaltyCardID = If(drReader.IsDBNull(oOrdinals.FieldLoyaltyCardID), New Nullable(Of Guid), CType(drReader(oOrdinals.FieldLoyaltyCardID), Guid))
        If oOrdinals.FieldLastExportError > -1 Then m_strLastExportError = If(drReader.IsDBNull(oOrdinals.FieldLastExportError), Nothing, CType(drReader(oOrdinals.FieldLastExportError), String))
        If oOrdinals.FieldSmsOrderID > -1 Then m_intSmsOrderID = If(drReader.IsDBNull(oOrdinals.FieldSmsOrderID), New Nullable(Of Integer), CType(drReader(oOrdinals.FieldSmsOrderID), Integer))
    End Sub
#End Region

#Region "Helper Classes"

    Public NotInheritable Class Ordinals
        Public FieldfldSaleID As Integer
        Public FieldfldSaleDateTime As Integer
        Public FieldfldOperatorCode As Integer
        Public FieldfldCustomerID As Integer
        Public FieldfldSaleMoneyReceived As Integer
        Public FieldfldDiscountResonID As Integer
        Public FieldfldDiscountTypeID As Integer
        Public FieldfldSaleDiscount As Integer
        Public FieldfldSaleInvoiceNumber As Integer
        Public FieldfldSaleMarkDown As Integer
        Public FieldfldSaleComputerName As Integer
        Public FieldfldSalesShiftID As Integer
        Public FieldfldSaleGrandTotalEx As Integer
        Public FieldfldSaleHoldComment As Integer
        Public FieldfldSaledHold As Integer
        Public FieldfldSalePostcode As Integer
        Public FieldfldSaleComplete As Integer
        Public FieldfldSaleInTender As Integer
        Public FieldfldSaleTaxTotal As Integer
        Public FieldfldSaleExported As Integer
        Public FieldSaleNotes As Integer
        Public FieldSaleInTenderTimestampUtc As Integer
        Public FieldTableID As Integer
        Public FieldLoyaltyCardID As Integer
        Public FieldLastExportError As Integer
        Public FieldSmsOrderID As Integer

        Public Sub New(drReader As SqlDataReader, Optional strFieldPrefix As String = Nothing)
            Dim lstFields As New List(Of String)
            For intField As Integer = 0 To drReader.FieldCount - 1
                lstFields.Add(drReader.GetName(intField).ToLower())
            Next
            Me.FieldfldSaleID = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldSaleID").ToLower())
            Me.FieldfldSaleDateTime = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldSaleDateTime").ToLower())
            Me.FieldfldOperatorCode = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldOperatorCode").ToLower())
            Me.FieldfldCustomerID = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldCustomerID").ToLower())
            Me.FieldfldSaleMoneyReceived = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldSaleMoneyReceived").ToLower())
            Me.FieldfldDiscountResonID = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldDiscountResonID").ToLower())
            Me.FieldfldDiscountTypeID = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldDiscountTypeID").ToLower())
            Me.FieldfldSaleDiscount = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldSaleDiscount").ToLower())
            Me.FieldfldSaleInvoiceNumber = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldSaleInvoiceNumber").ToLower())
            Me.FieldfldSaleMarkDown = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldSaleMarkDown").ToLower())
            Me.FieldfldSaleComputerName = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldSaleComputerName").ToLower())
            Me.FieldfldSalesShiftID = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldSalesShiftID").ToLower())
            Me.FieldfldSaleGrandTotalEx = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldSaleGrandTotalEx").ToLower())
            Me.FieldfldSaleHoldComment = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldSaleHoldComment").ToLower())
            Me.FieldfldSaledHold = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldSaledHold").ToLower())
            Me.FieldfldSalePostcode = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldSalePostcode").ToLower())
            Me.FieldfldSaleComplete = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldSaleComplete").ToLower())
            Me.FieldfldSaleInTender = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldSaleInTender").ToLower())
            Me.FieldfldSaleTaxTotal = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldSaleTaxTotal").ToLower())
            Me.FieldfldSaleExported = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldSaleExported").ToLower())
            Me.FieldSaleNotes = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "SaleNotes").ToLower())
            Me.FieldSaleInTenderTimestampUtc = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "SaleInTenderTimestampUtc").ToLower())
            Me.FieldTableID = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "TableID").ToLower())
            Me.FieldLoyaltyCardID = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "LoyaltyCardID").ToLower())
            Me.FieldLastExportError = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "LastExportError").ToLower())
            Me.FieldSmsOrderID = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "SmsOrderID").ToLower())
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
        scCommand.Parameters(0).Value = m_dtfldSaleDateTime
        scCommand.Parameters(1).Value = If(m_shtfldOperatorCode.HasValue, CType(m_shtfldOperatorCode.Value, Object), DBNull.Value)
        scCommand.Parameters(2).Value = m_lngfldCustomerID
        scCommand.Parameters(3).Value = m_decfldSaleMoneyReceived
        scCommand.Parameters(4).Value = If(m_lngfldDiscountResonID.HasValue, CType(m_lngfldDiscountResonID.Value, Object), DBNull.Value)
        scCommand.Parameters(5).Value = If(m_lngfldDiscountTypeID.HasValue, CType(m_lngfldDiscountTypeID.Value, Object), DBNull.Value)
        scCommand.Parameters(6).Value = If(m_decfldSaleDiscount.HasValue, CType(m_decfldSaleDiscount.Value, Object), DBNull.Value)
        scCommand.Parameters(7).Value = If(m_strfldSaleInvoiceNumber, DBNull.Value)
        scCommand.Parameters(8).Value = If(m_decfldSaleMarkDown.HasValue, CType(m_decfldSaleMarkDown.Value, Object), DBNull.Value)
        scCommand.Parameters(9).Value = If(m_strfldSaleComputerName, DBNull.Value)
        scCommand.Parameters(10).Value = If(m_lngfldSalesShiftID.HasValue, CType(m_lngfldSalesShiftID.Value, Object), DBNull.Value)
        scCommand.Parameters(11).Value = If(m_decfldSaleGrandTotalEx.HasValue, CType(m_decfldSaleGrandTotalEx.Value, Object), DBNull.Value)
        scCommand.Parameters(12).Value = If(m_strfldSaleHoldComment, DBNull.Value)
        scCommand.Parameters(13).Value = If(m_blnfldSaledHold.HasValue, CType(m_blnfldSaledHold.Value, Object), DBNull.Value)
        scCommand.Parameters(14).Value = If(m_strfldSalePostcode, DBNull.Value)
        scCommand.Parameters(15).Value = If(m_blnfldSaleComplete.HasValue, CType(m_blnfldSaleComplete.Value, Object), DBNull.Value)
        scCommand.Parameters(16).Value = If(m_strfldSaleInTender, DBNull.Value)
        scCommand.Parameters(17).Value = If(m_decfldSaleTaxTotal.HasValue, CType(m_decfldSaleTaxTotal.Value, Object), DBNull.Value)
        scCommand.Parameters(18).Value = If(m_blnfldSaleExported.HasValue, CType(m_blnfldSaleExported.Value, Object), DBNull.Value)
        scCommand.Parameters(19).Value = If(m_strSaleNotes, DBNull.Value)
        scCommand.Parameters(20).Value = If(m_dtSaleInTenderTimestampUtc.HasValue, CType(m_dtSaleInTenderTimestampUtc.Value, Object), DBNull.Value)
        scCommand.Parameters(21).Value = If(m_gTableID.HasValue, CType(m_gTableID.Value, Object), DBNull.Value)
        scCommand.Parameters(22).Value = If(m_gLoyaltyCardID.HasValue, CType(m_gLoyaltyCardID.Value, Object), DBNull.Value)
        scCommand.Parameters(23).Value = If(m_strLastExportError, DBNull.Value)
        scCommand.Parameters(24).Value = If(m_intSmsOrderID.HasValue, CType(m_intSmsOrderID.Value, Object), DBNull.Value)
    End Sub

    Protected Sub SetParamsUpdate(scCommand As SqlCommand)
        scCommand.Parameters(0).Value = m_lngfldSaleID
        scCommand.Parameters(1).Value = m_dtfldSaleDateTime
        scCommand.Parameters(2).Value = If(m_shtfldOperatorCode.HasValue, CType(m_shtfldOperatorCode.Value, Object), DBNull.Value)
        scCommand.Parameters(3).Value = m_lngfldCustomerID
        scCommand.Parameters(4).Value = m_decfldSaleMoneyReceived
        scCommand.Parameters(5).Value = If(m_lngfldDiscountResonID.HasValue, CType(m_lngfldDiscountResonID.Value, Object), DBNull.Value)
        scCommand.Parameters(6).Value = If(m_lngfldDiscountTypeID.HasValue, CType(m_lngfldDiscountTypeID.Value, Object), DBNull.Value)
        scCommand.Parameters(7).Value = If(m_decfldSaleDiscount.HasValue, CType(m_decfldSaleDiscount.Value, Object), DBNull.Value)
        scCommand.Parameters(8).Value = If(m_strfldSaleInvoiceNumber, DBNull.Value)
        scCommand.Parameters(9).Value = If(m_decfldSaleMarkDown.HasValue, CType(m_decfldSaleMarkDown.Value, Object), DBNull.Value)
        scCommand.Parameters(10).Value = If(m_strfldSaleComputerName, DBNull.Value)
        scCommand.Parameters(11).Value = If(m_lngfldSalesShiftID.HasValue, CType(m_lngfldSalesShiftID.Value, Object), DBNull.Value)
        scCommand.Parameters(12).Value = If(m_decfldSaleGrandTotalEx.HasValue, CType(m_decfldSaleGrandTotalEx.Value, Object), DBNull.Value)
        scCommand.Parameters(13).Value = If(m_strfldSaleHoldComment, DBNull.Value)
        scCommand.Parameters(14).Value = If(m_blnfldSaledHold.HasValue, CType(m_blnfldSaledHold.Value, Object), DBNull.Value)
        scCommand.Parameters(15).Value = If(m_strfldSalePostcode, DBNull.Value)
        scCommand.Parameters(16).Value = If(m_blnfldSaleComplete.HasValue, CType(m_blnfldSaleComplete.Value, Object), DBNull.Value)
        scCommand.Parameters(17).Value = If(m_strfldSaleInTender, DBNull.Value)
        scCommand.Parameters(18).Value = If(m_decfldSaleTaxTotal.HasValue, CType(m_decfldSaleTaxTotal.Value, Object), DBNull.Value)
        scCommand.Parameters(19).Value = If(m_blnfldSaleExported.HasValue, CType(m_blnfldSaleExported.Value, Object), DBNull.Value)
        scCommand.Parameters(20).Value = If(m_strSaleNotes, DBNull.Value)
        scCommand.Parameters(21).Value = If(m_dtSaleInTenderTimestampUtc.HasValue, CType(m_dtSaleInTenderTimestampUtc.Value, Object), DBNull.Value)
        scCommand.Parameters(22).Value = If(m_gTableID.HasValue, CType(m_gTableID.Value, Object), DBNull.Value)
        scCommand.Parameters(23).Value = If(m_gLoyaltyCardID.HasValue, CType(m_gLoyaltyCardID.Value, Object), DBNull.Value)
        scCommand.Parameters(24).Value = If(m_strLastExportError, DBNull.Value)
        scCommand.Parameters(25).Value = If(m_intSmsOrderID.HasValue, CType(m_intSmsOrderID.Value, Object), DBNull.Value)
    End Sub

    Protected Sub SetParamsDelete(scCommand As SqlCommand)
        scCommand.Parameters(0).Value = m_lngfldSaleID
    End Sub

    Protected Sub SetRowMerge(drRow As DataRow)
        drRow(0) = m_lngfldSaleID
        drRow(1) = m_dtfldSaleDateTime
        drRow(2) = If(m_shtfldOperatorCode.HasValue, CType(m_shtfldOperatorCode.Value, Object), DBNull.Value)
        drRow(3) = m_lngfldCustomerID
        drRow(4) = m_decfldSaleMoneyReceived
        drRow(5) = If(m_lngfldDiscountResonID.HasValue, CType(m_lngfldDiscountResonID.Value, Object), DBNull.Value)
        drRow(6) = If(m_lngfldDiscountTypeID.HasValue, CType(m_lngfldDiscountTypeID.Value, Object), DBNull.Value)
        drRow(7) = If(m_decfldSaleDiscount.HasValue, CType(m_decfldSaleDiscount.Value, Object), DBNull.Value)
        drRow(8) = If(m_strfldSaleInvoiceNumber, DBNull.Value)
        drRow(9) = If(m_decfldSaleMarkDown.HasValue, CType(m_decfldSaleMarkDown.Value, Object), DBNull.Value)
        drRow(10) = If(m_strfldSaleComputerName, DBNull.Value)
        drRow(11) = If(m_lngfldSalesShiftID.HasValue, CType(m_lngfldSalesShiftID.Value, Object), DBNull.Value)
        drRow(12) = If(m_decfldSaleGrandTotalEx.HasValue, CType(m_decfldSaleGrandTotalEx.Value, Object), DBNull.Value)
        drRow(13) = If(m_strfldSaleHoldComment, DBNull.Value)
        drRow(14) = If(m_blnfldSaledHold.HasValue, CType(m_blnfldSaledHold.Value, Object), DBNull.Value)
        drRow(15) = If(m_strfldSalePostcode, DBNull.Value)
        drRow(16) = If(m_blnfldSaleComplete.HasValue, CType(m_blnfldSaleComplete.Value, Object), DBNull.Value)
        drRow(17) = If(m_strfldSaleInTender, DBNull.Value)
        drRow(18) = If(m_decfldSaleTaxTotal.HasValue, CType(m_decfldSaleTaxTotal.Value, Object), DBNull.Value)
        drRow(19) = If(m_blnfldSaleExported.HasValue, CType(m_blnfldSaleExported.Value, Object), DBNull.Value)
        drRow(20) = If(m_strSaleNotes, DBNull.Value)
        drRow(21) = If(m_dtSaleInTenderTimestampUtc.HasValue, CType(m_dtSaleInTenderTimestampUtc.Value, Object), DBNull.Value)
        drRow(22) = If(m_gTableID.HasValue, CType(m_gTableID.Value, Object), DBNull.Value)
        drRow(23) = If(m_gLoyaltyCardID.HasValue, CType(m_gLoyaltyCardID.Value, Object), DBNull.Value)
        drRow(24) = If(m_strLastExportError, DBNull.Value)
        drRow(25) = If(m_intSmsOrderID.HasValue, CType(m_intSmsOrderID.Value, Object), DBNull.Value)
        drRow(26) = m_blnIsDirty
    End Sub
#End Region

#Region "Loaders"

    Public Shared Function LoadAll(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As List(Of DbPcsSale)
        Using scCommand As SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
            Return LoadFromCommandList(scCommand)
        End Using
    End Function

    Public Shared Function LoadByID(lngfldSaleID As Long, scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As DbPcsSale
        Using scCommand As SqlCommand = CreateSelect(New String() {"[fldSaleID] = @fldSaleID"}, New SqlParameter() {CreateParam("@fldSaleID", SqlDbType.BigInt, lngfldSaleID)}, Nothing, scConnection, stTransaction)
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
                Using drReader As SqlDataReader = scCommand.ExecuteReader()
                    Try
                        If drReader.Read() Then fldSaleID = drReader(0)
                    Finally
                        drReader.Close()
                    End Try
                End Using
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
    ''' A record that was never saved has no row, so nothing is sent.
    ''' </summary>
    Public Sub Delete(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing)
        If m_blnIsNew Then Return
        Using scCommand As SqlCommand = CreateDelete(scConnection, stTransaction)
            SetParamsDelete(scCommand)
            scCommand.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Only new or dirty records are uploaded; nothing else in the table is touched.
    ''' </summary>
    Public Shared Function Save(lstRecords As List(Of DbPcsSale), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Changes
        Dim llstRecords As New LinkedList(Of DbPcsSale)
        For Each oRecord As DbPcsSale In lstRecords
            If oRecord.m_blnIsNew OrElse oRecord.m_blnIsDirty Then llstRecords.AddLast(oRecord)
        Next
        Return BulkMerge(llstRecords.ToArray(), True, True, False, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Creates #Source, uploads the records, merges them, then drops #Source. Inside a caller's
    ''' transaction the drop is skipped after a failure, which the rollback undoes.
    ''' </summary>
    Protected Shared Function BulkMerge(atRecords As DbPcsSale(), blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, scConnection As SqlConnection, stTransaction As SqlTransaction) As Changes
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

        For Each oRecord As DbPcsSale In atRecords
            oRecord.m_blnIsNew = False
            oRecord.m_blnIsDirty = False
        Next
        Return oChanges
    End Function

    Protected Shared Function ProcessMerge(atRecords As DbPcsSale(), scMerge As SqlCommand) As Changes
        Dim intInserted As Integer
        Dim intUpdated As Integer
        Dim intDeleted As Integer
        Using drChanges As SqlDataReader = scMerge.ExecuteReader()
            Try
                While drChanges.Read()
                    ' A deleted row has no source row, so its index is NULL.
                    If Not drChanges.IsDBNull(2) Then atRecords(CInt(drChanges(2))).fldSaleID = drChanges(0)
                    Select Case CStr(drChanges(1)).ToLowerInvariant()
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

    Protected Shared Sub UploadMergeRecordsToTemp(atRecords As DbPcsSale(), scConnection As SqlConnection, stTransaction As SqlTransaction)
        Using dt As DataTable = CreateBulkMergeTable()
            Dim drRow As DataRow
            For Each oRecord As DbPcsSale In atRecords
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
        Const strSQL As String = "CREATE TABLE [#Source] ([fldSaleID] BIGINT, [fldSaleDateTime] DATETIME, [fldOperatorCode] SMALLINT, [fldCustomerID] BIGINT, [fldSaleMoneyReceived] MONEY, [fldDiscountResonID] BIGINT, [fldDiscountTypeID] BIGINT, [fldSaleDiscount] MONEY, [fldSaleInvoiceNumber] VARCHAR(MAX), [fldSaleMarkDown] MONEY, [fldSaleComputerName] VARCHAR(MAX), [fldSalesShiftID] BIGINT, [fldSaleGrandTotalEx] MONEY, [fldSaleHoldComment] VARCHAR(MAX), [fldSaledHold] BIT, [fldSalePostcode] VARCHAR(MAX), [fldSaleComplete] BIT, [fldSaleInTender] VARCHAR(MAX), [fldSaleTaxTotal] MONEY, [fldSaleExported] BIT, [SaleNotes] VARCHAR(MAX), [SaleInTenderTimestampUtc] DATETIME2(7), [TableID] UNIQUEIDENTIFIER, [LoyaltyCardID] UNIQUEIDENTIFIER, [LastExportError] NVARCHAR(MAX), [SmsOrderID] INT, [__RecordIndex__] BIGINT IDENTITY(0, 1), [__MODIFIED__] BIT NOT NULL)"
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
        Dim dt As New DataTable("Sales")
        dt.Columns.Add("fldSaleID", GetType(Long))
        dt.Columns.Add("fldSaleDateTime", GetType(Date))
        dt.Columns.Add("fldOperatorCode", GetType(Short))
        dt.Columns.Add("fldCustomerID", GetType(Long))
        dt.Columns.Add("fldSaleMoneyReceived", GetType(Decimal))
        dt.Columns.Add("fldDiscountResonID", GetType(Long))
        dt.Columns.Add("fldDiscountTypeID", GetType(Long))
        dt.Columns.Add("fldSaleDiscount", GetType(Decimal))
        dt.Columns.Add("fldSaleInvoiceNumber", GetType(String))
        dt.Columns.Add("fldSaleMarkDown", GetType(Decimal))
        dt.Columns.Add("fldSaleComputerName", GetType(String))
        dt.Columns.Add("fldSalesShiftID", GetType(Long))
        dt.Columns.Add("fldSaleGrandTotalEx", GetType(Decimal))
        dt.Columns.Add("fldSaleHoldComment", GetType(String))
        dt.Columns.Add("fldSaledHold", GetType(Boolean))
        dt.Columns.Add("fldSalePostcode", GetType(String))
        dt.Columns.Add("fldSaleComplete", GetType(Boolean))
        dt.Columns.Add("fldSaleInTender", GetType(String))
        dt.Columns.Add("fldSaleTaxTotal", GetType(Decimal))
        dt.Columns.Add("fldSaleExported", GetType(Boolean))
        dt.Columns.Add("SaleNotes", GetType(String))
        dt.Columns.Add("SaleInTenderTimestampUtc", GetType(Date))
        dt.Columns.Add("TableID", GetType(Guid))
        dt.Columns.Add("LoyaltyCardID", GetType(Guid))
        dt.Columns.Add("LastExportError", GetType(String))
        dt.Columns.Add("SmsOrderID", GetType(Integer))
        dt.Columns.Add(BULK_MERGE_MODIFIED_FLAG_FIELD, GetType(Boolean))
        Return dt
    End Function
#End Region

#Region "Data access helper functions"

    Protected Shared Function LoadFromCommand(scCommand As SqlCommand) As DbPcsSale
        Dim oRecord As DbPcsSale = Nothing
        Using drReader As SqlDataReader = scCommand.ExecuteReader()
            Try
                If drReader.Read() Then oRecord = New DbPcsSale(drReader)
            Finally
                drReader.Close()
            End Try
        End Using
        Return oRecord
    End Function

    Protected Shared Function LoadFromCommandList(scCommand As SqlCommand) As List(Of DbPcsSale)
        Dim lstRecords As New List(Of DbPcsSale)
        Using drReader As SqlDataReader = scCommand.ExecuteReader()
            Try
                While drReader.Read()
                    lstRecords.Add(New DbPcsSale(drReader))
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
        strSQL &= String.Join(", ", EscapedSelectFields) & vbCrLf & "FROM [Sales]"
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
        Const strSQL As String = "DECLARE @Output TABLE([fldSaleID] BIGINT);" & vbCrLf & "INSERT INTO [Sales] ([fldSaleDateTime], [fldOperatorCode], [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSalesShiftID], [fldSaleGrandTotalEx], [fldSaleHoldComment], [fldSaledHold], [fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal], [fldSaleExported], [SaleNotes], [SaleInTenderTimestampUtc], [TableID], [LoyaltyCardID], [LastExportError], [SmsOrderID])" & vbCrLf & "OUTPUT INSERTED.[fldSaleID] INTO @Output" & vbCrLf & "VALUES (@fldSaleDateTime, @fldOperatorCode, @fldCustomerID, @fldSaleMoneyReceived, @fldDiscountResonID, @fldDiscountTypeID, @fldSaleDiscount, @fldSaleInvoiceNumber, @fldSaleMarkDown, @fldSaleComputerName, @fldSalesShiftID, @fldSaleGrandTotalEx, @fldSaleHoldComment, @fldSaledHold, @fldSalePostcode, @fldSaleComplete, @fldSaleInTender, @fldSaleTaxTotal, @fldSaleExported, @SaleNotes, @SaleInTenderTimestampUtc, @TableID, @LoyaltyCardID, @LastExportError, @SmsOrderID);" & vbCrLf & "SELECT * FROM @Output"
        Dim scCommand As New SqlCommand(strSQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
        scCommand.Parameters.Add("@fldSaleDateTime", SqlDbType.DateTime)
        scCommand.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt)
        scCommand.Parameters.Add("@fldCustomerID", SqlDbType.BigInt)
        scCommand.Parameters.Add("@fldSaleMoneyReceived", SqlDbType.Money)
        scCommand.Parameters.Add("@fldDiscountResonID", SqlDbType.BigInt)
        scCommand.Parameters.Add("@fldDiscountTypeID", SqlDbType.BigInt)
        scCommand.Parameters.Add("@fldSaleDiscount", SqlDbType.Money)
        scCommand.Parameters.Add("@fldSaleInvoiceNumber", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldSaleMarkDown", SqlDbType.Money)
        scCommand.Parameters.Add("@fldSaleComputerName", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt)
        scCommand.Parameters.Add("@fldSaleGrandTotalEx", SqlDbType.Money)
        scCommand.Parameters.Add("@fldSaleHoldComment", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldSaledHold", SqlDbType.Bit)
        scCommand.Parameters.Add("@fldSalePostcode", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldSaleComplete", SqlDbType.Bit)
        scCommand.Parameters.Add("@fldSaleInTender", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldSaleTaxTotal", SqlDbType.Money)
        scCommand.Parameters.Add("@fldSaleExported", SqlDbType.Bit)
        scCommand.Parameters.Add("@SaleNotes", SqlDbType.VarChar)
        scCommand.Parameters.Add("@SaleInTenderTimestampUtc", SqlDbType.DateTime2)
        scCommand.Parameters.Add("@TableID", SqlDbType.UniqueIdentifier)
        scCommand.Parameters.Add("@LoyaltyCardID", SqlDbType.UniqueIdentifier)
        scCommand.Parameters.Add("@LastExportError", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@SmsOrderID", SqlDbType.Int)
        Return scCommand
    End Function

    Protected Shared Function CreateUpdate(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Const strSQL As String = "UPDATE [Sales]" & vbCrLf & "SET [fldSaleDateTime] = @fldSaleDateTime, [fldOperatorCode] = @fldOperatorCode, [fldCustomerID] = @fldCustomerID, [fldSaleMoneyReceived] = @fldSaleMoneyReceived, [fldDiscountResonID] = @fldDiscountResonID, [fldDiscountTypeID] = @fldDiscountTypeID, [fldSaleDiscount] = @fldSaleDiscount, [fldSaleInvoiceNumber] = @fldSaleInvoiceNumber, [fldSaleMarkDown] = @fldSaleMarkDown, [fldSaleComputerName] = @fldSaleComputerName, [fldSalesShiftID] = @fldSalesShiftID, [fldSaleGrandTotalEx] = @fldSaleGrandTotalEx, [fldSaleHoldComment] = @fldSaleHoldComment, [fldSaledHold] = @fldSaledHold, [fldSalePostcode] = @fldSalePostcode, [fldSaleComplete] = @fldSaleComplete, [fldSaleInTender] = @fldSaleInTender, [fldSaleTaxTotal] = @fldSaleTaxTotal, [fldSaleExported] = @fldSaleExported, [SaleNotes] = @SaleNotes, [SaleInTenderTimestampUtc] = @SaleInTenderTimestampUtc, [TableID] = @TableID, [LoyaltyCardID] = @LoyaltyCardID, [LastExportError] = @LastExportError, [SmsOrderID] = @SmsOrderID" & vbCrLf & "WHERE ([fldSaleID] = @fldSaleID)"
        Dim scCommand As New SqlCommand(strSQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
        scCommand.Parameters.Add("@fldSaleID", SqlDbType.BigInt)
        scCommand.Parameters.Add("@fldSaleDateTime", SqlDbType.DateTime)
        scCommand.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt)
        scCommand.Parameters.Add("@fldCustomerID", SqlDbType.BigInt)
        scCommand.Parameters.Add("@fldSaleMoneyReceived", SqlDbType.Money)
        scCommand.Parameters.Add("@fldDiscountResonID", SqlDbType.BigInt)
        scCommand.Parameters.Add("@fldDiscountTypeID", SqlDbType.BigInt)
        scCommand.Parameters.Add("@fldSaleDiscount", SqlDbType.Money)
        scCommand.Parameters.Add("@fldSaleInvoiceNumber", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldSaleMarkDown", SqlDbType.Money)
        scCommand.Parameters.Add("@fldSaleComputerName", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt)
        scCommand.Parameters.Add("@fldSaleGrandTotalEx", SqlDbType.Money)
        scCommand.Parameters.Add("@fldSaleHoldComment", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldSaledHold", SqlDbType.Bit)
        scCommand.Parameters.Add("@fldSalePostcode", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldSaleComplete", SqlDbType.Bit)
        scCommand.Parameters.Add("@fldSaleInTender", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldSaleTaxTotal", SqlDbType.Money)
        scCommand.Parameters.Add("@fldSaleExported", SqlDbType.Bit)
        scCommand.Parameters.Add("@SaleNotes", SqlDbType.VarChar)
        scCommand.Parameters.Add("@SaleInTenderTimestampUtc", SqlDbType.DateTime2)
        scCommand.Parameters.Add("@TableID", SqlDbType.UniqueIdentifier)
        scCommand.Parameters.Add("@LoyaltyCardID", SqlDbType.UniqueIdentifier)
        scCommand.Parameters.Add("@LastExportError", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@SmsOrderID", SqlDbType.Int)
        Return scCommand
    End Function

    Protected Shared Function CreateDelete(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Const strSQL As String = "DELETE FROM [Sales]" & vbCrLf & "WHERE ([fldSaleID] = @fldSaleID)"
        Dim scCommand As New SqlCommand(strSQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
        scCommand.Parameters.Add("@fldSaleID", SqlDbType.BigInt)
        Return scCommand
    End Function

    ''' <summary>
    ''' Rows pair on the key. A matched row is updated only when its __MODIFIED__ flag is set, and
    ''' with delete on, every row missing from #Source is removed.
    ''' </summary>
    Protected Shared Function CreateBulkMerge(blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Dim strSQL As String = "DECLARE @Output TABLE([fldSaleID] BIGINT, [__Action__] NVARCHAR(10), [__RecordIndex__] BIGINT);" & vbCrLf
        strSQL &= "MERGE INTO [Sales] AS d" & vbCrLf & "USING [#Source] AS s" & vbCrLf & "ON (d.[fldSaleID] = s.[fldSaleID])" & vbCrLf
        If blnInsert Then
            strSQL &= "WHEN NOT MATCHED BY TARGET" & vbCrLf & "    THEN INSERT ([fldSaleDateTime], [fldOperatorCode], [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSalesShiftID], [fldSaleGrandTotalEx], [fldSaleHoldComment], [fldSaledHold], [fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal], [fldSaleExported], [SaleNotes], [SaleInTenderTimestampUtc], [TableID], [LoyaltyCardID], [LastExportError], [SmsOrderID])" & vbCrLf & "    VALUES (s.[fldSaleDateTime], s.[fldOperatorCode], s.[fldCustomerID], s.[fldSaleMoneyReceived], s.[fldDiscountResonID], s.[fldDiscountTypeID], s.[fldSaleDiscount], s.[fldSaleInvoiceNumber], s.[fldSaleMarkDown], s.[fldSaleComputerName], s.[fldSalesShiftID], s.[fldSaleGrandTotalEx], s.[fldSaleHoldComment], s.[fldSaledHold], s.[fldSalePostcode], s.[fldSaleComplete], s.[fldSaleInTender], s.[fldSaleTaxTotal], s.[fldSaleExported], s.[SaleNotes], s.[SaleInTenderTimestampUtc], s.[TableID], s.[LoyaltyCardID], s.[LastExportError], s.[SmsOrderID])" & vbCrLf
        End If
        If blnDelete Then
            strSQL &= "WHEN NOT MATCHED BY SOURCE" & vbCrLf & "    THEN DELETE" & vbCrLf
        End If
        If blnUpdate Then
            strSQL &= "WHEN MATCHED AND [" & BULK_MERGE_MODIFIED_FLAG_FIELD & "] = 1" & vbCrLf & "    THEN UPDATE SET d.[fldSaleDateTime] = s.[fldSaleDateTime], d.[fldOperatorCode] = s.[fldOperatorCode], d.[fldCustomerID] = s.[fldCustomerID], d.[fldSaleMoneyReceived] = s.[fldSaleMoneyReceived], d.[fldDiscountResonID] = s.[fldDiscountResonID], d.[fldDiscountTypeID] = s.[fldDiscountTypeID], d.[fldSaleDiscount] = s.[fldSaleDiscount], d.[fldSaleInvoiceNumber] = s.[fldSaleInvoiceNumber], d.[fldSaleMarkDown] = s.[fldSaleMarkDown], d.[fldSaleComputerName] = s.[fldSaleComputerName], d.[fldSalesShiftID] = s.[fldSalesShiftID], d.[fldSaleGrandTotalEx] = s.[fldSaleGrandTotalEx], d.[fldSaleHoldComment] = s.[fldSaleHoldComment], d.[fldSaledHold] = s.[fldSaledHold], d.[fldSalePostcode] = s.[fldSalePostcode], d.[fldSaleComplete] = s.[fldSaleComplete], d.[fldSaleInTender] = s.[fldSaleInTender], d.[fldSaleTaxTotal] = s.[fldSaleTaxTotal], d.[fldSaleExported] = s.[fldSaleExported], d.[SaleNotes] = s.[SaleNotes], d.[SaleInTenderTimestampUtc] = s.[SaleInTenderTimestampUtc], d.[TableID] = s.[TableID], d.[LoyaltyCardID] = s.[LoyaltyCardID], d.[LastExportError] = s.[LastExportError], d.[SmsOrderID] = s.[SmsOrderID]" & vbCrLf
        End If
        strSQL &= "OUTPUT INSERTED.[fldSaleID], $action, s.[__RecordIndex__] INTO @Output;" & vbCrLf
        strSQL &= "SELECT * FROM @Output"
        Return New SqlCommand(strSQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
    End Function
#End Region

#Region "Selector Methods"
    Public Shared Function LoadAllHeldSales(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As List(Of DbPcsSale)
        Using scCommand As SqlCommand = CreateSelect(New String() {"[fldSaledHold] = 1", "[fldSaleComplete] = 0"}, Nothing, New String() {"[fldSaleDateTime] ASC"}, scConnection, stTransaction)
            Return LoadFromCommandList(scCommand)
        End Using
    End Function
    Public Shared Function LoadSalesForDay(dtDate As Date, scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As List(Of DbPcsSale)
        Using scCommand As SqlCommand = CreateSelect(New String() {"[fldSaleComplete] = 1", "[fldSaleDateTime] >= @Date", "[fldSaleDateTime] < @Date2"}, New SqlParameter() {CreateParam("@Date", SqlDbType.DateTime, dtDate.Date), CreateParam("@Date2", SqlDbType.DateTime, dtDate.Date.AddDays(1))}, New String() {"[fldSaleDateTime] DESC"}, scConnection, stTransaction)
            Return LoadFromCommandList(scCommand)
        End Using
    End Function

    ' An open sale is neither held nor complete.
    Public Shared Function GetIncompleteSalesForShift(lngShiftID As Long, scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As List(Of Long)
        Dim lstIDs As New List(Of Long)
        Using scCommand As New SqlCommand("SELECT [fldSaleID] FROM [Sales] WHERE [fldSalesShiftID] = @fldSalesShiftID AND [fldSaledHold] = 0 AND [fldSaleComplete] = 0 ORDER BY [fldSaleID]", scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
            scCommand.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = lngShiftID
            Using drReader As SqlDataReader = scCommand.ExecuteReader()
                While drReader.Read()
                    lstIDs.Add(CLng(drReader(0)))
                End While
            End Using
        End Using
        Return lstIDs
    End Function

    ' Only sales in shifts not yet closed.
    Public Shared Function GetIncompleteSalesForOperator(shtOperatorCode As Short, scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As List(Of Long)
        Dim lstIDs As New List(Of Long)
        Using scCommand As New SqlCommand("SELECT s.[fldSaleID] FROM [Sales] s INNER JOIN [SalesShift] ss ON s.[fldSalesShiftID] = ss.[fldSalesShiftID] WHERE ss.[fldSalesShiftClosed] = 0 AND s.[fldSaledHold] = 0 AND s.[fldSaleComplete] = 0 AND s.[fldOperatorCode] = @OperatorCode ORDER BY s.[fldSaleID]", scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
            scCommand.Parameters.Add("@OperatorCode", SqlDbType.SmallInt).Value = shtOperatorCode
            Using drReader As SqlDataReader = scCommand.ExecuteReader()
                While drReader.Read()
                    lstIDs.Add(CLng(drReader(0)))
                End While
            End Using
        End Using
        Return lstIDs
    End Function

    Public Shared Function GetSaleIDsForTables(scConnection As SqlConnection) As Dictionary(Of Guid, Long)
        Return clsDbSales.GetSaleIDsForTables(scConnection)
    End Function

    Public Shared Function QuerySaleExistsAndIsNotComplete(lngSaleID As Long, scConnection As SqlConnection) As Boolean
        Return clsDbSales.QuerySaleExistsAndIsNotComplete(scConnection, lngSaleID)
    End Function

    ''' <summary>
    ''' The sale's ex-tax grand total; 0 when there is no such sale or the total is NULL.
    ''' </summary>
    Public Shared Function GetSaleTotal(lngSaleID As Long, scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Decimal
        Using scCommand As New SqlCommand("SELECT [fldSaleGrandTotalEx] FROM [Sales] WHERE [fldSaleID] = @fldSaleID", scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
            scCommand.Parameters.Add("@fldSaleID", SqlDbType.BigInt).Value = lngSaleID
            Dim objTotal As Object = scCommand.ExecuteScalar()
            Return If(objTotal Is Nothing OrElse TypeOf objTotal Is DBNull, 0D, CDec(objTotal))
        End Using
    End Function
#End Region

End Class
