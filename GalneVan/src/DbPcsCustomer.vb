Imports System.Data.SqlClient
Imports System.ComponentModel

''' <summary>
''' One row of [Customer]. New objects are new, loaded ones are clean, and every setter but the
''' key's marks the record dirty. The shared Save moves a list through the temp table #Source.
''' </summary>
Public Class DbPcsCustomer
    Implements INotifyPropertyChanged

    Public Const SQLTIMEOUT As Integer = 30
    Protected Const BULK_MERGE_MODIFIED_FLAG_FIELD As String = "__MODIFIED__"

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

#Region "Fields"
    Private m_lngfldCustomerID As Long
    Private m_strfldCustomerCode As String
    Private m_strfldCustomerName As String
    Private m_strfldCustomerAddress As String
    Private m_strfldCustomerCity As String
    Private m_strfldCustomerState As String
    Private m_strfldCustomerPostcode As String
    Private m_strfldCustomerTel As String
    Private m_strfldCustomerFax As String
    Private m_strfldCustomerEmail As String
    Private m_strfldCustomerWeb As String
    Private m_strfldCustomerABN As String
    Private m_strfldCustomerContact1 As String
    Private m_strfldCustomerContact2 As String
    Private m_blnfldCustomerActive As Nullable(Of Boolean)
    Private m_lngfldCustomerPoints As Nullable(Of Long)
    Private m_blnIsPosCustomer As Nullable(Of Boolean)
    Private m_lngPosDiscountTypeID As Nullable(Of Long)
    Private m_lngPosDiscountReasonID As Nullable(Of Long)
    Private m_strCustomerAccountingCode As String

    Private m_blnIsNew As Boolean
    Private m_blnIsDirty As Boolean

    Public Shared ReadOnly EscapedSelectFields As String() = New String() {"[fldCustomerID]", "[fldCustomerCode]", "[fldCustomerName]", "[fldCustomerAddress]", "[fldCustomerCity]", "[fldCustomerState]", "[fldCustomerPostcode]", "[fldCustomerTel]", "[fldCustomerFax]", "[fldCustomerEmail]", "[fldCustomerWeb]", "[fldCustomerABN]", "[fldCustomerContact1]", "[fldCustomerContact2]", "[fldCustomerActive]", "[fldCustomerPoints]", "[IsPosCustomer]", "[PosDiscountTypeID]", "[PosDiscountReasonID]", "[CustomerAccountingCode]"}
#End Region

