' Keeps one of a set of enrolled textboxes marked as active, colouring each box by its state, and
' sends keypad input into the active box. Adding a box to EnrolledTextboxes hooks its click,
' mouse-down, focus and key-press events, and any of them makes that box active through the
' ActiveTextbox property. The KeyInputControl's Input, InputBackspace, InputClear and InputEnter
' events edit the active box's text or move to the next enrolled box. Each change of colour,
' active box or error state ends in UpdateTextboxColors, which repaints every enrolled box from
' the shared fields.
Imports System.ComponentModel

''' <summary>
''' A type of component that manages textboxes on a form, keeping one as 'active' at a time,
''' so they will remember the last one that was selected and listen to events from a numpad
''' to insert text into the active textbox.
''' </summary>
<DefaultEvent("EnterChainEndReached")>
Public Class ActiveTextboxManager
    Inherits Component

#Region " Component Designer generated code "

    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        ' Chaining to the parameterless constructor runs InitializeComponent before the manager is
        ' added to the designer's container, so the container disposes it with the form.
        MyClass.New()

        'Required for Windows.Forms Class Composition Designer support
        If (Not container Is Nothing) Then
            container.Add(Me)
        End If

    End Sub

    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

    End Sub

    'Component overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Only the inner components container is released here; event subscriptions on
            ' enrolled textboxes are not touched.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.  Do not modify it
    'using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
    End Sub

#End Region

    'Fields that retain the current settings.
    Private m_cActiveTextboxColor As Color = Drawing.Color.LightGreen
    ''' <summary>
    ''' These colours are read only by UpdateTextboxColors, so a change shows only after that method
    ''' runs, which each colour setter does.
    ''' </summary>
    Private m_cInactiveTextboxColor As Color = Drawing.Color.White
    Private m_cErrorTextboxColor As Color = Drawing.Color.Red

    ''' <summary>
    ''' WithEvents lets the Handles clauses below subscribe to ItemAdded and ItemRemoved, so
    ''' enrolling or removing a textbox wires or unwires its events automatically.
    ''' </summary>
    Private WithEvents m_lstEnrolledTextboxes As New TextBoxCollection
    Private m_txtActiveTextbox As TextBox
    ''' <summary>
    ''' Membership alone decides the error colour; SetErrorState keeps each textbox in the list at
    ''' most once.
    ''' </summary>
    Private m_lstErroredTextboxes As New List(Of TextBox)
    ''' <summary>
    ''' Because this field is WithEvents, assigning a new keypad through KeyInputControl moves the
    ''' four Handles subscriptions from the old keypad to the new one, and Nothing simply stops
    ''' keypad input.
    ''' </summary>
    Private WithEvents m_kiKeyInput As KeyInputBase

#Region " Events "

    <Description("Event fires when the Enter key is pressed, and the current textbox is the last one in the list.")>
    Public Event EnterChainEndReached As EventHandler

    <Description("Event fires just before a keypad enter event is processed.")>
    Public Event BeforeEnterKey As EventHandler(Of ActiveTextboxManagerCancellableEventArgs)

#End Region

