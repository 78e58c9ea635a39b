' Describes one column of a data display: its caption, the data member it reads, width, format
' string, alignment, visibility, editability and sort direction. It also holds two layout values,
' StartPosition and ActualWidth, which are hidden from the designer. It implements IComponent so
' it can be sited in a designer container and take its Name from the site. It implements
' INotifyPropertyChanged so an owner can react to edits: every notifying setter stores the value
' and raises PropertyChanged only when the value differs. All constructors chain to the
' parameterless one, so any value an overload does not take keeps its default.
Imports System.ComponentModel
Imports System.Runtime.CompilerServices

''' <summary>
''' Kept out of the toolbox and hidden from the design surface, although it is still an IComponent
''' that can be sited.
''' </summary>
<ToolboxItem(False)>
<DesignTimeVisible(False)>
Public Class DataDisplayColumn
    Implements IComponent
    Implements INotifyPropertyChanged

#Region "Fields"

    Private m_strCaption As String
    Private m_strDataMember As String
    Private m_intWidth As Integer
    Private m_strFormat As String
    Private m_blnAutoSize As Boolean
    Private m_saAlignment As StringAlignment
    Private m_blnVisible As Boolean
    ''' <summary>
    ''' No constructor sets this, so it stays Nothing until Name is assigned, or read while sited
    ''' under a non-empty site name.
    ''' </summary>
    Private m_strName As String
    Private m_intStartPosition As Integer
    Private m_intActualWidth As Integer
    Private m_blnEditable As Boolean
    ''' <summary>
    ''' Nothing means no sort direction is set.
    ''' </summary>
    Private m_lsdSortIndicator As ListSortDirection?


#End Region 'Fields

#Region "Constructors"

    ''' <summary>
    ''' These defaults match the DefaultValue attributes on the properties (129, Near, visible,
    ''' editable, no sort), so the designer treats a fresh column as unchanged. Fields are written
    ''' directly, so no PropertyChanged is raised during construction.
    ''' </summary>
    Public Sub New()
        m_strCaption = String.Empty
        m_strDataMember = String.Empty
        m_intWidth = 129
        m_strFormat = String.Empty
        m_blnAutoSize = False
        m_saAlignment = StringAlignment.Near
        m_blnVisible = True
        m_intStartPosition = 0
        m_intActualWidth = 129
        m_blnEditable = True
        m_lsdSortIndicator = Nothing

        ' Type and DefaultSelected are auto-properties with no change notification.
        Me.Type = GetType(String)
        DefaultSelected = False
    End Sub

    ''' <summary>
    ''' Runs the parameterless constructor first, so ActualWidth keeps 129 and StartPosition keeps 0
    ''' whatever intWidth is; for example, New("Qty", "Qty", 60) gives Width 60 and ActualWidth 129.
    ''' </summary>
    Public Sub New(strCaption As String, strDataMember As String, intWidth As Integer)
        MyClass.New()

        m_strCaption = strCaption
        m_strDataMember = strDataMember
        m_intWidth = intWidth
        m_blnVisible = True
    End Sub

    ''' <summary>
    ''' Same as the three-argument overload, plus AutoSize; Format and Alignment keep their
    ''' defaults.
    ''' </summary>
    Public Sub New(strCaption As String, strDataMember As String, intWidth As Integer, blnAutoSize As Boolean)
        MyClass.New()

        m_strCaption = strCaption
        m_strDataMember = strDataMember
        m_intWidth = intWidth
        m_blnAutoSize = blnAutoSize
        m_blnVisible = True
    End Sub

    ''' <summary>
    ''' AutoSize stays False with this overload.
    ''' </summary>
    Public Sub New(strCaption As String, strDataMember As String, intWidth As Integer, strFormat As String, saAlignment As StringAlignment)
        MyClass.New()

        m_strCaption = strCaption
        m_strDataMember = strDataMember
        m_intWidth = intWidth
        m_strFormat = strFormat
        m_saAlignment = saAlignment
        m_blnVisible = True
    End Sub

#End Region 'Constructors

#Region "Events"

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Event raised when the component is disposed.
    ''' </summary>
    Public Event Disposed As EventHandler Implements IComponent.Disposed

#End Region 'Events

