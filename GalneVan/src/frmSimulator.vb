' Simulates a point-of-sale station's devices (scale, barcode scanner, line display, cash drawer
' and two receipt printers) on one form, so host code can run without hardware. Host code sets the
' Open and Active properties from any thread. Each setter stores its flag under m_objSyncRoot and
' passes the label update to the UI thread through TryInvoke. Input leaves through two events: the
' scale timer raises WeightObtained while the scale is open and active, and the scan buttons build
' barcode strings and raise OnScan. Output arrives through LineDisplaySetText, LineDisplayClear,
' OpenCashDrawer, Print1 and Print2, which write characters, pop the drawer or render receipts
' into listed bitmaps.
Imports Valtatia.Barcoding.Parsing
Imports Valtatia.POS.ReceiptRendering
Imports Valtatia.POS.ReceiptEntities

Public Class frmSimulator
    ''' <summary>
    ''' Pairs a rendered receipt bitmap with the moment it was listed, so each printer list box can
    ''' show one entry per printed receipt.
    ''' </summary>
    Private Class ReceiptEntry
        Public Sub New(ByVal bReceiptBitmap As Bitmap)
            ' Set at construction, which happens inside the UI-thread lambda of Print1 or Print2.
            ' The time is therefore when the entry was added to the list, not when rendering
            ' began.
            _Timestamp = DateTime.Now
            _ReceiptBitmap = bReceiptBitmap
        End Sub

        Private _Timestamp As DateTime
        Public ReadOnly Property Timestamp() As DateTime
            Get
                Return _Timestamp
            End Get
        End Property

        Private _ReceiptBitmap As Bitmap
        Public ReadOnly Property ReceiptBitmap() As Bitmap
            Get
                Return _ReceiptBitmap
            End Get
        End Property

        ''' <summary>
        ''' The list boxes display items by their ToString text, so this is each receipt's label. In
        ''' .NET custom formats "/" becomes the current culture's date separator.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Timestamp.ToString("yyyy/MM/dd HH:mm:ss")
        End Function
    End Class

    ''' <summary>
    ''' Raised on each scale timer tick while both ScaleOpen and ScaleActive are true. It carries
    ''' the weight last accepted by the Set button, which is zero until then.
    ''' </summary>
    Public Event WeightObtained(ByVal decWeight As Decimal)
    ''' <summary>
    ''' Raised by each scan button with the finished barcode text. Because the buttons raise it from
    ''' their click handlers, handlers run on the UI thread.
    ''' </summary>
    Public Event OnScan(ByVal strBarcode As String)

    ''' <summary>
    ''' A single lock shared by every device flag and simulated value, so host threads and UI
    ''' handlers read and write them consistently.
    ''' </summary>
    Private m_objSyncRoot As New Object

    Private m_blnScaleOpen As Boolean
    ''' <summary>
    ''' Both accessors lock so host threads can call them. The queued label refresh reads the field
    ''' again when it runs, so if several sets were queued the label shows the latest value.
    ''' </summary>
    Public Property ScaleOpen() As Boolean
        Get
            SyncLock m_objSyncRoot
                Return m_blnScaleOpen
            End SyncLock
        End Get
        Set(ByVal value As Boolean)
            SyncLock m_objSyncRoot
                m_blnScaleOpen = value

                ' TryInvoke may only queue this lambda, so the lock can be released before it
                ' runs, and the label may change a moment after the setter returns.
                Me.TryInvoke(Sub()
                                 Me.lblScaleOpen.ForeColor = If(m_blnScaleOpen, Color.Green, Color.Red)
                                 Me.lblScaleOpen.Text = If(m_blnScaleOpen, "Open", "Closed")
                             End Sub)
            End SyncLock
        End Set
    End Property

    Private m_blnScaleActive As Boolean
    ''' <summary>
    ''' Together with ScaleOpen this gates WeightObtained. Either flag being false silences the
    ''' scale without touching the stored weight.
    ''' </summary>
    Public Property ScaleActive() As Boolean
        Get
            SyncLock m_objSyncRoot
                Return m_blnScaleActive
            End SyncLock
        End Get
        Set(ByVal value As Boolean)
            SyncLock m_objSyncRoot
                m_blnScaleActive = value

                Me.TryInvoke(Sub()
                                 Me.lblScaleActive.ForeColor = If(m_blnScaleActive, Color.Green, Color.Red)
                                 Me.lblScaleActive.Text = If(m_blnScaleActive, "Active", "Inactive")
                             End Sub)
            End SyncLock
        End Set
    End Property

    ''' <summary>
    ''' The simulated weight. It is written only by butScaleSet_Click and read by the timer, both
    ''' under the lock.
    ''' </summary>
    Private m_decScaleWeight As Decimal
    Private Sub butScaleSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butScaleSet.Click
        Dim decWeight As Decimal

        ' Text that does not parse is ignored and the previous weight stays; for example "abc"
        ' leaves 1.25 in place if 1.25 was set before.
        If Decimal.TryParse(Me.txtScaleNewWeight.Text, decWeight) Then
            SyncLock m_objSyncRoot
                m_decScaleWeight = decWeight
            End SyncLock
        End If
    End Sub

    Private Sub timScaleTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timScaleTimer.Tick
        Dim blnEnabled As Boolean
        Dim decWeight As Decimal

        SyncLock m_objSyncRoot
            blnEnabled = m_blnScaleOpen And m_blnScaleActive
            decWeight = m_decScaleWeight

            ' The weight label refreshes on every tick, even while the scale is closed or
            ' inactive.
            Me.lblScaleCurrentWeight.Text = String.Format("Current Weight: {0} kg", m_decScaleWeight)
        End SyncLock

        ' Raising the event after the lock is released keeps m_objSyncRoot free for other threads
        ' while handlers run, however long they take.
        If blnEnabled Then
            RaiseEvent WeightObtained(decWeight)
        End If
    End Sub

    Private m_blnScannerOpen As Boolean
    ''' <summary>
    ''' Besides the label, this enables or disables the whole scanner tab page, so its scan buttons
    ''' can't be used while the scanner is closed.
    ''' </summary>
    Public Property ScannerOpen() As Boolean
        Get
            SyncLock m_objSyncRoot
                Return m_blnScannerOpen
            End SyncLock
        End Get
        Set(ByVal value As Boolean)
            SyncLock m_objSyncRoot
                m_blnScannerOpen = value

                Me.TryInvoke(Sub()
                                 Me.lblScannerOpen.ForeColor = If(m_blnScannerOpen, Color.Green, Color.Red)
                                 Me.lblScannerOpen.Text = If(m_blnScannerOpen, "Open", "Closed")
                                 Me.tpScanner.Enabled = m_blnScannerOpen
                             End Sub)
            End SyncLock
        End Set
    End Property

    Private m_blnScannerActive As Boolean
    Public Property ScannerActive() As Boolean
        Get
            SyncLock m_objSyncRoot
                Return m_blnScannerActive
            End SyncLock
        End Get
        Set(ByVal value As Boolean)
            SyncLock m_objSyncRoot
                m_blnScannerActive = value

                Me.TryInvoke(Sub()
                                 Me.lblScannerActive.ForeColor = If(m_blnScannerActive, Color.Green, Color.Red)
                                 Me.lblScannerActive.Text = If(m_blnScannerActive, "Active", "Inactive")
                             End Sub)
            End SyncLock
        End Set
    End Property

    ''' <summary>
    ''' Parsed by Ean13Var_TextChanged and reused by butEan13Var5Scan_Click. It matches the boxes
    ''' because the scan button is enabled only right after a successful parse of their current
    ''' text.
    ''' </summary>
    Private m_decScannerEAN13Price As Decimal
    ''' <summary>
    ''' Enables the variable-price EAN-13 scan only for an all-digit code of length 6 or 7 whose
    ''' price fits. A 6-digit code allows 0 to 999.99 and a 7-digit code 0 to 99.99. For example
    ''' "123456" with "150" enables the button, while "1234567" with "150" does not.
    ''' </summary>
    Private Sub Ean13Var_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtScannerEan13VarCode.TextChanged, txtScannerEan13VarPrice.TextChanged
        ' Checked first, so any non-digit disables the button whatever the length. An empty code
        ' passes this test but falls to the final branch.
        If Me.txtScannerEan13VarCode.Text Like "*[!0-9]*" Then
            Me.butScannerEan13VarScan.Enabled = False
        ElseIf Me.txtScannerEan13VarCode.Text.Length = 6 Then
            Me.butScannerEan13VarScan.Enabled = Decimal.TryParse(Me.txtScannerEan13VarPrice.Text, m_decScannerEAN13Price) AndAlso m_decScannerEAN13Price >= 0 AndAlso m_decScannerEAN13Price <= 999.99D
        ElseIf Me.txtScannerEan13VarCode.Text.Length = 7 Then
            Me.butScannerEan13VarScan.Enabled = Decimal.TryParse(Me.txtScannerEan13VarPrice.Text, m_decScannerEAN13Price) AndAlso m_decScannerEAN13Price >= 0 AndAlso m_decScannerEAN13Price <= 99.99D
        Else
            Me.butScannerEan13VarScan.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Parsed optional EAN-128 fields. Nothing means the field is left out, either because its box
    ''' is empty or because its text did not parse.
    ''' </summary>
    Private m_decScannerEan128Weight As System.Nullable(Of Decimal)
    Private m_decScannerEan128Price As System.Nullable(Of Decimal)
    Private m_decScannerEan128PricePerUnit As System.Nullable(Of Decimal)
    Private m_decScannerEan128Quantity As System.Nullable(Of Decimal)

    ''' <summary>
    ''' All six EAN-128 boxes share this handler, so every edit re-checks the whole form. The serial
    ''' box triggers it, but its text is not validated.
    ''' </summary>
    Private Sub Ean128_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtScannerEan128Serial.TextChanged, txtScannerEan128Code.TextChanged, txtScannerEan128Weight.TextChanged, txtScannerEan128Price.TextChanged, txtScannerEan128PricePerUnit.TextChanged, txtScannerEan128Quantity.TextChanged
        ' The code must be 12 to 14 characters long and contain only the digits 0 to 9.
        Dim blnEnabled As Boolean = Me.txtScannerEan128Code.Text.Length >= 12 AndAlso Me.txtScannerEan128Code.Text.Length <= 14 AndAlso Not (Me.txtScannerEan128Code.Text Like "*[!0-9]*")

        Dim decValue As Decimal
        ' Each optional box follows the same rule. Empty text is allowed and yields Nothing,
        ' parsable text is stored, and anything else clears the value and disables scanning. For
        ' example "1.5" is kept, "" is omitted and "1,5x" blocks the button.
        If Not String.IsNullOrEmpty(Me.txtScannerEan128Weight.Text) Then
            If Decimal.TryParse(Me.txtScannerEan128Weight.Text, decValue) Then
                m_decScannerEan128Weight = decValue
            Else
                blnEnabled = False
                m_decScannerEan128Weight = Nothing
            End If
        Else
            m_decScannerEan128Weight = Nothing
        End If

        If Not String.IsNullOrEmpty(Me.txtScannerEan128Price.Text) Then
            If Decimal.TryParse(Me.txtScannerEan128Price.Text, decValue) Then
                m_decScannerEan128Price = decValue
            Else
                blnEnabled = False
                m_decScannerEan128Price = Nothing
            End If
        Else
            m_decScannerEan128Price = Nothing
        End If

        If Not String.IsNullOrEmpty(Me.txtScannerEan128PricePerUnit.Text) Then
            If Decimal.TryParse(Me.txtScannerEan128PricePerUnit.Text, decValue) Then
                m_decScannerEan128PricePerUnit = decValue
            Else
                blnEnabled = False
                m_decScannerEan128PricePerUnit = Nothing
            End If
        Else
            m_decScannerEan128PricePerUnit = Nothing
        End If

        If Not String.IsNullOrEmpty(Me.txtScannerEan128Quantity.Text) Then
            If Decimal.TryParse(Me.txtScannerEan128Quantity.Text, decValue) Then
                m_decScannerEan128Quantity = decValue
            Else
                blnEnabled = False
                m_decScannerEan128Quantity = Nothing
            End If
        Else
            m_decScannerEan128Quantity = Nothing
        End If

        Me.butScannerEan128Scan.Enabled = blnEnabled
    End Sub

    Private Sub butRawScan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butScannerRawScan.Click
        ' Lets the tester type "|" where a field separator belongs. Each "|" becomes the ASCII
        ' group separator, code 29, which can't easily be typed into a text box.
        RaiseEvent OnScan(Me.txtScannerRaw.Text.Replace("|", ChrW(29)))
    End Sub

    Private Sub butEan13Var5Scan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butScannerEan13VarScan.Click
        ' Mirrors Ean13Var_TextChanged: a 6-digit code goes to the 5-digit price builder and a
        ' 7-digit code to the 4-digit one, using the price that handler last parsed.
        If Me.txtScannerEan13VarCode.Text.Length = 6 Then
            RaiseEvent OnScan(EANFunctions.BuildEAN13Varialbe5Digit(Me.txtScannerEan13VarCode.Text, m_decScannerEAN13Price))
        ElseIf Me.txtScannerEan13VarCode.Text.Length = 7 Then
            RaiseEvent OnScan(EANFunctions.BuildEAN13Varialbe4Digit(Me.txtScannerEan13VarCode.Text, m_decScannerEAN13Price))
        End If
    End Sub

    Private Sub butEan128Scan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butScannerEan128Scan.Click
        Dim objBarcode As New Valtatia.Barcoding.Parsing.EAN128

        ' The GTIN always ends up 14 digits. A 12-digit code gets a leading "1" and then a check
        ' digit over those 13, a 13-digit code just gets its check digit, and a 14-digit code is
        ' taken as typed.
        If Me.txtScannerEan128Code.Text.Length = 12 Then
            objBarcode.GTIN = "1" & Me.txtScannerEan128Code.Text & CalculateEANCheckDigit("1" & Me.txtScannerEan128Code.Text)
        ElseIf Me.txtScannerEan128Code.Text.Length = 13 Then
            objBarcode.GTIN = Me.txtScannerEan128Code.Text & CalculateEANCheckDigit(Me.txtScannerEan128Code.Text)
        Else
            ' 14-digit code (already includes 1 check digit)
            objBarcode.GTIN = Me.txtScannerEan128Code.Text
        End If

        objBarcode.NetWeight = m_decScannerEan128Weight
        objBarcode.AmountPayable = m_decScannerEan128Price
        ' An empty serial box is passed as Nothing, like the other unset fields.
        objBarcode.SerialNo = If(String.IsNullOrEmpty(Me.txtScannerEan128Serial.Text), Nothing, Me.txtScannerEan128Serial.Text)
        objBarcode.PricePerUnit = m_decScannerEan128PricePerUnit
        ' Quantity is parsed as a decimal but sent as an integer. Convert.ToInt32 rounds to the
        ' nearest whole number with ties to even, so 2.5 becomes 2 and 3.5 becomes 4.
        objBarcode.Quantity = If(m_decScannerEan128Quantity.HasValue, Convert.ToInt32(m_decScannerEan128Quantity.Value), CType(Nothing, Integer?))

        RaiseEvent OnScan(objBarcode.Compile)
    End Sub

    ''' <summary>
    ''' Computes the check digit for a digit string that lacks one. Counting from the rightmost
    ''' digit, every second digit is weighted 3 and the rest 1. For "400638133393", digits
    ''' 3,3,3,8,6,0 sum to 23, and times 3 that is 69. Digits 9,3,1,3,0,4 add 20, for a total of 89,
    ''' and the last line gives 1. A non-digit character makes the parse throw.
    ''' </summary>
    Public Shared Function CalculateEANCheckDigit(ByVal strBarcode As String) As String
        Dim intTotal As Integer
        For i As Integer = strBarcode.Length - 1 To 0 Step -2
            intTotal += Integer.Parse(strBarcode.Chars(i))
        Next
        intTotal *= 3
        For i As Integer = strBarcode.Length - 2 To 0 Step -2
            intTotal += Integer.Parse(strBarcode.Chars(i))
        Next
        ' (20 - (t Mod 10 + 10)) equals 10 - t Mod 10, which lies in 1 to 10. The final Mod 10
        ' turns 10 into 0, so a total already ending in 0 gets check digit 0.
        Return (20 - ((intTotal Mod 10) + 10)) Mod 10
    End Function

    ''' <summary>
    ''' Writes text starting at the top-left cell. List entries run on with no implied line break,
    ''' so each must carry its own CR and LF. CR returns to column 0, LF moves down a row keeping
    ''' the column, and other characters advance and wrap at the display width. Unwritten cells keep
    ''' their old characters. On a 20-column display, "Hello" &amp; vbCrLf &amp; "World" puts World
    ''' on row 1, column 0.
    ''' </summary>
    Public Sub LineDisplaySetText(ByVal lstLines As List(Of String))
        Me.TryInvoke(Sub()
                         Dim intX As Integer
                         Dim intY As Integer

                         For Each strLine As String In lstLines
                             For Each chrCharacter As Char In strLine
                                 Select Case chrCharacter
                                     Case vbCr
                                         intX = 0
                                     Case vbLf
                                         intY += 1
                                         ' Writing stops once the row counter passes
                                         ' DisplayHeight, and the rest of the text is dropped.
                                         If intY > Me.ldcLineDisplay.DisplayHeight Then
                                             Return
                                         End If
                                     Case Else
                                         Me.ldcLineDisplay(intX, intY) = chrCharacter

                                         intX += 1
                                         If intX >= Me.ldcLineDisplay.DisplayWidth Then
                                             intX = 0
                                             intY += 1

                                             If intY > Me.ldcLineDisplay.DisplayHeight Then
                                                 Return
                                             End If
                                         End If
                                 End Select
                             Next
                         Next
                     End Sub)
    End Sub

    ''' <summary>
    ''' Fills every cell with a space.
    ''' </summary>
    Public Sub LineDisplayClear()
        ' Like the other display writes, this goes through TryInvoke. BeginInvoke calls run in the
        ' order they were queued, so a clear followed by LineDisplaySetText from the same thread
        ' still clears first.
        Me.TryInvoke(Sub()
                         For x As Integer = 0 To Me.ldcLineDisplay.DisplayWidth - 1
                             For y As Integer = 0 To Me.ldcLineDisplay.DisplayHeight - 1
                                 Me.ldcLineDisplay(x, y) = " "c
                             Next
                         Next
                     End Sub)
    End Sub

    Private m_blnLineDisplayOpen As Boolean
    ''' <summary>
    ''' This flag only drives the label. LineDisplaySetText and LineDisplayClear write whether it is
    ''' set or not.
    ''' </summary>
    Public Property LineDisplayOpen() As Boolean
        Get
            SyncLock m_objSyncRoot
                Return m_blnLineDisplayOpen
            End SyncLock
        End Get
        Set(ByVal value As Boolean)
            SyncLock m_objSyncRoot
                m_blnLineDisplayOpen = value

                Me.TryInvoke(Sub()
                                 Me.lblLineDisplayOpen.ForeColor = If(m_blnLineDisplayOpen, Color.Green, Color.Red)
                                 Me.lblLineDisplayOpen.Text = If(m_blnLineDisplayOpen, "Open", "Closed")
                             End Sub)
            End SyncLock
        End Set
    End Property

    ''' <summary>
    ''' Read straight from the display control, without TryInvoke or the lock.
    ''' </summary>
    Public ReadOnly Property LineDisplayWidth() As Integer
        Get
            Return Me.ldcLineDisplay.DisplayWidth
        End Get
    End Property

    Public ReadOnly Property LineDisplayHeight() As Integer
        Get
            Return Me.ldcLineDisplay.DisplayHeight
        End Get
    End Property

    Private m_blnCashDrawerOpen As Boolean
    ''' <summary>
    ''' Besides the label, this enables or disables the gbCashDrawer group of controls.
    ''' </summary>
    Public Property CashDrawerOpen() As Boolean
        Get
            SyncLock m_objSyncRoot
                Return m_blnCashDrawerOpen
            End SyncLock
        End Get
        Set(ByVal value As Boolean)
            SyncLock m_objSyncRoot
                m_blnCashDrawerOpen = value

                Me.TryInvoke(Sub()
                                 Me.gbCashDrawer.Enabled = m_blnCashDrawerOpen
                                 Me.lblCashDrawerOpen.ForeColor = If(m_blnCashDrawerOpen, Color.Green, Color.Red)
                                 Me.lblCashDrawerOpen.Text = If(m_blnCashDrawerOpen, "Open", "Closed")
                             End Sub)
            End SyncLock
        End Set
    End Property

    ''' <summary>
    ''' The state is true from a successful pop until the close button is clicked. The stuck flag
    ''' mirrors the stuck checkbox.
    ''' </summary>
    Private m_blnCashDrawerState As Boolean
    Private m_blnCashDrawerStuck As Boolean
    ''' <summary>
    ''' Returns whether the drawer is open after the attempt. When stuck, nothing changes and the
    ''' current state comes back: True if the drawer was left open, False if it was closed.
    ''' Otherwise the drawer is marked open, the labels show "Popped" and "Open", the timer starts,
    ''' and the result is True.
    ''' </summary>
    Public Function OpenCashDrawer() As Boolean
        SyncLock m_objSyncRoot
            If m_blnCashDrawerStuck Then
                Return m_blnCashDrawerState
            End If

            m_blnCashDrawerState = True

            Me.TryInvoke(Sub()
                             Me.butCashDrawerClose.Enabled = True
                             Me.lblCashDrawerPopState.Text = "Popped"
                             Me.lblCashDrawerPopState.ForeColor = Color.Green
                             Me.lblCashDrawerClosedState.Text = "Open"
                             Me.lblCashDrawerClosedState.ForeColor = Color.Green
                             Me.timCashDrawerTimer.Enabled = True
                         End Sub)

            Return m_blnCashDrawerState
        End SyncLock
    End Function

    ''' <summary>
    ''' The drawer is closed only by hand. This is the only place the state returns to False, so
    ''' until it is clicked, OpenCashDrawer keeps reporting True while stuck.
    ''' </summary>
    Private Sub butCashDrawerClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butCashDrawerClose.Click
        Me.butCashDrawerClose.Enabled = False
        Me.lblCashDrawerClosedState.Text = "Closed"
        Me.lblCashDrawerClosedState.ForeColor = Color.Red
        m_blnCashDrawerState = False
    End Sub

    Private Sub cbCashDrawerStuck_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbCashDrawerStuck.CheckedChanged
        SyncLock m_objSyncRoot
            m_blnCashDrawerStuck = Me.cbCashDrawerStuck.Checked
        End SyncLock
    End Sub

    ''' <summary>
    ''' Runs once per pop because it turns itself off. Only the pop indicator resets here; the
    ''' drawer stays shown as open.
    ''' </summary>
    Private Sub timCashDrawerTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timCashDrawerTimer.Tick
        Me.timCashDrawerTimer.Enabled = False
        Me.lblCashDrawerPopState.Text = "Idle"
        Me.lblCashDrawerPopState.ForeColor = Color.Red
    End Sub

    Private m_blnPrinter1Open As Boolean
    Public Property Printer1Open() As Boolean
        Get
            SyncLock m_objSyncRoot
                Return m_blnPrinter1Open
            End SyncLock
        End Get
        Set(ByVal value As Boolean)
            SyncLock m_objSyncRoot
                m_blnPrinter1Open = value

                Me.TryInvoke(Sub()
                                 Me.lblPrinter1Open.ForeColor = If(m_blnPrinter1Open, Color.Green, Color.Red)
                                 Me.lblPrinter1Open.Text = If(m_blnPrinter1Open, "Open", "Closed")
                             End Sub)
            End SyncLock
        End Set
    End Property

    Private m_blnPrinter2Open As Boolean
    Public Property Printer2Open() As Boolean
        Get
            SyncLock m_objSyncRoot
                Return m_blnPrinter2Open
            End SyncLock
        End Get
        Set(ByVal value As Boolean)
            SyncLock m_objSyncRoot
                m_blnPrinter2Open = value

                Me.TryInvoke(Sub()
                                 Me.lblPrinter2Open.ForeColor = If(m_blnPrinter2Open, Color.Green, Color.Red)
                                 Me.lblPrinter2Open.Text = If(m_blnPrinter2Open, "Open", "Closed")
                             End Sub)
            End SyncLock
        End Set
    End Property

    ''' <summary>
    ''' Both printers report the same fixed geometry: 48 characters across 576 pixels, which is 12
    ''' pixels per character. Print1 and Print2 render at the pixel width.
    ''' </summary>
    Public ReadOnly Property Printer1WidthChars() As Integer
        Get
            Return 48
        End Get
    End Property

    Public ReadOnly Property Printer1WidthPixels() As Integer
        Get
            Return 576
        End Get
    End Property

    Public ReadOnly Property Printer2WidthChars() As Integer
        Get
            Return 48
        End Get
    End Property

    Public ReadOnly Property Printer2WidthPixels() As Integer
        Get
            Return 576
        End Get
    End Property

    ''' <summary>
    ''' Off the UI thread, the action is queued with BeginInvoke and the call returns without
    ''' waiting. On the UI thread it runs at once. Either way, the action runs on the UI thread.
    ''' </summary>
    Private Sub TryInvoke(ByVal aAction As Action)
        If Me.InvokeRequired Then
            Me.BeginInvoke(aAction)
        Else
            aAction.Invoke()
        End If
    End Sub

    ''' <summary>
    ''' Rendering happens on the caller's thread; only the list update goes through TryInvoke.
    ''' Selecting the newest entry raises SelectedIndexChanged, which previews that bitmap and
    ''' enables Save.
    ''' </summary>
    Public Sub Print1(ByVal lstReceiptEntities As List(Of ReceiptEntity))
        Dim bmpOutput As Bitmap = ReceiptRenderer.Render(lstReceiptEntities, New ReceiptFont(FontSize.X2Wide), Me.Printer1WidthPixels)

        Me.TryInvoke(Sub()
                         Me.lbPrinter1Receipts.Items.Add(New ReceiptEntry(bmpOutput))
                         Me.lbPrinter1Receipts.SelectedIndex = Me.lbPrinter1Receipts.Items.Count - 1
                     End Sub)
    End Sub

    ''' <summary>
    ''' Works like Print1 but uses the second printer's width and list.
    ''' </summary>
    Public Sub Print2(ByVal lstReceiptEntities As List(Of ReceiptEntity))
        Dim bmpOutput As Bitmap = ReceiptRenderer.Render(lstReceiptEntities, New ReceiptFont(FontSize.X2Wide), Me.Printer2WidthPixels)

        Me.TryInvoke(Sub()
                         Me.lbPrinter2Receipts.Items.Add(New ReceiptEntry(bmpOutput))
                         Me.lbPrinter2Receipts.SelectedIndex = Me.lbPrinter2Receipts.Items.Count - 1
                     End Sub)
    End Sub

    ''' <summary>
    ''' Previews the selected receipt, or clears the preview when nothing is selected. Save is
    ''' enabled only when there is a bitmap to save.
    ''' </summary>
    Private Sub lbPrinter1Receipts_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbPrinter1Receipts.SelectedIndexChanged
        Dim entryToRender As ReceiptEntry = Nothing
        If Me.lbPrinter1Receipts.SelectedItem IsNot Nothing Then
            entryToRender = CType(Me.lbPrinter1Receipts.SelectedItem, ReceiptEntry)
        End If

        Me.rpPrinter1.Bitmap = If(entryToRender Is Nothing, Nothing, entryToRender.ReceiptBitmap)

        Me.butPrinter1Save.Enabled = (entryToRender IsNot Nothing)
    End Sub

    Private Sub butPrinter1Save_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butPrinter1Save.Click
        ' The dialog is built and shown inside the function given to StaThread.Run. Its result is
        ' the chosen file name, or Nothing when the dialog is cancelled.
        Dim strOutputPath As String = StaThread.Run(Function()
                                                        Using dlgSave As New SaveFileDialog
                                                            dlgSave.Title = "Save receipt image"

                                                            dlgSave.Filter = "PNG Files|*.png|All Files (*.*)|*.*"
                                                            dlgSave.DefaultExt = ".png"

                                                            If dlgSave.ShowDialog() = DialogResult.OK Then
                                                                Return dlgSave.FileName
                                                            End If
                                                        End Using

                                                        Return Nothing
                                                    End Function)

        ' Saves the bitmap the preview holds, which SelectedIndexChanged set from the selected
        ' entry.
        If Not String.IsNullOrEmpty(strOutputPath) Then
            Me.rpPrinter1.Bitmap.Save(strOutputPath, Imaging.ImageFormat.Png)
        End If
    End Sub

    ''' <summary>
    ''' Works like the printer 1 handler for the second list, preview and Save button.
    ''' </summary>
    Private Sub lbPrinter2Receipts_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbPrinter2Receipts.SelectedIndexChanged
        Dim entryToRender As ReceiptEntry = Nothing
        If Me.lbPrinter2Receipts.SelectedItem IsNot Nothing Then
            entryToRender = CType(Me.lbPrinter2Receipts.SelectedItem, ReceiptEntry)
        End If

        Me.rpPrinter2.Bitmap = If(entryToRender Is Nothing, Nothing, entryToRender.ReceiptBitmap)

        Me.butPrinter2Save.Enabled = (entryToRender IsNot Nothing)
    End Sub

    Private Sub butPrinter2Save_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butPrinter2Save.Click
        Dim strOutputPath As String = StaThread.Run(Function()
                                                        Using dlgSave As New SaveFileDialog
                                                            dlgSave.Title = "Save receipt image"

                                                            dlgSave.Filter = "PNG Files|*.png|All Files (*.*)|*.*"
                                                            dlgSave.DefaultExt = ".png"

                                                            If dlgSave.ShowDialog() = DialogResult.OK Then
                                                                Return dlgSave.FileName
                                                            End If
                                                        End Using

                                                        Return Nothing
                                                    End Function)

        ' Saves the second preview's bitmap only when a file name was chosen.
        If Not String.IsNullOrEmpty(strOutputPath) Then
            Me.rpPrinter2.Bitmap.Save(strOutputPath, Imaging.ImageFormat.Png)
        End If
    End Sub
End Class