#Region " Properties "

    <Browsable(True),
     Category("Appearance"),
     Description("Gets or sets the background color for active textboxes."),
     DefaultValue(GetType(Color), "LightGreen"),
     DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
     EditorBrowsable(EditorBrowsableState.Always)>
    Public Property ActiveTextboxColor As Color
        Get
            Return m_cActiveTextboxColor
        End Get
        Set(value As Color)
            ' Comparing first skips a repaint of all enrolled boxes when the same colour is
            ' assigned again.
            If Not m_cActiveTextboxColor.Equals(value) Then
                m_cActiveTextboxColor = value
                UpdateTextboxColors()
            End If
        End Set
    End Property

    <Browsable(True),
     Category("Appearance"),
     Description("Gets or sets the background color for inactive textboxes."),
     DefaultValue(GetType(Color), "White"),
     DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
     EditorBrowsable(EditorBrowsableState.Always)>
    Public Property InactiveTextboxColor As Color
        Get
            Return m_cInactiveTextboxColor
        End Get
        Set(value As Color)
            If Not m_cInactiveTextboxColor.Equals(value) Then
                m_cInactiveTextboxColor = value
                UpdateTextboxColors()
            End If
        End Set
    End Property

    <Browsable(True),
     Category("Appearance"),
     Description("Gets or sets the background color for errored textboxes."),
     DefaultValue(GetType(Color), "Red"),
     DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
     EditorBrowsable(EditorBrowsableState.Always)>
    Public Property ErrorTextboxColor As Color
        Get
            Return m_cErrorTextboxColor
        End Get
        Set(value As Color)
            If Not m_cErrorTextboxColor.Equals(value) Then
                m_cErrorTextboxColor = value
                UpdateTextboxColors()
            End If
        End Set
    End Property

    <Browsable(True),
     Category("Behaviour"),
     Description("Gets or sets a value indicating if the manager should react to keypad presses."),
     DefaultValue(True),
     DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
     EditorBrowsable(EditorBrowsableState.Always)>
    Public Property EnableKeyInteraction As Boolean = True

    <Browsable(False),
     Description("List of Textbox objects enrolled in this manager."),
     EditorBrowsable(EditorBrowsableState.Always)>
    Public ReadOnly Property EnrolledTextboxes As TextBoxCollection
        Get
            Return m_lstEnrolledTextboxes
        End Get
    End Property

    <Browsable(True),
     Category("Behaviour"),
     Description("Gets or sets the keypad control the manager should listen to."),
     DefaultValue(CStr(Nothing)),
     DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
     EditorBrowsable(EditorBrowsableState.Always)>
    Public Property KeyInputControl As KeyInputBase
        Get
            Return m_kiKeyInput
        End Get
        Set(value As KeyInputBase)
            m_kiKeyInput = value
        End Set
    End Property

    <Browsable(False),
     Description("Gets or sets the currently active Textbox."),
     DefaultValue(CStr(Nothing)),
     EditorBrowsable(EditorBrowsableState.Always)>
    Public Property ActiveTextbox As TextBox
        Get
            Return m_txtActiveTextbox
        End Get
        Set(value As TextBox)
            ' The box is recoloured before it is focused, and Nothing clears the highlight from
            ' all boxes without focusing anything.
            m_txtActiveTextbox = value
            UpdateTextboxColors()
            If m_txtActiveTextbox IsNot Nothing Then
                ' Focus raises GotFocus, which calls Textbox_Click; that handler sees the box is
                ' already active and returns, so this does not loop.
                m_txtActiveTextbox.Focus()
            End If
        End Set
    End Property

    <Browsable(True),
     Category("Behaviour"),
     Description("Gets or sets a value indicating if the Enter button should move to the next field."),
     DefaultValue(True),
     DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
     EditorBrowsable(EditorBrowsableState.Always)>
    Public Property EnterKeyBehaviour As Boolean = True

#End Region

