' Presents the available tares as a single row of equal-width toggle buttons and reports the
' user's choice through TareSelected. On Load it builds one TareEntry per active tare read from
' the database, or a fixed demo set in the designer, and hosts each entry's RadioButton as a child
' control placed by TareLayout. Checking a button flows from its CheckedChanged through
' TareEntry.TareSelected to this control's handler, which records the value and raises
' TareSelected. Setting TareValue goes the other way, checking the button whose value matches
' within 0.0005.
Option Explicit On
Option Strict On

Imports System.Windows.Forms
Imports System.Data.SqlClient
Imports System.Drawing

<System.ComponentModel.DefaultEvent("TareSelected")> _
Partial Public Class TareSelector

#Region "Class Variables and Properties"

    Private m_tlLayoutEngine As TareLayout
    ''' <summary>
    ''' Created on first request, so every layout pass of this control goes through TareLayout.
    ''' </summary>
    Public Overrides ReadOnly Property LayoutEngine As Layout.LayoutEngine
        Get
            If m_tlLayoutEngine Is Nothing Then
                m_tlLayoutEngine = New TareLayout
            End If
            Return m_tlLayoutEngine
        End Get
    End Property

    ''' <summary>
    ''' Holds one entry per child button, in the same order as Controls; each reload disposes and
    ''' replaces the whole list.
    ''' </summary>
    Private m_lstTareEntries As New List(Of TareEntry)

    ''' <summary>
    ''' Stays False until TareValue is first set, so the first assignment is applied even when it
    ''' equals the default zero.
    ''' </summary>
    Private m_blnTareSet As Boolean
    Private m_decTareValue As Decimal
    <System.ComponentModel.Browsable(False)>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Property TareValue As Decimal
        Get
            Return m_decTareValue
        End Get
        Set(value As Decimal)
            ' A value within 0.0005 of the current one is ignored, e.g. setting 0.1003 after 0.1
            ' changes nothing. Only entries already loaded are matched, so a value set before Load
            ' is stored but checks no button.
            If (m_blnTareSet = False) OrElse (Math.Abs(m_decTareValue - value) > 0.0005) Then
                m_decTareValue = value
                m_blnTareSet = True
                SelectAppropriateTare(m_decTareValue)
            End If
        End Set
    End Property

    Public ReadOnly Property NumTares As Integer
        Get
            Return m_lstTareEntries.Count
        End Get
    End Property
#End Region

#Region "Events"
    Public Event TareSelected As EventHandler
#End Region

#Region "Event Handlers"

    Private Sub TareSelector_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If Not DesignMode Then
            LoadTares()
        Else
            LoadDemoTares()
        End If
    End Sub

    Private Sub TareEntry_TareSelected(sender As Object, e As EventArgs)
        Dim teEntry As TareEntry = TryCast(sender, TareEntry)
        If teEntry IsNot Nothing Then
            ' Writes the field rather than the property, so SelectAppropriateTare isn't run again
            ' for a change that came from the buttons themselves.
            m_decTareValue = teEntry.TareValue
            RaiseEvent TareSelected(Me, EventArgs.Empty)
        End If
    End Sub

#End Region

#Region "Methods"

    Private Sub LoadTares()
        Me.SuspendLayout()
        ' Child buttons are removed before their entries are disposed, and handlers are unhooked
        ' so that old entries no longer reach this control.
        Me.Controls.Clear()

        For Each teEntry As TareEntry In m_lstTareEntries
            RemoveHandler teEntry.TareSelected, AddressOf TareEntry_TareSelected
            teEntry.Dispose()
        Next
        m_lstTareEntries.Clear()

        ' The connection stays open only while the list is read; the order of the returned entries
        ' becomes the left-to-right button order.
        Using scConnection As New SqlConnection(modGlobals.g_strConnectionString)
            scConnection.Open()
            m_lstTareEntries = TareEntry.Load(scConnection)
            scConnection.Close()
        End Using

        For Each teEntry As TareEntry In m_lstTareEntries
            AddHandler teEntry.TareSelected, AddressOf TareEntry_TareSelected
            Me.Controls.Add(teEntry.RadioButton)
        Next

        ' Resuming with True runs one layout pass through TareLayout for all the new buttons.
        Me.ResumeLayout(True)
    End Sub

    Private Sub LoadDemoTares()
        Me.SuspendLayout()
        Me.Controls.Clear()

        For Each teEntry As TareEntry In m_lstTareEntries
            RemoveHandler teEntry.TareSelected, AddressOf TareEntry_TareSelected
            teEntry.Dispose()
        Next
        m_lstTareEntries.Clear()

        m_lstTareEntries = TareEntry.LoadDemo()

        For Each teEntry As TareEntry In m_lstTareEntries
            AddHandler teEntry.TareSelected, AddressOf TareEntry_TareSelected
            Me.Controls.Add(teEntry.RadioButton)
        Next

        Me.ResumeLayout(True)
    End Sub

    Private Sub SelectAppropriateTare(decTareValue As Decimal)
        For Each teEntry As TareEntry In m_lstTareEntries
            ' The setter's 0.0005 tolerance decides the match. Checking a button raises its
            ' CheckedChanged, so a newly checked match also raises TareSelected.
            If Math.Abs(teEntry.TareValue - decTareValue) < 0.0005 Then
                teEntry.RadioButton.Checked = True
            Else
                teEntry.RadioButton.Checked = False
            End If
        Next
    End Sub

#End Region

#Region "TareEntry Class"

    ''' <summary>
    ''' Pairs one tare value with the toggle button that selects it, and turns that button's check
    ''' into a TareSelected event; the entry owns and disposes its button.
    ''' </summary>
    Private Class TareEntry
        Implements IDisposable

#Region "Class Variables and Properties"

        Public ReadOnly RadioButton As RadioButton
        Public ReadOnly TareValue As Decimal

#End Region

#Region "Events"
        Public Event TareSelected As EventHandler
#End Region

#Region "Constructor / Destructor"
        Private Sub New(ptTare As DbPcsPosTare)
            Dim strName As String = ptTare.PosTareName
            ' An unnamed tare is labelled from its value, e.g. 0.25 becomes "0.250kg".
            If strName Is Nothing Then
                strName = ptTare.PosTareValue.ToString("N3") & "kg"
            End If

            RadioButton = CreateRadioButton(strName)
            TareValue = ptTare.PosTareValue
            AddHandler RadioButton.CheckedChanged, AddressOf RadioButton_CheckedChanged
        End Sub

        Private Sub New(decTareValue As Decimal, strName As String)
            RadioButton = CreateRadioButton(strName)
            TareValue = decTareValue
            AddHandler RadioButton.CheckedChanged, AddressOf RadioButton_CheckedChanged
        End Sub

        Public Shared Function Load(scConnection As SqlConnection) As List(Of TareEntry)
            Dim lstToReturn As New List(Of TareEntry)

            For Each ptTare As DbPcsPosTare In DbPcsPosTare.LoadAllActiveSorted(scConnection, Nothing)
                lstToReturn.Add(New TareEntry(ptTare))
            Next

            Return lstToReturn
        End Function

        Public Shared Function LoadDemo() As List(Of TareEntry)
            Dim lstToReturn As New List(Of TareEntry)

            lstToReturn.Add(New TareEntry(0D, "None"))
            lstToReturn.Add(New TareEntry(0.005D, "5 g"))
            lstToReturn.Add(New TareEntry(0.1D, "100 g"))

            Return lstToReturn
        End Function

        Private Shared Function CreateRadioButton(strName As String) As RadioButton
            Dim rbnToReturn As New RadioButton
            rbnToReturn.Text = strName
            rbnToReturn.TextAlign = ContentAlignment.MiddleCenter
            ' Button appearance draws the radio button as a toggle button with centred text.
            rbnToReturn.Appearance = Appearance.Button

            Return rbnToReturn
        End Function

        Protected Overridable Sub Dispose(disposing As Boolean)
            ' The flag makes every Dispose call after the first do nothing.
            If Not m_blnDisposed Then
                If disposing AndAlso (RadioButton IsNot Nothing) Then
                    RemoveHandler RadioButton.CheckedChanged, AddressOf RadioButton_CheckedChanged
                    RadioButton.Dispose()
                End If
                m_blnDisposed = True
            End If
        End Sub
#End Region

#Region "IDisposable"

        Private m_blnDisposed As Boolean

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

#End Region

#Region "Event Handlers"
        Private Sub RadioButton_CheckedChanged(sender As Object, e As EventArgs)
            Dim rbnTareControl As RadioButton = TryCast(sender, RadioButton)
            ' CheckedChanged also fires when a button is unchecked; only the checked transition is
            ' reported, so one selection raises one event.
            If (rbnTareControl IsNot Nothing) AndAlso rbnTareControl.Checked Then
                RaiseEvent TareSelected(Me, EventArgs.Empty)
            End If
        End Sub
#End Region
    End Class

#End Region

#Region "TareLayout Class"

    Private Class TareLayout
        Inherits Layout.LayoutEngine

#Region "Class Variables and Properties"

#End Region

#Region "Constructor/Destructor"

#End Region

#Region "Overrides - Layout.LayoutEngine"

        Public Overrides Function Layout(container As Object, layoutEventArgs As LayoutEventArgs) As Boolean
            Dim tsTareSelector As TareSelector = TryCast(container, TareSelector)

            If tsTareSelector IsNot Nothing Then
                Dim sngBaseSpacing As Single
                Dim sngButtonWidth As Single

                ' Get the basic spacing
                sngBaseSpacing = Math.Max((tsTareSelector.Controls.Count - 1), 0) * 6

                ' Get the button width
                sngButtonWidth = (tsTareSelector.ClientSize.Width - sngBaseSpacing) / tsTareSelector.Controls.Count

                ' Buttons share the client width with 6-pixel gaps between them and take the full
                ' height. For a width of 300 and 3 buttons, the gaps total 12, each button is (300
                ' - 12) / 3 = 96 wide, and the buttons sit at x = 0, 102 and 204.
                Dim sngPosition As Single = 0.0F

                For Each conButton As Control In tsTareSelector.Controls
                    conButton.Location = New Point(CInt(sngPosition), 0)
                    conButton.Size = New Size(CInt(sngButtonWidth), tsTareSelector.ClientSize.Height)

                    sngPosition = sngPosition + sngButtonWidth + 6
                Next
            End If

            ' False tells the parent that it need not lay itself out again after this pass.
            Return False
        End Function

#End Region
    End Class

#End Region

End Class
