''' <summary>
''' An on-screen keyboard control that turns clicks on its buttons into KeyInputBase input events.
''' Enter and Backspace raise their own events. Every other button looks up its table entry by the
''' number in its Tag and passes the resulting string to OnInput. The shift and caps check boxes are
''' shared state: toggling either shift box keeps the pair in step, and each toggle relabels every
''' numeric-tagged button in tlpLayout through the same GetChar lookup, so the labels always match
''' what a click would output.
''' </summary>
Public Class Keyboard

    Inherits KeyInputBase

    ''' <summary>
    ''' One key's ID, which is matched against a button's Tag, plus the strings it produces for the
    ''' four shift and caps combinations.
    ''' </summary>
    Private Structure KeyboardKey

        Public intKeyID As Integer
        ''' <summary>
        ''' False for Backspace, Tab, Caps and SHIFT. Their entries only supply a label, and the
        ''' click handler emits nothing for them.
        ''' </summary>
        Public blnOutputsChar As Boolean
        Public strNormal As String
        Public strShift As String
        Public strCaps As String
        Public strShiftCaps As String

        ''' <summary>
        ''' Single-string form, where all four states show the same text. It is used for the
        ''' non-character keys and the space bar.
        ''' </summary>
        Public Sub New(ByVal intKeyID As Integer, ByVal blnOutputsChar As Boolean, ByVal strNormal As String)

            Me.intKeyID = intKeyID
            Me.blnOutputsChar = blnOutputsChar

            Me.strNormal = strNormal
            Me.strShift = strNormal
            Me.strCaps = strNormal
            Me.strShiftCaps = strNormal

        End Sub

        ''' <summary>
        ''' Two-string form for symbol keys, where caps lock has no effect. Caps alone gives
        ''' strNormal, and shift with caps gives strShift.
        ''' </summary>
        Public Sub New(ByVal intKeyID As Integer, ByVal blnOutputsChar As Boolean, ByVal strNormal As String, ByVal strShift As String)

            Me.intKeyID = intKeyID
            Me.blnOutputsChar = blnOutputsChar

            Me.strNormal = strNormal
            Me.strShift = strShift
            Me.strCaps = strNormal
            Me.strShiftCaps = strShift

        End Sub

        ''' <summary>
        ''' Full form used by letter keys, where shift and caps cancel out. For example,
        ''' "q","Q","Q","q" yields "q" when shift and caps are both on.
        ''' </summary>
        Public Sub New(ByVal intKeyID As Integer, ByVal blnOutputsChar As Boolean, ByVal strNormal As String, ByVal strShift As String, ByVal strCaps As String, ByVal strShiftCaps As String)

            Me.intKeyID = intKeyID
            Me.blnOutputsChar = blnOutputsChar

            Me.strNormal = strNormal
            Me.strShift = strShift
            Me.strCaps = strCaps
            Me.strShiftCaps = strShiftCaps

        End Sub

        ''' <summary>
        ''' The four branches cover every Boolean combination, so the final Else returning Nothing
        ''' cannot be reached.
        ''' </summary>
        Public Function GetChar(ByVal blnShifted As Boolean, ByVal blnCapsLock As Boolean) As String

            If Not blnShifted AndAlso Not blnCapsLock Then
                Return strNormal
            ElseIf blnShifted AndAlso Not blnCapsLock Then
                Return strShift
            ElseIf Not blnShifted AndAlso blnCapsLock Then
                Return strCaps
            ElseIf blnShifted AndAlso blnCapsLock Then
                Return strShiftCaps
            Else
                Return Nothing
            End If

        End Function

    End Structure

    ''' <summary>
    ''' Reads and writes the Backspace button's Enabled state directly. Disabling the button also
    ''' stops its click from reaching OnInputBackspace.
    ''' </summary>
    Public Overrides Property EnableBackspace As Boolean
        Get
            Return butBackspace.Enabled
        End Get
        Set(value As Boolean)
            butBackspace.Enabled = value
        End Set
    End Property

    Public Overrides Property EnableEnter As Boolean
        Get
            Return butEnter.Enabled
        End Get
        Set(value As Boolean)
            butEnter.Enabled = value
        End Set
    End Property

    ''' <summary>
    ''' GetKey searches this table linearly, and its IDs must match the button Tags. IDs 68 to 70
    ''' have no entry, so a button tagged with one of them gets GetKey's -1 fallback.
    ''' </summary>
    Private m_akkKeys() As KeyboardKey = New KeyboardKey() _
    {
        New KeyboardKey(15, True, "`", "~"),
        New KeyboardKey(16, True, "1", "!"),
        New KeyboardKey(17, True, "2", "@"),
        New KeyboardKey(18, True, "3", "#"),
        New KeyboardKey(19, True, "4", "$"),
        New KeyboardKey(20, True, "5", "%"),
        New KeyboardKey(21, True, "6", "^"),
        New KeyboardKey(22, True, "7", "&"),
        New KeyboardKey(23, True, "8", "*"),
        New KeyboardKey(24, True, "9", "("),
        New KeyboardKey(25, True, "0", ")"),
        New KeyboardKey(26, True, "-", "_"),
        New KeyboardKey(27, True, "=", "+"),
        New KeyboardKey(28, False, "Backspace"),
        New KeyboardKey(29, False, "Tab"),
        New KeyboardKey(30, True, "q", "Q", "Q", "q"),
        New KeyboardKey(31, True, "w", "W", "W", "w"),
        New KeyboardKey(32, True, "e", "E", "E", "e"),
        New KeyboardKey(33, True, "r", "R", "R", "r"),
        New KeyboardKey(34, True, "t", "T", "T", "t"),
        New KeyboardKey(35, True, "y", "Y", "Y", "y"),
        New KeyboardKey(36, True, "u", "U", "U", "u"),
        New KeyboardKey(37, True, "i", "I", "I", "i"),
        New KeyboardKey(38, True, "o", "O", "O", "o"),
        New KeyboardKey(39, True, "p", "P", "P", "p"),
        New KeyboardKey(40, True, "[", "{"),
        New KeyboardKey(41, True, "]", "}"),
        New KeyboardKey(42, True, "\", "|"),
        New KeyboardKey(43, False, "Caps"),
        New KeyboardKey(44, True, "a", "A", "A", "a"),
        New KeyboardKey(45, True, "s", "S", "S", "s"),
        New KeyboardKey(46, True, "d", "D", "D", "d"),
        New KeyboardKey(47, True, "f", "F", "F", "f"),
        New KeyboardKey(48, True, "g", "G", "G", "g"),
        New KeyboardKey(49, True, "h", "H", "H", "h"),
        New KeyboardKey(50, True, "j", "J", "J", "j"),
        New KeyboardKey(51, True, "k", "K", "K", "k"),
        New KeyboardKey(52, True, "l", "L", "L", "l"),
        New KeyboardKey(53, True, ";", ":"),
        New KeyboardKey(54, True, "'", """"),
        New KeyboardKey(55, False, "Enter"),
        New KeyboardKey(56, False, "SHIFT"),
        New KeyboardKey(57, True, "z", "Z", "Z", "z"),
        New KeyboardKey(58, True, "x", "X", "X", "x"),
        New KeyboardKey(59, True, "c", "C", "C", "c"),
        New KeyboardKey(60, True, "v", "V", "V", "v"),
        New KeyboardKey(61, True, "b", "B", "B", "b"),
        New KeyboardKey(62, True, "n", "N", "N", "n"),
        New KeyboardKey(63, True, "m", "M", "M", "m"),
        New KeyboardKey(64, True, ",", "<"),
        New KeyboardKey(65, True, ".", ">"),
        New KeyboardKey(66, True, "/", "?"),
        New KeyboardKey(67, False, "SHIFT"),
        New KeyboardKey(71, True, " ")
    }

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub butKeypad_Click(sender As Object, e As EventArgs) Handles but71.Click, but66.Click, but65.Click, but64.Click, _
                                                                          but63.Click, but62.Click, but61.Click, but60.Click, _
                                                                          but59.Click, but58.Click, but57.Click, butEnter.Click, _
                                                                          but54.Click, but53.Click, but52.Click, but51.Click, _
                                                                          but50.Click, but49.Click, but48.Click, but47.Click, _
                                                                          but46.Click, but45.Click, but44.Click, but42.Click, _
                                                                          but41.Click, but40.Click, but39.Click, but38.Click, _
                                                                          but37.Click, but36.Click, but35.Click, but34.Click, _
                                                                          but33.Click, but32.Click, but31.Click, but30.Click, _
                                                                          butBackspace.Click, but27.Click, but26.Click, but25.Click, _
                                                                          but24.Click, but23.Click, but22.Click, but21.Click, _
                                                                          but20.Click, but19.Click, but18.Click, but17.Click, _
                                                                          but16.Click, butTab.Click, but15.Click

        ' The cast holds because every control in the Handles list is a Button.
        Dim bK As Button = DirectCast(sender, Button)
        If bK Is butEnter Then
            OnInputEnter()
        ElseIf bK Is butBackspace Then
            OnInputBackspace()
        Else
            ' Otherwise, some other character
            Dim strKey As String
            ' CInt requires a numeric Tag. Enter and Backspace are matched by reference before
            ' this point, so their Tags are never read here. Tab (ID 29) is looked up but outputs
            ' no character, so clicking it produces no input.
            Dim kk As KeyboardKey = GetKey(CInt(bK.Tag))
            If kk.blnOutputsChar Then
                ' Only the left shift box is read, because the CheckedChanged handlers keep the
                ' right box equal to it.
                strKey = kk.GetChar(chkLShift.Checked, chkCaps.Checked)
                OnInput(strKey)
            End If
        End If

    End Sub

    Private Sub chkLShift_CheckedChanged(sender As Object, e As EventArgs) Handles chkLShift.CheckedChanged
        ' Setting the other box fires its handler, which writes the same value back to this box.
        ' CheckedChanged only fires when the value actually changes, so the exchange stops after
        ' one round, and SetShiftMode runs twice per toggle.
        chkRShift.Checked = chkLShift.Checked
        SetShiftMode(chkLShift.Checked, chkCaps.Checked)
    End Sub

    Private Sub chkRShift_CheckedChanged(sender As Object, e As EventArgs) Handles chkRShift.CheckedChanged
        chkLShift.Checked = chkRShift.Checked
        SetShiftMode(chkRShift.Checked, chkCaps.Checked)
    End Sub

    Private Sub chkCaps_CheckedChanged(sender As Object, e As EventArgs) Handles chkCaps.CheckedChanged
        SetShiftMode(chkLShift.Checked, chkCaps.Checked)
    End Sub

    ''' <summary>
    ''' Rewrites each key's caption so the display matches the current shift and caps state.
    ''' </summary>
    Private Sub SetShiftMode(ByVal blnShifted As Boolean, ByVal blnCapsLock As Boolean)

        For Each ctrlThis As Object In tlpLayout.Controls
            If TypeOf ctrlThis Is Button Then
                Dim bK As Button = CType(ctrlThis, Button)
                ' Skips buttons whose Tag is missing or non-numeric, so the CInt below cannot
                ' fail.
                If bK.Tag IsNot Nothing AndAlso IsNumeric(bK.Tag) Then
                    Dim kk As KeyboardKey = GetKey(CInt(bK.Tag))
                    ' ID -1 means the Tag has no table entry, so that button keeps its existing
                    ' text.
                    If kk.intKeyID >= 0 Then
                        ' A single & in Button text is treated as a mnemonic prefix and not shown,
                        ' so it is doubled here to appear literally. Only the caption changes;
                        ' clicking the key still outputs "&".
                        If kk.GetChar(blnShifted, blnCapsLock) = "&" Then
                            bK.Text = "&&"
                        Else
                            bK.Text = kk.GetChar(blnShifted, blnCapsLock)
                        End If
                    End If
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Returns the first entry with a matching ID. When nothing matches, it returns a fallback with
    ''' ID -1, blnOutputsChar False and empty text, so callers get no exception and the click
    ''' handler outputs nothing.
    ''' </summary>
    Private Function GetKey(ByVal intKeyID As Integer) As KeyboardKey
        For Each kkThis As KeyboardKey In m_akkKeys
            If kkThis.intKeyID = intKeyID Then
                Return kkThis
            End If
        Next
        Return New KeyboardKey(-1, False, "")
    End Function

End Class