#Region " Public Methods "

    ''' <summary>
    ''' Sets or resets the error status of a given textbox, and updates its colour.
    ''' </summary>
    ''' <param name="txtTextbox"></param>
    ''' <param name="blnState"></param>
    Public Sub SetErrorState(ByVal txtTextbox As TextBox, ByVal blnState As Boolean)
        ' A repaint happens only when membership really changes, so repeated calls with the same
        ' state do nothing.
        If blnState AndAlso Not m_lstErroredTextboxes.Contains(txtTextbox) Then
            m_lstErroredTextboxes.Add(txtTextbox)
            UpdateTextboxColors()
        ElseIf Not blnState AndAlso m_lstErroredTextboxes.Contains(txtTextbox) Then
            m_lstErroredTextboxes.Remove(txtTextbox)
            UpdateTextboxColors()
        End If
    End Sub

#End Region

#Region " Private Methods "

    Private Sub m_lstEnrolledTextboxes_ItemAdded(item As TextBox) Handles m_lstEnrolledTextboxes.ItemAdded
        ' Click, MouseDown and GotFocus all route to one handler, so tabbing into a box makes it
        ' active as well as clicking it.
        AddHandler item.Click, AddressOf Textbox_Click
        AddHandler item.MouseDown, AddressOf Textbox_Click
        AddHandler item.GotFocus, AddressOf Textbox_Click
        AddHandler item.KeyPress, AddressOf Textbox_KeyPress
    End Sub

    Private Sub m_lstEnrolledTextboxes_ItemRemoved(item As TextBox) Handles m_lstEnrolledTextboxes.ItemRemoved
        ' These must mirror the four AddHandler calls exactly, or a removed box would keep
        ' changing the active box.
        RemoveHandler item.Click, AddressOf Textbox_Click
        RemoveHandler item.MouseDown, AddressOf Textbox_Click
        RemoveHandler item.GotFocus, AddressOf Textbox_Click
        RemoveHandler item.KeyPress, AddressOf Textbox_KeyPress
    End Sub

    Private Sub Textbox_Click(sender As Object, e As System.EventArgs)
        Dim txtSender As TextBox = CType(sender, TextBox)
        ' Skipping the already active box avoids a second repaint and a Focus call that would
        ' raise GotFocus again.
        If txtSender IsNot m_txtActiveTextbox Then
            Me.ActiveTextbox = txtSender
        End If
    End Sub

    Private Sub Textbox_KeyPress(sender As Object, e As KeyPressEventArgs)
        ' A physical Enter key goes through the keypad's OnInputEnter when a keypad is assigned,
        ' so it takes the same path as the keypad Enter. Setting Handled stops the carriage
        ' return from reaching the textbox.
        If CType(sender, TextBox) Is m_txtActiveTextbox AndAlso e.KeyChar = vbCr Then
            If m_kiKeyInput IsNot Nothing Then
                m_kiKeyInput.OnInputEnter()
            Else
                ' With no keypad assigned the Enter handler is called directly, so physical Enter
                ' still moves to the next box.
                m_kiKeyInput_InputEnter()
            End If
            e.Handled = True
        End If
    End Sub

    Private Sub m_kiKeyInput_Input(strKeyChar As String) Handles m_kiKeyInput.Input
        If Me.EnableKeyInteraction AndAlso m_txtActiveTextbox IsNot Nothing Then
            ' Any selected text is replaced: it is removed first, then the key text is inserted at
            ' the old selection start. For "1234" with selection start 1 and length 2 and key "9",
            ' Remove gives "14" and the insert gives "194".
            Dim intSelectionStart As Integer = m_txtActiveTextbox.SelectionStart
            m_txtActiveTextbox.Text = m_txtActiveTextbox.Text.Remove(intSelectionStart, m_txtActiveTextbox.SelectionLength)
            m_txtActiveTextbox.SelectionStart = intSelectionStart
            m_txtActiveTextbox.SelectionLength = 0
            m_txtActiveTextbox.Text = m_txtActiveTextbox.Text.Substring(0, intSelectionStart) & strKeyChar & m_txtActiveTextbox.Text.Substring(intSelectionStart)
            ' The caret is left just after the inserted text, position 2 in the example, so
            ' successive keypad presses type in order.
            m_txtActiveTextbox.SelectionStart = intSelectionStart + strKeyChar.Length
            ' Focus puts keyboard focus back on the active box after the edit.
            m_txtActiveTextbox.Focus()
        End If
    End Sub
    Private Sub m_kiKeyInput_InputBackspace() Handles m_kiKeyInput.InputBackspace
        If Me.EnableKeyInteraction AndAlso m_txtActiveTextbox IsNot Nothing Then
            Dim intSelectionStart As Integer = m_txtActiveTextbox.SelectionStart
            ' A selection is deleted as a whole; otherwise the single character before the caret
            ' is removed, and at position 0 nothing changes.
            If m_txtActiveTextbox.SelectionLength > 0 Then
                m_txtActiveTextbox.Text = m_txtActiveTextbox.Text.Remove(intSelectionStart, m_txtActiveTextbox.SelectionLength)
                m_txtActiveTextbox.SelectionStart = intSelectionStart
            ElseIf intSelectionStart > 0 Then
                m_txtActiveTextbox.Text = m_txtActiveTextbox.Text.Remove(intSelectionStart - 1, 1)
                ' The caret moves back one so it stays where the removed character was.
                m_txtActiveTextbox.SelectionStart = intSelectionStart - 1
            End If
            m_txtActiveTextbox.Focus()
        End If
    End Sub
    Private Sub m_kiKeyInput_InputClear() Handles m_kiKeyInput.InputClear
        If Me.EnableKeyInteraction AndAlso m_txtActiveTextbox IsNot Nothing Then
            ' Clearing removes all text regardless of any selection.
            m_txtActiveTextbox.Text = ""
            m_txtActiveTextbox.Focus()
        End If
    End Sub
    Private Sub m_kiKeyInput_InputEnter() Handles m_kiKeyInput.InputEnter
        If Me.EnableKeyInteraction AndAlso m_txtActiveTextbox IsNot Nothing Then
            ' Enter does nothing when EnterKeyBehaviour is off or the active box was never
            ' enrolled, so IndexOf below always finds it.
            If EnterKeyBehaviour AndAlso m_lstEnrolledTextboxes.Contains(m_txtActiveTextbox) Then
                Dim eObject As New ActiveTextboxManagerCancellableEventArgs
                RaiseEvent BeforeEnterKey(Me, eObject)
                ' A handler that sets Cancel stops the move and also stops EnterChainEndReached
                ' from firing.
                If eObject.Cancel Then Return
                Dim intCurrentIndex As Integer = m_lstEnrolledTextboxes.IndexOf(m_txtActiveTextbox)
                If intCurrentIndex < m_lstEnrolledTextboxes.Count - 1 Then
                    ' If we aren't already at the last textbox, go to the next enabled one if there is one, 
                    ' otherwise carry on down the textbox chain until we find one.  If there are none, carry on.
                    While intCurrentIndex < m_lstEnrolledTextboxes.Count - 1
                        ' Boxes that are disabled or read-only are skipped. With enrolled boxes A,
                        ' B (disabled) and C and A active, index 0 checks B, fails, then index 1
                        ' checks C and makes it active.
                        If m_lstEnrolledTextboxes(intCurrentIndex + 1).Enabled AndAlso Not m_lstEnrolledTextboxes(intCurrentIndex + 1).ReadOnly Then
                            Me.ActiveTextbox = m_lstEnrolledTextboxes(intCurrentIndex + 1)
                            Return
                        End If
                        intCurrentIndex += 1
                    End While
                    ' If we get past the list of enabled textboxes before we find one, consider the enter chain at an end.
                    RaiseEvent EnterChainEndReached(Me, EventArgs.Empty)
                Else
                    ' If we are at the end of the list of textboxes, the enter chain is at an end.
                    RaiseEvent EnterChainEndReached(Me, EventArgs.Empty)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Precedence is read-only, then error, then active, then inactive, so a read-only box always
    ''' gets ButtonFace even when errored or active. Only enrolled boxes are painted; an errored or
    ''' active box that is not enrolled keeps its own colour.
    ''' </summary>
    Private Sub UpdateTextboxColors()
        For Each txtEnrolledTextbox As TextBox In m_lstEnrolledTextboxes
            If txtEnrolledTextbox.ReadOnly Then
                txtEnrolledTextbox.BackColor = Color.FromKnownColor(KnownColor.ButtonFace)
            ElseIf m_lstErroredTextboxes.Contains(txtEnrolledTextbox) Then
                txtEnrolledTextbox.BackColor = ErrorTextboxColor
            ElseIf txtEnrolledTextbox Is m_txtActiveTextbox Then
                txtEnrolledTextbox.BackColor = ActiveTextboxColor
            Else
                txtEnrolledTextbox.BackColor = InactiveTextboxColor
            End If
        Next
    End Sub

#End Region

End Class