#Region "Properties"

    Public Property fldCustomerID As Long
        Get
            Return m_lngfldCustomerID
        End Get
        Set(value As Long)
            If Object.Equals(m_lngfldCustomerID, value) Then Return
            m_lngfldCustomerID = value
            RaisePropertyChanged("fldCustomerID")
        End Set
    End Property

    Public Property fldCustomerCode As String
        Get
            Return m_strfldCustomerCode
        End Get
        Set(value As String)
            If Object.Equals(m_strfldCustomerCode, value) Then Return
            m_strfldCustomerCode = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldCustomerCode")
        End Set
    End Property

    Public Property fldCustomerName As String
        Get
            Return m_strfldCustomerName
        End Get
        Set(value As String)
            If Object.Equals(m_strfldCustomerName, value) Then Return
            m_strfldCustomerName = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldCustomerName")
        End Set
    End Property

    Public Property fldCustomerAddress As String
        Get
            Return m_strfldCustomerAddress
        End Get
        Set(value As String)
            If Object.Equals(m_strfldCustomerAddress, value) Then Return
            m_strfldCustomerAddress = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldCustomerAddress")
        End Set
    End Property

    Public Property fldCustomerCity As String
        Get
            Return m_strfldCustomerCity
        End Get
        Set(value As String)
            If Object.Equals(m_strfldCustomerCity, value) Then Return
            m_strfldCustomerCity = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldCustomerCity")
        End Set
    End Property

    Public Property fldCustomerState As String
        Get
            Return m_strfldCustomerState
        End Get
        Set(value As String)
            If Object.Equals(m_strfldCustomerState, value) Then Return
            m_strfldCustomerState = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldCustomerState")
        End Set
    End Property

    Public Property fldCustomerPostcode As String
        Get
            Return m_strfldCustomerPostcode
        End Get
        Set(value As String)
            If Object.Equals(m_strfldCustomerPostcode, value) Then Return
            m_strfldCustomerPostcode = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldCustomerPostcode")
        End Set
    End Property

    Public Property fldCustomerTel As String
        Get
            Return m_strfldCustomerTel
        End Get
        Set(value As String)
            If Object.Equals(m_strfldCustomerTel, value) Then Return
            m_strfldCustomerTel = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldCustomerTel")
        End Set
    End Property

    Public Property fldCustomerFax As String
        Get
            Return m_strfldCustomerFax
        End Get
        Set(value As String)
            If Object.Equals(m_strfldCustomerFax, value) Then Return
            m_strfldCustomerFax = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldCustomerFax")
        End Set
    End Property

    Public Property fldCustomerEmail As String
        Get
            Return m_strfldCustomerEmail
        End Get
        Set(value As String)
            If Object.Equals(m_strfldCustomerEmail, value) Then Return
            m_strfldCustomerEmail = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldCustomerEmail")
        End Set
    End Property

    Public Property fldCustomerWeb As String
        Get
            Return m_strfldCustomerWeb
        End Get
        Set(value As String)
            If Object.Equals(m_strfldCustomerWeb, value) Then Return
            m_strfldCustomerWeb = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldCustomerWeb")
        End Set
    End Property

    Public Property fldCustomerABN As String
        Get
            Return m_strfldCustomerABN
        End Get
        Set(value As String)
            If Object.Equals(m_strfldCustomerABN, value) Then Return
            m_strfldCustomerABN = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldCustomerABN")
        End Set
    End Property

    Public Property fldCustomerContact1 As String
        Get
            Return m_strfldCustomerContact1
        End Get
        Set(value As String)
            If Object.Equals(m_strfldCustomerContact1, value) Then Return
            m_strfldCustomerContact1 = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldCustomerContact1")
        End Set
    End Property

    Public Property fldCustomerContact2 As String
        Get
            Return m_strfldCustomerContact2
        End Get
        Set(value As String)
            If Object.Equals(m_strfldCustomerContact2, value) Then Return
            m_strfldCustomerContact2 = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldCustomerContact2")
        End Set
    End Property

    Public Property fldCustomerActive As Nullable(Of Boolean)
        Get
            Return m_blnfldCustomerActive
        End Get
        Set(value As Nullable(Of Boolean))
            If Object.Equals(m_blnfldCustomerActive, value) Then Return
            m_blnfldCustomerActive = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldCustomerActive")
        End Set
    End Property

    Public Property fldCustomerPoints As Nullable(Of Long)
        Get
            Return m_lngfldCustomerPoints
        End Get
        Set(value As Nullable(Of Long))
            If Object.Equals(m_lngfldCustomerPoints, value) Then Return
            m_lngfldCustomerPoints = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldCustomerPoints")
        End Set
    End Property

    Public Property IsPosCustomer As Nullable(Of Boolean)
        Get
            Return m_blnIsPosCustomer
        End Get
        Set(value As Nullable(Of Boolean))
            If Object.Equals(m_blnIsPosCustomer, value) Then Return
            m_blnIsPosCustomer = value
            m_blnIsDirty = True
            RaisePropertyChanged("IsPosCustomer")
        End Set
    End Property

    Public Property PosDiscountTypeID As Nullable(Of Long)
        Get
            Return m_lngPosDiscountTypeID
        End Get
        Set(value As Nullable(Of Long))
            If Object.Equals(m_lngPosDiscountTypeID, value) Then Return
            m_lngPosDiscountTypeID = value
            m_blnIsDirty = True
            RaisePropertyChanged("PosDiscountTypeID")
        End Set
    End Property

    Public Property PosDiscountReasonID As Nullable(Of Long)
        Get
            Return m_lngPosDiscountReasonID
        End Get
        Set(value As Nullable(Of Long))
            If Object.Equals(m_lngPosDiscountReasonID, value) Then Return
            m_lngPosDiscountReasonID = value
            m_blnIsDirty = True
            RaisePropertyChanged("PosDiscountReasonID")
        End Set
    End Property

    Public Property CustomerAccountingCode As String
        Get
            Return m_strCustomerAccountingCode
        End Get
        Set(value As String)
            If Object.Equals(m_strCustomerAccountingCode, value) Then Return
            m_strCustomerAccountingCode = value
            m_blnIsDirty = True
            RaisePropertyChanged("CustomerAccountingCode")
        End Set
    End Property
#End Region

