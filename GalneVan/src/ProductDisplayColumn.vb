' Holds the settings of one grid column (caption, bound member, width, format, alignment,
' visibility, editability and sort arrow) as a component that a designer can site and a host can
' watch. Each tracked setter compares the new value using Object.Equals and raises PropertyChanged
' only on a real change. RaisePropertyChanged supplies the property name through CallerMemberName.
' The constructors write fields directly, so building a column raises no events. StartPosition and
' ActualWidth are hidden from the designer and from its serialization, and they hold runtime
' layout values separate from the configured Width.
Option Explicit On
Option Infer Off
Option Strict On

Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Runtime.CompilerServices

''' <summary>
''' For use with POSProductDisplay to represent one column of the data grid.
''' </summary>
<ComponentModel.ToolboxItem(False), ComponentModel.DesignTimeVisible(False)>
Public Class ProductDisplayColumn
    Implements IComponent
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Raised only by setters whose value actually changes. Name, Type and DefaultSelected never
    ''' raise it.
    ''' </summary>
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Private m_strCaption As String = String.Empty
    ''' <summary>
    ''' Each DefaultValue attribute matches its field's initial value, so the designer writes out
    ''' only values that differ, such as a width other than 129.
    ''' </summary>
    <DefaultValue("")>
    Public Property Caption As String
        Get
            Return m_strCaption
        End Get
        Set(ByVal value As String)
            ' Object.Equals compares strings ordinally and case-sensitively. Changing "Total" to
            ' "total" therefore raises the event, while assigning the same text again does not.
            If Not Object.Equals(m_strCaption, value) Then
                m_strCaption = value
                RaisePropertyChanged()
            End If
        End Set
    End Property

    Private m_strDataMember As String = String.Empty
    <DefaultValue("")>
    Public Property DataMember As String
        Get
            Return m_strDataMember
        End Get
        Set(ByVal value As String)
            If Not Object.Equals(m_strDataMember, value) Then
                m_strDataMember = value
                RaisePropertyChanged()
            End If
        End Set
    End Property

    Private m_intWidth As Integer = 129
    <DefaultValue(129)>
    Public Property Width As Integer
        Get
            Return m_intWidth
        End Get
        Set(ByVal value As Integer)
            ' The integers are boxed for the comparison, and equal values (129 assigned over 129)
            ' leave the field and listeners untouched.
            If Not Object.Equals(m_intWidth, value) Then
                m_intWidth = value
                RaisePropertyChanged()
            End If
        End Set
    End Property

    Private m_strFormat As String = String.Empty
    <DefaultValue("")>
    Public Property Format As String
        Get
            Return m_strFormat
        End Get
        Set(ByVal value As String)
            If Not Object.Equals(m_strFormat, value) Then
                m_strFormat = value
                RaisePropertyChanged()
            End If
        End Set
    End Property

    Private m_blnAutoSize As Boolean = False
    <DefaultValue(False)>
    Public Property AutoSize As Boolean
        Get
            Return m_blnAutoSize
        End Get
        Set(ByVal value As Boolean)
            If Not Object.Equals(m_blnAutoSize, value) Then
                m_blnAutoSize = value
                RaisePropertyChanged()
            End If
        End Set
    End Property

    Private m_saAlignment As StringAlignment = StringAlignment.Near
    <DefaultValue(GetType(StringAlignment), "Near")>
    Public Property Alignment As StringAlignment
        Get
            Return m_saAlignment
        End Get
        Set(ByVal value As StringAlignment)
            If Not Object.Equals(m_saAlignment, value) Then
                m_saAlignment = value
                RaisePropertyChanged()
            End If
        End Set
    End Property

    Private m_blnVisible As Boolean = True
    <DefaultValue(True)>
    Public Property Visible As Boolean
        Get
            Return m_blnVisible
        End Get
        Set(ByVal value As Boolean)
            If Not Object.Equals(m_blnVisible, value) Then
                m_blnVisible = value
                RaisePropertyChanged()
            End If
        End Set
    End Property

    Private m_strName As String
    <Browsable(False)>
    Public Property Name As String
        Get
            ' When the column is sited with a non-empty name, the site name wins and is copied
            ' into the field on each read, so the column follows renames made in the designer.
            If (Site IsNot Nothing) AndAlso (Not String.IsNullOrEmpty(Site.Name)) Then
                m_strName = Site.Name
            End If
            Return m_strName
        End Get
        Set(ByVal value As String)
            ' Null and empty both store String.Empty. A column that is unsited and was never named
            ' returns Nothing, because the field starts unset.
            m_strName = If(Not String.IsNullOrEmpty(value), value, String.Empty)
        End Set
    End Property

    Private m_intStartPosition As Integer = 0
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property StartPosition() As Integer
        Get
            Return m_intStartPosition
        End Get
        Set(ByVal value As Integer)
            If Not Object.Equals(m_intStartPosition, value) Then
                m_intStartPosition = value
                RaisePropertyChanged()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Starts at the same 129 as Width, so a column reports a usable width before any runtime value
    ''' is assigned.
    ''' </summary>
    Private m_intActualWidth As Integer = 129
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property ActualWidth As Integer
        Get
            Return m_intActualWidth
        End Get
        Set(ByVal value As Integer)
            If Not Object.Equals(m_intActualWidth, value) Then
                m_intActualWidth = value
                RaisePropertyChanged()
            End If
        End Set
    End Property

    Private m_blnEditable As Boolean = True
    <DefaultValue(True)>
    Public Property Editable As Boolean
        Get
            Return m_blnEditable
        End Get
        Set(ByVal value As Boolean)
            If Not Object.Equals(m_blnEditable, value) Then
                m_blnEditable = value
                RaisePropertyChanged()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Nothing means no sort arrow. Object.Equals treats two empty Nullable values as equal, so
    ''' clearing an indicator that is already cleared raises nothing.
    ''' </summary>
    Private m_lsdSortIndicator As Nullable(Of ListSortDirection) = Nothing
    <DefaultValue(GetType(Nullable(Of ListSortDirection)), Nothing)>
    Public Property SortIndicator As Nullable(Of ListSortDirection)
        Get
            Return m_lsdSortIndicator
        End Get
        Set(ByVal value As Nullable(Of ListSortDirection))
            If Not Object.Equals(m_lsdSortIndicator, value) Then
                m_lsdSortIndicator = value
                RaisePropertyChanged()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Auto-implemented properties like this one and DefaultSelected store their value without
    ''' notifying PropertyChanged listeners.
    ''' </summary>
    <DefaultValue(GetType(String))>
    Public Property Type As Type = GetType(String)

    <DefaultValue(False)>
    Public Property DefaultSelected As Boolean = False

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Fields not given here keep their declared defaults: no format, Near alignment, AutoSize off,
    ''' editable and no sort arrow.
    ''' </summary>
    Public Sub New(ByVal strCaption As String, ByVal strDataMember As String, ByVal intWidth As Integer)
        m_strCaption = strCaption
        m_strDataMember = strDataMember
        m_intWidth = intWidth
        m_blnVisible = True
    End Sub

    Public Sub New(ByVal strCaption As String, ByVal strDataMember As String, ByVal intWidth As Integer, ByVal blnAutoSize As Boolean)
        m_strCaption = strCaption
        m_strDataMember = strDataMember
        m_intWidth = intWidth
        m_blnAutoSize = blnAutoSize
        m_blnVisible = True
    End Sub

    ''' <summary>
    ''' Unlike the other overloads, this one sets the display format and alignment, and it leaves
    ''' AutoSize at False.
    ''' </summary>
    Public Sub New(ByVal strCaption As String, ByVal strDataMember As String, ByVal intWidth As Integer, ByVal strFormat As String, ByVal saAlignment As StringAlignment)
        m_strCaption = strCaption
        m_strDataMember = strDataMember
        m_intWidth = intWidth
        m_strFormat = strFormat
        m_saAlignment = saAlignment
        m_blnVisible = True
    End Sub

#Region "IComponent Implementation"

    <ComponentModel.Browsable(False)>
    Public Property Site As ISite Implements IComponent.Site

    ''' <summary>
    ''' Disposed Event
    ''' </summary>
    Public Event Disposed As EventHandler Implements IComponent.Disposed

    ''' <summary>
    ''' Dispose of component
    ''' </summary>
    Public Sub Dispose() Implements IComponent.Dispose
        ' Removing itself from the site's container detaches the column from the designer. With no
        ' site or no container, nothing is removed.
        SyncLock Me
            ' Here is our "removal" from the parent container
            If Not (Site Is Nothing) AndAlso Not (Site.Container Is Nothing) Then
                Site.Container.Remove(Me)
            End If
        End SyncLock
        ' Disposed is raised whether or not a container existed. It is raised outside the lock, so
        ' handlers do not run while this column is locked.
        RaiseEvent Disposed(Me, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Returns Name, so a sited column shows its designer name.
    ''' </summary>
    Public Overrides Function ToString() As String
        ' Show the component name (if any)
        Return Name
    End Function

#End Region

    ''' <summary>
    ''' When no argument is given, the compiler passes the calling member's name, so the Width
    ''' setter reports "Width".
    ''' </summary>
    Protected Sub RaisePropertyChanged(<CallerMemberName()> Optional ByVal strProperty As String = Nothing)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(strProperty))
    End Sub

End Class
