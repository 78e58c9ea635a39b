' Keeps the last known state of one remote terminal and raises PropertyChanged only when a setter
' actually changes a value, so listeners see real changes and not repeated writes.
' PosPeerEventArgs pairs such a peer with three flags saying whether its user, sale or tender
' state changed. The two-flag-free constructor of the event args leaves every flag False.
Imports System.Runtime.CompilerServices
Imports System.ComponentModel

Public Class PosPeer
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Private m_gClientID As Guid
    Private m_strTerminalName As String
    Private m_vVersion As Version
    Private m_lngSaleID As Long?
    Private m_intUserID As Integer?
    Private m_blnInTender As Boolean
    Private m_dtLastSeenUtc As DateTime
    Private m_intLastSequenceNumber As UInteger

    Public Property ClientID As Guid
        Get
            Return m_gClientID
        End Get
        Set(value As Guid)
            If Not m_gClientID.Equals(value) Then
                m_gClientID = value
                OnPropertyChanged()
            End If
        End Set
    End Property

    Public Property TerminalName As String
        Get
            Return m_strTerminalName
        End Get
        Set(value As String)
            ' String.Equals compares ordinally and case-sensitively, so a name differing only in
            ' letter case counts as a change and raises the event.
            If Not m_strTerminalName.Equals(value) Then
                m_strTerminalName = value
                OnPropertyChanged()
            End If
        End Set
    End Property

    Public Property Version As Version
        Get
            Return m_vVersion
        End Get
        Set(value As Version)
            ' Version.Equals compares all four components, so 1.2 and 1.2.0 are unequal (Build -1
            ' versus 0) and switching between them raises the event.
            If Not m_vVersion.Equals(value) Then
                m_vVersion = value
                OnPropertyChanged()
            End If
        End Set
    End Property

    Public Property SaleID As Long?
        Get
            Return m_lngSaleID
        End Get
        Set(value As Long?)
            ' Counts as a change when exactly one side is Nothing, or both hold values that
            ' differ: Nothing to 5 raises, 5 to 5 and Nothing to Nothing do not; the OrElse
            ' short-circuit means the field's Value is read only when both sides have a value.
            If (m_lngSaleID.HasValue <> value.HasValue) OrElse (value.HasValue AndAlso (m_lngSaleID.Value <> value.Value)) Then
                m_lngSaleID = value
                OnPropertyChanged()
            End If
        End Set
    End Property

    Public Property UserID As Integer?
        Get
            Return m_intUserID
        End Get
        Set(value As Integer?)
            ' Same nullable change test as SaleID, so clearing a user (5 to Nothing) raises the
            ' event once.
            If (m_intUserID.HasValue <> value.HasValue) OrElse (value.HasValue AndAlso (m_intUserID.Value <> value.Value)) Then
                m_intUserID = value
                OnPropertyChanged()
            End If
        End Set
    End Property

    Public Property InTender As Boolean
        Get
            Return m_blnInTender
        End Get
        Set(value As Boolean)
            If Not m_blnInTender = value Then
                m_blnInTender = value
                OnPropertyChanged()
            End If
        End Set
    End Property

    Public Property LastSeenUtc As Date
        Get
            Return m_dtLastSeenUtc
        End Get
        Set(value As Date)
            ' DateTime.Equals compares ticks only, ignoring Kind, so the same instant tagged Local
            ' or Utc is not treated as a change.
            If Not m_dtLastSeenUtc.Equals(value) Then
                m_dtLastSeenUtc = value
                OnPropertyChanged()
            End If
        End Set
    End Property

    Public Property LastSequenceNumber As UInteger
        Get
            Return m_intLastSequenceNumber
        End Get
        Set(value As UInteger)
            If m_intLastSequenceNumber <> value Then
                m_intLastSequenceNumber = value
                OnPropertyChanged()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Fields are assigned directly, bypassing the setters, so no PropertyChanged is raised during
    ''' construction; SaleID and UserID start as Nothing, InTender as False and LastSeenUtc as the
    ''' current UTC time.
    ''' </summary>
    Public Sub New(ByVal gClientID As Guid,
                   ByVal intSequenceNumber As UInteger,
                   ByVal strName As String,
                   ByVal vVersion As Version)
        m_gClientID = gClientID
        m_intLastSequenceNumber = intSequenceNumber
        m_strTerminalName = strName
        m_vVersion = vVersion
        m_dtLastSeenUtc = DateTime.UtcNow
    End Sub


    ''' <summary>
    ''' CallerMemberName fills in the name of the calling property, so each setter reports its own
    ''' name without passing it; a Nothing name raises nothing.
    ''' </summary>
    Private Sub OnPropertyChanged(<CallerMemberName()> Optional ByVal strProperty As String = Nothing)
        If strProperty IsNot Nothing Then
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(strProperty))
        End If
    End Sub
End Class

Public Class PosPeerEventArgs
    Inherits EventArgs

    Private _Peer As PosPeer
    Public ReadOnly Property Peer As PosPeer
        Get
            Return _Peer
        End Get
    End Property

    Private _UserIDChanged As Boolean
    Public ReadOnly Property UserIDChanged As Boolean
        Get
            Return _UserIDChanged
        End Get
    End Property

    Private _SaleIDChanged As Boolean
    Public ReadOnly Property SaleIDChanged As Boolean
        Get
            Return _SaleIDChanged
        End Get
    End Property

    Private _InTenderChanged As Boolean
    Public ReadOnly Property InTenderChanged As Boolean
        Get
            Return _InTenderChanged
        End Get
    End Property

    ''' <summary>
    ''' Leaves UserIDChanged, SaleIDChanged and InTenderChanged all False.
    ''' </summary>
    Public Sub New(ByVal ppPeer As PosPeer)
        _Peer = ppPeer
    End Sub

    Public Sub New(ByVal ppPeer As PosPeer,
                   ByVal blnUserIDChanged As Boolean,
                   ByVal blnSaleIDChanged As Boolean,
                   ByVal blnInTenderChanged As Boolean)
        _Peer = ppPeer
        _UserIDChanged = blnUserIDChanged
        _SaleIDChanged = blnSaleIDChanged
        _InTenderChanged = blnInTenderChanged
    End Sub
End Class