#Region "Properties"

    <DefaultValue("")>
    Public Property Caption As String
        Get
            Return m_strCaption
        End Get
        Set(value As String)
            ' Object.Equals boxes and compares both values, so assigning the current value raises
            ' nothing; each notifying setter below uses the same guard.
            If (Object.Equals(m_strCaption, value) = False) Then
                m_strCaption = value

                RaisePropertyChanged()
            End If
        End Set
    End Property

    <DefaultValue("")>
    Public Property DataMember As String
        Get
            Return m_strDataMember
        End Get
        Set(value As String)
            If (Object.Equals(m_strDataMember, value) = False) Then
                m_strDataMember = value

                RaisePropertyChanged()
            End If
        End Set
    End Property

    <DefaultValue(129)>
    Public Property Width As Integer
        Get
            Return m_intWidth
        End Get
        Set(value As Integer)
            If (Object.Equals(m_intWidth, value) = False) Then
                m_intWidth = value

                RaisePropertyChanged()
            End If
        End Set
    End Property

    <DefaultValue("")>
    Public Property Format As String
        Get
            Return m_strFormat
        End Get
        Set(value As String)
            If (Object.Equals(m_strFormat, value) = False) Then
                m_strFormat = value

                RaisePropertyChanged()
            End If
        End Set
    End Property

    <DefaultValue(False)>
    Public Property AutoSize As Boolean
        Get
            Return m_blnAutoSize
        End Get
        Set(value As Boolean)
            If (Object.Equals(m_blnAutoSize, value) = False) Then
                m_blnAutoSize = value

                RaisePropertyChanged()
            End If
        End Set
    End Property

    <DefaultValue(GetType(StringAlignment), "Near")>
    Public Property Alignment As StringAlignment
        Get
            Return m_saAlignment
        End Get
        Set(value As StringAlignment)
            If (Object.Equals(m_saAlignment, value) = False) Then
                m_saAlignment = value

                RaisePropertyChanged()
            End If
        End Set
    End Property

    <DefaultValue(True)>
    Public Property Visible As Boolean
        Get
            Return m_blnVisible
        End Get
        Set(value As Boolean)
            If (Object.Equals(m_blnVisible, value) = False) Then
                m_blnVisible = value

                RaisePropertyChanged()
            End If
        End Set
    End Property

    <Browsable(False)>
    Public Property Name As String
        Get
            ' While the column is sited under a non-empty name, the site's name wins and is copied
            ' into m_strName on each read. After unsiting, Name therefore still returns the last
            ' site name read.
            If (MyClass.Site Is Nothing = False) Then
                If (String.IsNullOrEmpty(MyClass.Site.Name) = False) Then
                    m_strName = MyClass.Site.Name
                End If
            End If

            Return m_strName
        End Get
        Set(value As String)
            ' Nothing and empty both become String.Empty, and unlike the other setters this one
            ' raises no PropertyChanged.
            m_strName = If((String.IsNullOrEmpty(value) = False), value, String.Empty)
        End Set
    End Property

    ''' <summary>
    ''' Hidden from the property grid and never serialized, so these values are not persisted by the
    ''' designer.
    ''' </summary>
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property StartPosition As Integer
        Get
            Return m_intStartPosition
        End Get
        Set(value As Integer)
            If (Object.Equals(m_intStartPosition, value) = False) Then
                m_intStartPosition = value

                RaisePropertyChanged()
            End If
        End Set
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property ActualWidth As Integer
        Get
            Return m_intActualWidth
        End Get
        Set(value As Integer)
            If (Object.Equals(m_intActualWidth, value) = False) Then
                m_intActualWidth = value

                RaisePropertyChanged()
            End If
        End Set
    End Property

    <DefaultValue(True)>
    Public Property Editable As Boolean
        Get
            Return m_blnEditable
        End Get
        Set(value As Boolean)
            If (Object.Equals(m_blnEditable, value) = False) Then
                m_blnEditable = value

                RaisePropertyChanged()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Because the default is Nothing, a column with no sort direction is left out of designer
    ''' serialization.
    ''' </summary>
    <DefaultValue(GetType(Nullable(Of ListSortDirection)), Nothing)>
    Public Property SortIndicator As Nullable(Of ListSortDirection)
        Get
            Return m_lsdSortIndicator
        End Get
        Set(value As Nullable(Of ListSortDirection))
            If (Object.Equals(m_lsdSortIndicator, value) = False) Then
                m_lsdSortIndicator = value

                RaisePropertyChanged()
            End If
        End Set
    End Property


    ''' <summary>
    ''' This default matches the constructor, which sets GetType(String).
    ''' </summary>
    <DefaultValue(GetType(String))>
    Public Property [Type] As Type


    <DefaultValue(False)>
    Public Property DefaultSelected As Boolean

    ''' <summary>
    ''' Gets or sets the site of the component.
    ''' </summary>
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Site() As ISite Implements IComponent.Site

#End Region 'Properties

#Region "Methods"

    Public Sub Dispose() Implements IComponent.Dispose
        ' Locks on the instance while it is removed from its container and Disposed is raised, so
        ' concurrent calls run one after another. Disposed is raised on every call, and Site and
        ' PropertyChanged subscribers are left as they are.
        SyncLock Me
            If MyClass.Site IsNot Nothing AndAlso MyClass.Site.Container IsNot Nothing Then
                MyClass.Site.Container.Remove(Me)
            End If

            RaiseEvent Disposed(Me, EventArgs.Empty)
        End SyncLock
    End Sub

    Public Overrides Function ToString() As String
        ' Returns whatever Name gives, which is Nothing for a column that has never been named or
        ' sited.
        Return Name
    End Function

    ''' <summary>
    ''' CallerMemberName fills strProperty with the calling property's name, so a call from the
    ''' Width setter reports "Width".
    ''' </summary>
    Private Sub RaisePropertyChanged(<CallerMemberName> Optional strProperty As String = Nothing)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(strProperty))
    End Sub

#End Region 'Methods

End Class