#Region "Constructors"

    ''' <summary>
    ''' A customer made at the till is active: its creators add it to the cache of active customers.
    ''' </summary>
    Public Sub New()
        m_blnIsNew = True
        m_blnfldCustomerActive = True
    End Sub

    ''' <summary>
    ''' Reads by position, in the order of EscapedSelectFields.
    ''' </summary>
    Protected Sub New(drReader As SqlDataReader)
        m_lngfldCustomerID = CType(drReader(0), Long)
        m_strfldCustomerCode = If(drReader.IsDBNull(1), Nothing, CType(drReader(1), String))
        m_strfldCustomerName = If(drReader.IsDBNull(2), Nothing, CType(drReader(2), String))
        m_strfldCustomerAddress = If(drReader.IsDBNull(3), Nothing, CType(drReader(3), String))
        m_strfldCustomerCity = If(drReader.IsDBNull(4), Nothing, CType(drReader(4), String))
        m_strfldCustomerState = If(drReader.IsDBNull(5), Nothing, CType(drReader(5), String))
        m_strfldCustomerPostcode = If(drReader.IsDBNull(6), Nothing, CType(drReader(6), String))
        m_strfldCustomerTel = If(drReader.IsDBNull(7), Nothing, CType(drReader(7), String))
        m_strfldCustomerFax = If(drReader.IsDBNull(8), Nothing, CType(drReader(8), String))
        m_strfldCustomerEmail = If(drReader.IsDBNull(9), Nothing, CType(drReader(9), String))
        m_strfldCustomerWeb = If(drReader.IsDBNull(10), Nothing, CType(drReader(10), String))
        m_strfldCustomerABN = If(drReader.IsDBNull(11), Nothing, CType(drReader(11), String))
        m_strfldCustomerContact1 = If(drReader.IsDBNull(12), Nothing, CType(drReader(12), String))
        m_strfldCustomerContact2 = If(drReader.IsDBNull(13), Nothing, CType(drReader(13), String))
        m_blnfldCustomerActive = If(drReader.IsDBNull(14), New Nullable(Of Boolean), CType(drReader(14), Boolean))
        m_lngfldCustomerPoints = If(drReader.IsDBNull(15), New Nullable(Of Long), CType(drReader(15), Long))
        m_blnIsPosCustomer = If(drReader.IsDBNull(16), New Nullable(Of Boolean), CType(drReader(16), Boolean))
        m_lngPosDiscountTypeID = If(drReader.IsDBNull(17), New Nullable(Of Long), CType(drReader(17), Long))
        m_lngPosDiscountReasonID = If(drReader.IsDBNull(18), New Nullable(Of Long), CType(drReader(18), Long))
        m_strCustomerAccountingCode = If(drReader.IsDBNull(19), Nothing, CType(drReader(19), String))
    End Sub

    ''' <summary>
    ''' A column whose ordinal is -1 is skipped and keeps its default.
    ''' </summary>
    Public Sub New(drReader As SqlDataReader, oOrdinals As Ordinals)
        If oOrdinals.FieldfldCustomerID > -1 Then m_lngfldCustomerID = CType(drReader(oOrdinals.FieldfldCustomerID), Long)
        If oOrdinals.FieldfldCustomerCode > -1 Then m_strfldCustomerCode = If(drReader.IsDBNull(oOrdinals.FieldfldCustomerCode), Nothing, CType(drReader(oOrdinals.FieldfldCustomerCode), String))
        If oOrdinals.FieldfldCustomerName > -1 Then m_strfldCustomerName = If(drReader.IsDBNull(oOrdinals.FieldfldCustomerName), Nothing, CType(drReader(oOrdinals.FieldfldCustomerName), String))
        If oOrdinals.FieldfldCustomerAddress > -1 Then m_strfldCustomerAddress = If(drReader.IsDBNull(oOrdinals.FieldfldCustomerAddress), Nothing, CType(drReader(oOrdinals.FieldfldCustomerAddress), String))
        If oOrdinals.FieldfldCustomerCity > -1 Then m_strfldCustomerCity = If(drReader.IsDBNull(oOrdinals.FieldfldCustomerCity), Nothing, CType(drReader(oOrdinals.FieldfldCustomerCity), String))
        If oOrdinals.FieldfldCustomerState > -1 Then m_strfldCustomerState = If(drReader.IsDBNull(oOrdinals.FieldfldCustomerState), Nothing, CType(drReader(oOrdinals.FieldfldCustomerState), String))
        If oOrdinals.FieldfldCustomerPostcode > -1 Then m_strfldCustomerPostcode = If(drReader.IsDBNull(oOrdinals.FieldfldCustomerPostcode), Nothing, CType(drReader(oOrdinals.FieldfldCustomerPostcode), String))
        If oOrdinals.FieldfldCustomerTel > -1 Then m_strfldCustomerTel = If(drReader.IsDBNull(oOrdinals.FieldfldCustomerTel), Nothing, CType(drReader(oOrdinals.FieldfldCustomerTel), String))
        If oOrdinals.FieldfldCustomerFax > -1 Then m_strfldCustomerFax = If(drReader.IsDBNull(oOrdinals.FieldfldCustomerFax), Nothing, CType(drReader(oOrdinals.FieldfldCustomerFax), String))
        If oOrdinals.FieldfldCustomerEmail > -1 Then m_strfldCustomerEmail = If(drReader.IsDBNull(oOrdinals.FieldfldCustomerEmail), Nothing, CType(drReader(oOrdinals.FieldfldCustomerEmail), String))
        If oOrdinals.FieldfldCustomerWeb > -1 Then m_strfldCustomerWeb = If(drReader.IsDBNull(oOrdinals.FieldfldCustomerWeb), Nothing, CType(drReader(oOrdinals.FieldfldCustomerWeb), String))
        If oOrdinals.FieldfldCustomerABN > -1 Then m_strfldCustomerABN = If(drReader.IsDBNull(oOrdinals.FieldfldCustomerABN), Nothing, CType(drReader(oOrdinals.FieldfldCustomerABN), String))
        If oOrdinals.FieldfldCustomerContact1 > -1 Then m_strfldCustomerContact1 = If(drReader.IsDBNull(oOrdinals.FieldfldCustomerContact1), Nothing, CType(drReader(oOrdinals.FieldfldCustomerContact1), String))
        If oOrdinals.FieldfldCustomerContact2 > -1 Then m_strfldCustomerContact2 = If(drReader.IsDBNull(oOrdinals.FieldfldCustomerContact2), Nothing, CType(drReader(oOrdinals.FieldfldCustomerContact2), String))
        If oOrdinals.FieldfldCustomerActive > -1 Then m_blnfldCustomerActive = If(drReader.IsDBNull(oOrdinals.FieldfldCustomerActive), New Nullable(Of Boolean), CType(drReader(oOrdinals.FieldfldCustomerActive), Boolean))
        If oOrdinals.FieldfldCustomerPoints > -1 Then m_lngfldCustomerPoints = If(drReader.IsDBNull(oOrdinals.FieldfldCustomerPoints), New Nullable(Of Long), CType(drReader(oOrdinals.FieldfldCustomerPoints), Long))
        If oOrdinals.FieldIsPosCustomer > -1 Then m_blnIsPosCustomer = If(drReader.IsDBNull(oOrdinals.FieldIsPosCustomer), New Nullable(Of Boolean), CType(drReader(oOrdinals.FieldIsPosCustomer), Boolean))
        If oOrdinals.FieldPosDiscountTypeID > -1 Then m_lngPosDiscountTypeID = If(drReader.IsDBNull(oOrdinals.FieldPosDiscountTypeID), New Nullable(Of Long), CType(drReader(oOrdinals.FieldPosDiscountTypeID), Long))
        If oOrdinals.FieldPosDiscountReasonID > -1 Then m_lngPosDiscountReasonID = If(drReader.IsDBNull(oOrdinals.FieldPosDiscountReasonID), New Nullable(Of Long), CType(drReader(oOrdinals.FieldPosDiscountReasonID), Long))
        If oOrdinals.FieldCustomerAccountingCode > -1 Then m_strCustomerAccountingCode = If(drReader.IsDBNull(oOrdinals.FieldCustomerAccountingCode), Nothing, CType(drReader(oOrdinals.FieldCustomerAccountingCode), String))
    End Sub
#End Region

#Region "Helper Classes"

    Public NotInheritable Class Ordinals
        Public FieldfldCustomerID As Integer
        Public FieldfldCustomerCode As Integer
        Public FieldfldCustomerName As Integer
        Public FieldfldCustomerAddress As Integer
        Public FieldfldCustomerCity As Integer
        Public FieldfldCustomerState As Integer
        Public FieldfldCustomerPostcode As Integer
        Public FieldfldCustomerTel As Integer
        Public FieldfldCustomerFax As Integer
        Public FieldfldCustomerEmail As Integer
        Public FieldfldCustomerWeb As Integer
        Public FieldfldCustomerABN As Integer
        Public FieldfldCustomerContact1 As Integer
        Public FieldfldCustomerContact2 As Integer
        Public FieldfldCustomerActive As Integer
        Public FieldfldCustomerPoints As Integer
        Public FieldIsPosCustomer As Integer
        Public FieldPosDiscountTypeID As Integer
        Public FieldPosDiscountReasonID As Integer
        Public FieldCustomerAccountingCode As Integer

        Public Sub New(drReader As SqlDataReader, Optional strFieldPrefix As String = Nothing)
            Dim lstFields As New List(Of String)
            For intField As Integer = 0 To drReader.FieldCount - 1
                lstFields.Add(drReader.GetName(intField).ToLower())
            Next
            Me.FieldfldCustomerID = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldCustomerID").ToLower())
            Me.FieldfldCustomerCode = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldCustomerCode").ToLower())
            Me.FieldfldCustomerName = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldCustomerName").ToLower())
            Me.FieldfldCustomerAddress = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldCustomerAddress").ToLower())
            Me.FieldfldCustomerCity = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldCustomerCity").ToLower())
            Me.FieldfldCustomerState = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldCustomerState").ToLower())
            Me.FieldfldCustomerPostcode = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldCustomerPostcode").ToLower())
            Me.FieldfldCustomerTel = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldCustomerTel").ToLower())
            Me.FieldfldCustomerFax = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldCustomerFax").ToLower())
            Me.FieldfldCustomerEmail = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldCustomerEmail").ToLower())
            Me.FieldfldCustomerWeb = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldCustomerWeb").ToLower())
            Me.FieldfldCustomerABN = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldCustomerABN").ToLower())
            Me.FieldfldCustomerContact1 = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldCustomerContact1").ToLower())
            Me.FieldfldCustomerContact2 = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldCustomerContact2").ToLower())
            Me.FieldfldCustomerActive = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldCustomerActive").ToLower())
            Me.FieldfldCustomerPoints = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldCustomerPoints").ToLower())
            Me.FieldIsPosCustomer = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "IsPosCustomer").ToLower())
            Me.FieldPosDiscountTypeID = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "PosDiscountTypeID").ToLower())
            Me.FieldPosDiscountReasonID = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "PosDiscountReasonID").ToLower())
            Me.FieldCustomerAccountingCode = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "CustomerAccountingCode").ToLower())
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
        scCommand.Parameters(0).Value = If(m_strfldCustomerCode, DBNull.Value)
        scCommand.Parameters(1).Value = If(m_strfldCustomerName, DBNull.Value)
        scCommand.Parameters(2).Value = If(m_strfldCustomerAddress, DBNull.Value)
        scCommand.Parameters(3).Value = If(m_strfldCustomerCity, DBNull.Value)
        scCommand.Parameters(4).Value = If(m_strfldCustomerState, DBNull.Value)
        scCommand.Parameters(5).Value = If(m_strfldCustomerPostcode, DBNull.Value)
        scCommand.Parameters(6).Value = If(m_strfldCustomerTel, DBNull.Value)
        scCommand.Parameters(7).Value = If(m_strfldCustomerFax, DBNull.Value)
        scCommand.Parameters(8).Value = If(m_strfldCustomerEmail, DBNull.Value)
        scCommand.Parameters(9).Value = If(m_strfldCustomerWeb, DBNull.Value)
        scCommand.Parameters(10).Value = If(m_strfldCustomerABN, DBNull.Value)
        scCommand.Parameters(11).Value = If(m_strfldCustomerContact1, DBNull.Value)
        scCommand.Parameters(12).Value = If(m_strfldCustomerContact2, DBNull.Value)
        scCommand.Parameters(13).Value = If(m_blnfldCustomerActive.HasValue, CType(m_blnfldCustomerActive.Value, Object), DBNull.Value)
        scCommand.Parameters(14).Value = If(m_lngfldCustomerPoints.HasValue, CType(m_lngfldCustomerPoints.Value, Object), DBNull.Value)
        scCommand.Parameters(15).Value = If(m_blnIsPosCustomer.HasValue, CType(m_blnIsPosCustomer.Value, Object), DBNull.Value)
        scCommand.Parameters(16).Value = If(m_lngPosDiscountTypeID.HasValue, CType(m_lngPosDiscountTypeID.Value, Object), DBNull.Value)
        scCommand.Parameters(17).Value = If(m_lngPosDiscountReasonID.HasValue, CType(m_lngPosDiscountReasonID.Value, Object), DBNull.Value)
        scCommand.Parameters(18).Value = If(m_strCustomerAccountingCode, DBNull.Value)
    End Sub

    Protected Sub SetParamsUpdate(scCommand As SqlCommand)
        scCommand.Parameters(0).Value = m_lngfldCustomerID
        scCommand.Parameters(1).Value = If(m_strfldCustomerCode, DBNull.Value)
        scCommand.Parameters(2).Value = If(m_strfldCustomerName, DBNull.Value)
        scCommand.Parameters(3).Value = If(m_strfldCustomerAddress, DBNull.Value)
        scCommand.Parameters(4).Value = If(m_strfldCustomerCity, DBNull.Value)
        scCommand.Parameters(5).Value = If(m_strfldCustomerState, DBNull.Value)
        scCommand.Parameters(6).Value = If(m_strfldCustomerPostcode, DBNull.Value)
        scCommand.Parameters(7).Value = If(m_strfldCustomerTel, DBNull.Value)
        scCommand.Parameters(8).Value = If(m_strfldCustomerFax, DBNull.Value)
        scCommand.Parameters(9).Value = If(m_strfldCustomerEmail, DBNull.Value)
        scCommand.Parameters(10).Value = If(m_strfldCustomerWeb, DBNull.Value)
        scCommand.Parameters(11).Value = If(m_strfldCustomerABN, DBNull.Value)
        scCommand.Parameters(12).Value = If(m_strfldCustomerContact1, DBNull.Value)
        scCommand.Parameters(13).Value = If(m_strfldCustomerContact2, DBNull.Value)
        scCommand.Parameters(14).Value = If(m_blnfldCustomerActive.HasValue, CType(m_blnfldCustomerActive.Value, Object), DBNull.Value)
        scCommand.Parameters(15).Value = If(m_lngfldCustomerPoints.HasValue, CType(m_lngfldCustomerPoints.Value, Object), DBNull.Value)
        scCommand.Parameters(16).Value = If(m_blnIsPosCustomer.HasValue, CType(m_blnIsPosCustomer.Value, Object), DBNull.Value)
        scCommand.Parameters(17).Value = If(m_lngPosDiscountTypeID.HasValue, CType(m_lngPosDiscountTypeID.Value, Object), DBNull.Value)
        scCommand.Parameters(18).Value = If(m_lngPosDiscountReasonID.HasValue, CType(m_lngPosDiscountReasonID.Value, Object), DBNull.Value)
        scCommand.Parameters(19).Value = If(m_strCustomerAccountingCode, DBNull.Value)
    End Sub

    Protected Sub SetRowMerge(drRow As DataRow)
        drRow(0) = m_lngfldCustomerID
        drRow(1) = If(m_strfldCustomerCode, DBNull.Value)
        drRow(2) = If(m_strfldCustomerName, DBNull.Value)
        drRow(3) = If(m_strfldCustomerAddress, DBNull.Value)
        drRow(4) = If(m_strfldCustomerCity, DBNull.Value)
        drRow(5) = If(m_strfldCustomerState, DBNull.Value)
        drRow(6) = If(m_strfldCustomerPostcode, DBNull.Value)
        drRow(7) = If(m_strfldCustomerTel, DBNull.Value)
        drRow(8) = If(m_strfldCustomerFax, DBNull.Value)
        drRow(9) = If(m_strfldCustomerEmail, DBNull.Value)
        drRow(10) = If(m_strfldCustomerWeb, DBNull.Value)
        drRow(11) = If(m_strfldCustomerABN, DBNull.Value)
        drRow(12) = If(m_strfldCustomerContact1, DBNull.Value)
        drRow(13) = If(m_strfldCustomerContact2, DBNull.Value)
        drRow(14) = If(m_blnfldCustomerActive.HasValue, CType(m_blnfldCustomerActive.Value, Object), DBNull.Value)
        drRow(15) = If(m_lngfldCustomerPoints.HasValue, CType(m_lngfldCustomerPoints.Value, Object), DBNull.Value)
        drRow(16) = If(m_blnIsPosCustomer.HasValue, CType(m_blnIsPosCustomer.Value, Object), DBNull.Value)
        drRow(17) = If(m_lngPosDiscountTypeID.HasValue, CType(m_lngPosDiscountTypeID.Value, Object), DBNull.Value)
        drRow(18) = If(m_lngPosDiscountReasonID.HasValue, CType(m_lngPosDiscountReasonID.Value, Object), DBNull.Value)
        drRow(19) = If(m_strCustomerAccountingCode, DBNull.Value)
        drRow(20) = m_blnIsDirty
    End Sub
#End Region

#Region "Loaders"

    Public Shared Function LoadAll(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As List(Of DbPcsCustomer)
        Using scCommand As SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
            Return LoadFromCommandList(scCommand)
        End Using
    End Function

    Public Shared Function LoadByID(lngfldCustomerID As Long, scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As DbPcsCustomer
        Using scCommand As SqlCommand = CreateSelect(New String() {"[fldCustomerID] = @fldCustomerID"}, New SqlParameter() {CreateParam("@fldCustomerID", SqlDbType.BigInt, lngfldCustomerID)}, Nothing, scConnection, stTransaction)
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
                        If drReader.Read() Then fldCustomerID = drReader(0)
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
    ''' Only new or dirty records are uploaded; nothing else in the table is touched.
    ''' </summary>
    Public Shared Function Save(lstRecords As List(Of DbPcsCustomer), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Changes
        Dim llstRecords As New LinkedList(Of DbPcsCustomer)
        For Each oRecord As DbPcsCustomer In lstRecords
            If oRecord.m_blnIsNew OrElse oRecord.m_blnIsDirty Then llstRecords.AddLast(oRecord)
        Next
        Return BulkMerge(llstRecords.ToArray(), True, True, False, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Creates #Source, uploads the records, merges them, then drops #Source. Inside a caller's
    ''' transaction the drop is skipped after a failure, which the rollback undoes.
    ''' </summary>
    Protected Shared Function BulkMerge(atRecords As DbPcsCustomer(), blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, scConnection As SqlConnection, stTransaction As SqlTransaction) As Changes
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

        For Each oRecord As DbPcsCustomer In atRecords
            oRecord.m_blnIsNew = False
            oRecord.m_blnIsDirty = False
        Next
        Return oChanges
    End Function

    Protected Shared Function ProcessMerge(atRecords As DbPcsCustomer(), scMerge As SqlCommand) As Changes
        Dim intInserted As Integer
        Dim intUpdated As Integer
        Dim intDeleted As Integer
        Using drChanges As SqlDataReader = scMerge.ExecuteReader()
            Try
                While drChanges.Read()
                    ' A deleted row has no source row, so its index is NULL.
                    If Not drChanges.IsDBNull(2) Then atRecords(CInt(drChanges(2))).fldCustomerID = drChanges(0)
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

    Protected Shared Sub UploadMergeRecordsToTemp(atRecords As DbPcsCustomer(), scConnection As SqlConnection, stTransaction As SqlTransaction)
        Using dt As DataTable = CreateBulkMergeTable()
            Dim drRow As DataRow
            For Each oRecord As DbPcsCustomer In atRecords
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
        Const strSQL As String = "CREATE TABLE [#Source] ([fldCustomerID] BIGINT, [fldCustomerCode] VARCHAR(MAX), [fldCustomerName] VARCHAR(MAX), [fldCustomerAddress] VARCHAR(MAX), [fldCustomerCity] VARCHAR(MAX), [fldCustomerState] VARCHAR(MAX), [fldCustomerPostcode] VARCHAR(MAX), [fldCustomerTel] VARCHAR(MAX), [fldCustomerFax] VARCHAR(MAX), [fldCustomerEmail] VARCHAR(MAX), [fldCustomerWeb] VARCHAR(MAX), [fldCustomerABN] VARCHAR(MAX), [fldCustomerContact1] VARCHAR(MAX), [fldCustomerContact2] VARCHAR(MAX), [fldCustomerActive] BIT, [fldCustomerPoints] BIGINT, [IsPosCustomer] BIT, [PosDiscountTypeID] BIGINT, [PosDiscountReasonID] BIGINT, [CustomerAccountingCode] NVARCHAR(MAX), [__RecordIndex__] BIGINT IDENTITY(0, 1), [__MODIFIED__] BIT NOT NULL)"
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
        Dim dt As New DataTable("Customer")
        dt.Columns.Add("fldCustomerID", GetType(Long))
        dt.Columns.Add("fldCustomerCode", GetType(String))
        dt.Columns.Add("fldCustomerName", GetType(String))
        dt.Columns.Add("fldCustomerAddress", GetType(String))
        dt.Columns.Add("fldCustomerCity", GetType(String))
        dt.Columns.Add("fldCustomerState", GetType(String))
        dt.Columns.Add("fldCustomerPostcode", GetType(String))
        dt.Columns.Add("fldCustomerTel", GetType(String))
        dt.Columns.Add("fldCustomerFax", GetType(String))
        dt.Columns.Add("fldCustomerEmail", GetType(String))
        dt.Columns.Add("fldCustomerWeb", GetType(String))
        dt.Columns.Add("fldCustomerABN", GetType(String))
        dt.Columns.Add("fldCustomerContact1", GetType(String))
        dt.Columns.Add("fldCustomerContact2", GetType(String))
        dt.Columns.Add("fldCustomerActive", GetType(Boolean))
        dt.Columns.Add("fldCustomerPoints", GetType(Long))
        dt.Columns.Add("IsPosCustomer", GetType(Boolean))
        dt.Columns.Add("PosDiscountTypeID", GetType(Long))
        dt.Columns.Add("PosDiscountReasonID", GetType(Long))
        dt.Columns.Add("CustomerAccountingCode", GetType(String))
        dt.Columns.Add(BULK_MERGE_MODIFIED_FLAG_FIELD, GetType(Boolean))
        Return dt
    End Function
#End Region

#Region "Data access helper functions"

    Protected Shared Function LoadFromCommand(scCommand As SqlCommand) As DbPcsCustomer
        Dim oRecord As DbPcsCustomer = Nothing
        Using drReader As SqlDataReader = scCommand.ExecuteReader()
            Try
                If drReader.Read() Then oRecord = New DbPcsCustomer(drReader)
            Finally
                drReader.Close()
            End Try
        End Using
        Return oRecord
    End Function

    Protected Shared Function LoadFromCommandList(scCommand As SqlCommand) As List(Of DbPcsCustomer)
        Dim lstRecords As New List(Of DbPcsCustomer)
        Using drReader As SqlDataReader = scCommand.ExecuteReader()
            Try
                While drReader.Read()
                    lstRecords.Add(New DbPcsCustomer(drReader))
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
        strSQL &= String.Join(", ", EscapedSelectFields) & vbCrLf & "FROM [Customer]"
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
        Const strSQL As String = "DECLARE @Output TABLE([fldCustomerID] BIGINT);" & vbCrLf & "INSERT INTO [Customer] ([fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints], [IsPosCustomer], [PosDiscountTypeID], [PosDiscountReasonID], [CustomerAccountingCode])" & vbCrLf & "OUTPUT INSERTED.[fldCustomerID] INTO @Output" & vbCrLf & "VALUES (@fldCustomerCode, @fldCustomerName, @fldCustomerAddress, @fldCustomerCity, @fldCustomerState, @fldCustomerPostcode, @fldCustomerTel, @fldCustomerFax, @fldCustomerEmail, @fldCustomerWeb, @fldCustomerABN, @fldCustomerContact1, @fldCustomerContact2, @fldCustomerActive, @fldCustomerPoints, @IsPosCustomer, @PosDiscountTypeID, @PosDiscountReasonID, @CustomerAccountingCode);" & vbCrLf & "SELECT * FROM @Output"
        Dim scCommand As New SqlCommand(strSQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
        scCommand.Parameters.Add("@fldCustomerCode", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldCustomerName", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldCustomerAddress", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldCustomerCity", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldCustomerState", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldCustomerPostcode", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldCustomerTel", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldCustomerFax", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldCustomerEmail", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldCustomerWeb", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldCustomerABN", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldCustomerContact1", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldCustomerContact2", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldCustomerActive", SqlDbType.Bit)
        scCommand.Parameters.Add("@fldCustomerPoints", SqlDbType.BigInt)
        scCommand.Parameters.Add("@IsPosCustomer", SqlDbType.Bit)
        scCommand.Parameters.Add("@PosDiscountTypeID", SqlDbType.BigInt)
        scCommand.Parameters.Add("@PosDiscountReasonID", SqlDbType.BigInt)
        scCommand.Parameters.Add("@CustomerAccountingCode", SqlDbType.NVarChar)
        Return scCommand
    End Function

    Protected Shared Function CreateUpdate(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Const strSQL As String = "UPDATE [Customer]" & vbCrLf & "SET [fldCustomerCode] = @fldCustomerCode, [fldCustomerName] = @fldCustomerName, [fldCustomerAddress] = @fldCustomerAddress, [fldCustomerCity] = @fldCustomerCity, [fldCustomerState] = @fldCustomerState, [fldCustomerPostcode] = @fldCustomerPostcode, [fldCustomerTel] = @fldCustomerTel, [fldCustomerFax] = @fldCustomerFax, [fldCustomerEmail] = @fldCustomerEmail, [fldCustomerWeb] = @fldCustomerWeb, [fldCustomerABN] = @fldCustomerABN, [fldCustomerContact1] = @fldCustomerContact1, [fldCustomerContact2] = @fldCustomerContact2, [fldCustomerActive] = @fldCustomerActive, [fldCustomerPoints] = @fldCustomerPoints, [IsPosCustomer] = @IsPosCustomer, [PosDiscountTypeID] = @PosDiscountTypeID, [PosDiscountReasonID] = @PosDiscountReasonID, [CustomerAccountingCode] = @CustomerAccountingCode" & vbCrLf & "WHERE ([fldCustomerID] = @fldCustomerID)"
        Dim scCommand As New SqlCommand(strSQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
        scCommand.Parameters.Add("@fldCustomerID", SqlDbType.BigInt)
        scCommand.Parameters.Add("@fldCustomerCode", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldCustomerName", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldCustomerAddress", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldCustomerCity", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldCustomerState", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldCustomerPostcode", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldCustomerTel", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldCustomerFax", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldCustomerEmail", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldCustomerWeb", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldCustomerABN", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldCustomerContact1", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldCustomerContact2", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldCustomerActive", SqlDbType.Bit)
        scCommand.Parameters.Add("@fldCustomerPoints", SqlDbType.BigInt)
        scCommand.Parameters.Add("@IsPosCustomer", SqlDbType.Bit)
        scCommand.Parameters.Add("@PosDiscountTypeID", SqlDbType.BigInt)
        scCommand.Parameters.Add("@PosDiscountReasonID", SqlDbType.BigInt)
        scCommand.Parameters.Add("@CustomerAccountingCode", SqlDbType.NVarChar)
        Return scCommand
    End Function

    ''' <summary>
    ''' Rows pair on the key. A matched row is updated only when its __MODIFIED__ flag is set, and
    ''' with delete on, every row missing from #Source is removed.
    ''' </summary>
    Protected Shared Function CreateBulkMerge(blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Dim strSQL As String = "DECLARE @Output TABLE([fldCustomerID] BIGINT, [__Action__] NVARCHAR(10), [__RecordIndex__] BIGINT);" & vbCrLf
        strSQL &= "MERGE INTO [Customer] AS d" & vbCrLf & "USING [#Source] AS s" & vbCrLf & "ON (d.[fldCustomerID] = s.[fldCustomerID])" & vbCrLf
        If blnInsert Then
            strSQL &= "WHEN NOT MATCHED BY TARGET" & vbCrLf & "    THEN INSERT ([fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints], [IsPosCustomer], [PosDiscountTypeID], [PosDiscountReasonID], [CustomerAccountingCode])" & vbCrLf & "    VALUES (s.[fldCustomerCode], s.[fldCustomerName], s.[fldCustomerAddress], s.[fldCustomerCity], s.[fldCustomerState], s.[fldCustomerPostcode], s.[fldCustomerTel], s.[fldCustomerFax], s.[fldCustomerEmail], s.[fldCustomerWeb], s.[fldCustomerABN], s.[fldCustomerContact1], s.[fldCustomerContact2], s.[fldCustomerActive], s.[fldCustomerPoints], s.[IsPosCustomer], s.[PosDiscountTypeID], s.[PosDiscountReasonID], s.[CustomerAccountingCode])" & vbCrLf
        End If
        If blnDelete Then
            strSQL &= "WHEN NOT MATCHED BY SOURCE" & vbCrLf & "    THEN DELETE" & vbCrLf
        End If
        If blnUpdate Then
            strSQL &= "WHEN MATCHED AND [" & BULK_MERGE_MODIFIED_FLAG_FIELD & "] = 1" & vbCrLf & "    THEN UPDATE SET d.[fldCustomerCode] = s.[fldCustomerCode], d.[fldCustomerName] = s.[fldCustomerName], d.[fldCustomerAddress] = s.[fldCustomerAddress], d.[fldCustomerCity] = s.[fldCustomerCity], d.[fldCustomerState] = s.[fldCustomerState], d.[fldCustomerPostcode] = s.[fldCustomerPostcode], d.[fldCustomerTel] = s.[fldCustomerTel], d.[fldCustomerFax] = s.[fldCustomerFax], d.[fldCustomerEmail] = s.[fldCustomerEmail], d.[fldCustomerWeb] = s.[fldCustomerWeb], d.[fldCustomerABN] = s.[fldCustomerABN], d.[fldCustomerContact1] = s.[fldCustomerContact1], d.[fldCustomerContact2] = s.[fldCustomerContact2], d.[fldCustomerActive] = s.[fldCustomerActive], d.[fldCustomerPoints] = s.[fldCustomerPoints], d.[IsPosCustomer] = s.[IsPosCustomer], d.[PosDiscountTypeID] = s.[PosDiscountTypeID], d.[PosDiscountReasonID] = s.[PosDiscountReasonID], d.[CustomerAccountingCode] = s.[CustomerAccountingCode]" & vbCrLf
        End If
        strSQL &= "OUTPUT INSERTED.[fldCustomerID], $action, s.[__RecordIndex__] INTO @Output;" & vbCrLf
        strSQL &= "SELECT * FROM @Output"
        Return New SqlCommand(strSQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
    End Function
#End Region

#Region "Selector Methods"
    Public Shared Function LoadAllActive(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As List(Of DbPcsCustomer)
        Using scCommand As SqlCommand = CreateSelect(New String() {"[fldCustomerActive] = 1"}, Nothing, Nothing, scConnection, stTransaction)
            Return LoadFromCommandList(scCommand)
        End Using
    End Function
    Public Shared Function LoadByCustomerCode(strCustomerCode As String, scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As DbPcsCustomer
        Using scCommand As SqlCommand = CreateSelect(New String() {"[fldCustomerCode] = @fldCustomerCode"}, New SqlParameter() {CreateParam("@fldCustomerCode", SqlDbType.VarChar, strCustomerCode)}, Nothing, scConnection, stTransaction)
            Return LoadFromCommand(scCommand)
        End Using
    End Function

    ''' <summary>
    ''' The cached customers with the text anywhere in a contact field, ignoring case.
    ''' </summary>
    Public Shared Function Filter(strMatch As String) As List(Of DbPcsCustomer)
        Return Cache.Customers.Where(Function(c) c.SearchMatch(strMatch)).ToList()
    End Function

    Private Function SearchMatch(strMatch As String) As Boolean
        For Each strField As String In New String() {fldCustomerCode, fldCustomerName, fldCustomerAddress, fldCustomerCity, fldCustomerState, fldCustomerPostcode, fldCustomerTel, fldCustomerFax, fldCustomerEmail, fldCustomerWeb}
            If strField IsNot Nothing AndAlso Globalization.CultureInfo.CurrentCulture.CompareInfo.IndexOf(strField, strMatch, Globalization.CompareOptions.IgnoreCase) >= 0 Then Return True
        Next
        Return False
    End Function
#End Region

End Class
