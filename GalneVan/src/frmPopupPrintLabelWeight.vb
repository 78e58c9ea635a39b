' Runs a popup that prints a price label for a weighed product. The weight comes from the scale or
' is typed in, and the form adds price per kg, packaging choice and packed-on and best-before
' dates. On load it sends tare and price to the scale, reads the product's expiry rows from the
' database and fills the packaging combo, filtered by the fresh checkbox. Scale readings arrive as
' ApplicationMessager events on the UI thread, then either refresh the display or trigger an
' automatic print, depending on the scale mode. m_blnIgnoreScaleData is raised around every dialog
' and print so readings can't overwrite values mid-edit, and m_blnIgnoreBBDChanges keeps the three
' date controls from re-triggering each other.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports Valtatia.Logging

Public Class frmPopupPrintLabelWeight

    ''' <summary>
    ''' One packaging option for a product: the fresh flag, package code, display description and
    ''' best-before offset, which UpdateBBD treats as days.
    ''' </summary>
    Private Class ProductExpiry

        Public Property Fresh As Boolean
        Public Property PackagingCode As String
        Public Property PackagingDescription As String
        Public Property BestBeforeOffset As Integer

        ''' <summary>
        ''' Reads columns by ordinal, so their order must match the SELECT in Load. Column 2 falls
        ''' back to the package code through ISNULL when no Package row matches.
        ''' </summary>
        Private Sub New(drReader As SqlClient.SqlDataReader)
            Fresh = drReader(0)
            PackagingCode = drReader(1)
            PackagingDescription = drReader(2)
            BestBeforeOffset = drReader(3)
        End Sub

        ''' <summary>
        ''' Expects an already open connection. Returns an empty list when the product has no expiry
        ''' rows. The LEFT JOIN keeps packages that have no Package record.
        ''' </summary>
        Public Shared Function Load(scConnection As SqlConnection, strProductCode As String) As List(Of ProductExpiry)

            Dim lstResult As New List(Of ProductExpiry)

            'Define queries
            Dim strSQL As String =
                    "SELECT pe.[fldProductFresh], pe.[fldPackageCode], ISNULL(p.[fldPackageDescription], pe.[fldPackageCode]), pe.[fldProductBestBeforeOffset]" & vbCrLf &
                    "FROM [ProductExpiry] pe" & vbCrLf &
                    "LEFT JOIN [Package] p ON p.[fldPackageCode] = pe.[fldPackageCode]" & vbCrLf &
                    "WHERE pe.[fldProductCode] = @ProductCode"

            Using cmdCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                cmdCommand.Parameters.Add("@ProductCode", SqlDbType.VarChar).Value = strProductCode

                Using drReader As SqlDataReader = cmdCommand.ExecuteReader()

                    Try
                        While drReader.Read()
                            lstResult.Add(New ProductExpiry(drReader))
                        End While

                    Finally
                        drReader.Close()
                    End Try

                End Using
            End Using

            Return lstResult

        End Function

    End Class

    Private m_pProduct As Product
    Private m_decTareKg As Decimal
    Private m_decPricePerUnitIncTax As Decimal   ' Unit is KG (to match TareKg)
    Private m_decNetWeight As Decimal
    Private m_blnWeightValid As Boolean
    ''' <summary>
    ''' Set True while a dialog, manual edit or print is in progress, and set True for good once the
    ''' form closes. While True, WeightObtained drops incoming readings.
    ''' </summary>
    Private m_blnIgnoreScaleData As Boolean = False
    ''' <summary>
    ''' Once True, WeightObtained ignores every scale reading for the rest of the form's life, and
    ''' UpdateFormDisplay allows printing in any scale mode. Nothing shown sets it back to False.
    ''' </summary>
    Private m_blnManualWeight As Boolean = False
    Private m_blnWaitingForWeightZero As Boolean = False  ' Set to true after processing a weight. Set to false when weight again goes zero
    ''' <summary>
    ''' Rolling window of recent raw weights, sized by Settings.ScaleAutoAcceptSamples. Only
    ''' StreamModeAuto adds samples, but any non-valid reading clears it.
    ''' </summary>
    Private m_cabBuffer As New clsCircularAverageBuffer(Settings.ScaleAutoAcceptSamples)
    ''' <summary>
    ''' All expiry rows for the product. m_blPackaging holds the subset matching the fresh checkbox,
    ''' and that subset is what the combo binds to.
    ''' </summary>
    Private m_lstExpiries As List(Of ProductExpiry)
    Private m_blPackaging As BindingList(Of ProductExpiry)
    Private m_blnIgnoreBBDChanges As Boolean

    ''' <summary>
    ''' Declared WithEvents so OnWeightObtained starts receiving ScaleGotWeight only once Load
    ''' assigns it. Setting it to Nothing on close unhooks it.
    ''' </summary>
    Private WithEvents m_amMessenger As ApplicationMessager

    Public Property Product As Product
        Get

            Return m_pProduct

        End Get
        Set(ByVal pProduct As Product)

            ' Only stores values and does not push them to the scale; Load does that. Tare is
            ' rounded to the scale resolution, and the total is recomputed from whatever net
            ' weight is already held.
            m_pProduct = pProduct
            m_decTareKg = RoundToPrecision(m_pProduct.TareWeight, Settings.ScaleResolution)
            m_decPricePerUnitIncTax = m_pProduct.PricePerUnitIncTax
            m_decTotalPriceIncTax = m_decPricePerUnitIncTax * m_decNetWeight

        End Set
    End Property

    Private Property TareKg As Decimal
        Get

            Return m_decTareKg

        End Get
        Set(ByVal decTare As Decimal)

            ' Compares the raw requested tare with the stored, already rounded value. A request
            ' that rounds to the current tare still goes through the scale update.
            If m_decTareKg <> decTare Then

                Dim decOldTare As Decimal = m_decTareKg
                m_decTareKg = RoundToPrecision(decTare, Settings.ScaleResolution)

                tsTare.TareValue = m_decTareKg

                ' The scale receives tare and price together. If the user cancels the retry, both
                ' the field and the tare selector revert, so the display keeps matching the scale.
                If UpdatePriceAndTareOnScale() = False Then
                    ' Update didn't work. Reset to initial value
                    m_decTareKg = decOldTare
                    tsTare.TareValue = decOldTare
                End If

                UpdateFormDisplay()

            End If

        End Set
    End Property

    Private Property PricePerUnitIncTax As Decimal
        Get

            Return m_decPricePerUnitIncTax

        End Get
        Set(ByVal decPricePerUnitIncTax As Decimal)

            If m_decPricePerUnitIncTax <> decPricePerUnitIncTax Then

                Dim decOldPricePerUnitIncTax = m_decPricePerUnitIncTax
                m_decPricePerUnitIncTax = decPricePerUnitIncTax

                ' On failure the price reverts. The total below is recomputed either way, so it
                ' always reflects the price that actually stands.
                If UpdatePriceAndTareOnScale() = False Then
                    ' Update didn't work. Reset to initial value
                    m_decPricePerUnitIncTax = decOldPricePerUnitIncTax
                End If

                m_decTotalPriceIncTax = m_decPricePerUnitIncTax * m_decNetWeight

                UpdateFormDisplay()

            End If

        End Set
    End Property

    Private ReadOnly Property PricePerUnitExTax As Decimal
        Get
            If m_pProduct.Taxable Then
                ' Tax is fixed at 10%, so an inc-tax price of 11.00 gives 11.00 / 1.1 = 10.00. The
                ' divisor is a Double, so the division runs in Double and is converted back to
                ' Decimal.
                Return m_decPricePerUnitIncTax / (1 + (10 / 100))
            Else
                Return m_decPricePerUnitIncTax
            End If
        End Get
    End Property

    Private Property NetWeight As Decimal
        Get

            Return m_decNetWeight

        End Get
        Set(ByVal decTotal As Decimal)

            If m_decNetWeight <> decTotal Then
                m_decNetWeight = decTotal

                ' For example, 12.50/kg × 0.400 kg = 5.00. WeightObtained later replaces this with
                ' the scale's own total.
                m_decTotalPriceIncTax = m_decPricePerUnitIncTax * m_decNetWeight

                UpdateFormDisplay()

            End If

        End Set
    End Property

    Private Property WeightValid As Boolean
        Get

            Return m_blnWeightValid

        End Get
        Set(ByVal blnValid As Boolean)

            If m_blnWeightValid <> blnValid Then
                m_blnWeightValid = blnValid

                UpdateFormDisplay()

            End If

        End Set

    End Property

    Private m_decTotalPriceIncTax As Decimal

    ''' <summary>
    ''' Stores the value only, with no recalculation or display refresh. Callers refresh through
    ''' another property or UpdateFormDisplay.
    ''' </summary>
    Private Property TotalPriceIncTax As Decimal
        Get

            Return m_decTotalPriceIncTax

        End Get
        Set(ByVal decTotal As Decimal)

            m_decTotalPriceIncTax = decTotal

        End Set
    End Property

    Private Sub frmPopupPrintLabel_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        g_objDisplayManager.CheckFormBounds(Me)

        'show download scale config prompt if not updated
        If UpdatePriceAndTareOnScale() = False Then
            Me.Close()
            Return
        End If

        LoadExpiries()
        ' Binding the combo here raises SelectedIndexChanged, which fills the offset and
        ' best-before before packed-on is set to today. The steps at the end of Load recompute
        ' best-before afterwards.
        PopulatePackaging()

        'Check if we have any tares to display
        If tsTare.NumTares = 0 Then
            'We have no tares so set stuff to default size and disable tares
            Me.Height = Me.Height - pnlFastTare.Height - 6
            tsTare.Enabled = False
        Else
            'We have tares... make sure the control is setup
            tsTare.TareValue = Me.TareKg
        End If

        'UI, not scale update on start
        UpdateFormDisplay()

        ' The messenger is created only after the UI is ready, so weight events can't arrive
        ' before the controls are populated.
        m_blnIgnoreScaleData = False

        m_amMessenger = New ApplicationMessager()
        ApplicationMessager.OnSaleScaleStart(m_pProduct.Description, WeightValid, NetWeight, TareKg, PricePerUnitIncTax, TotalPriceIncTax)

        ' Packed-on defaults to today, and best-before follows from the current offset. The guard
        ' stops the date handlers from recomputing the offset back out of the new dates.
        m_blnIgnoreBBDChanges = True
        dtpPackedOn.Value = Date.Now.Date
        UpdateBBD()
        m_blnIgnoreBBDChanges = False

    End Sub

    Private Sub frmPopupPrintLabel_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        ' Blocks readings already queued through BeginInvoke before the scale is told the sale
        ' ended and its tare and price are cleared.
        m_blnIgnoreScaleData = True

        'Send scale reset command
        ApplicationMessager.OnSaleScaleEnd(Nothing)

        'Reset scale so tare and price not always set from previous weight
        PosHardware.ScaleResetParams()

        'Release external messaging
        m_amMessenger = Nothing

    End Sub

    Private Sub butChangePrice_Click(sender As Object, e As EventArgs) Handles butChangePrice.Click

        ' Readings are dropped while the dialog is open. Assigning the property pushes the new
        ' price to the scale and reverts it if the scale refuses.
        m_blnIgnoreScaleData = True
        Using frmPricePerKg As New frmPopupMoneyAmount("Enter new price/kg", Me.PricePerUnitIncTax)
            If frmPricePerKg.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                Me.PricePerUnitIncTax = frmPricePerKg.Value
            End If
        End Using
        m_blnIgnoreScaleData = False

    End Sub

    Private Sub butChangeTare_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butChangeTare.Click

        ' Editing manually
        m_blnIgnoreScaleData = True

        Using frmNewTare As New frmPopupWeightAmount("Enter new tare", Me.TareKg)
            If frmNewTare.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                Me.TareKg = frmNewTare.Value
            End If
        End Using

        m_blnIgnoreScaleData = False

    End Sub

    Private Sub butChangeNetWeight_Click(sender As Object, e As EventArgs) Handles butChangeNetWeight.Click

        ' Editing manually
        m_blnIgnoreScaleData = True

        Using frmNewWeight As New frmPopupWeightAmount("Enter new net weight", Me.NetWeight)
            If frmNewWeight.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                ' Set before NetWeight, so the display refresh inside the setter enables Print and
                ' later scale readings are ignored. If the entered value equals the current
                ' weight, the setter returns early and nothing is refreshed.
                m_blnManualWeight = True
                Me.NetWeight = frmNewWeight.Value
            End If
        End Using

        m_blnIgnoreScaleData = False

    End Sub

    Private Sub cbFresh_CheckedChanged(sender As Object, e As EventArgs) Handles cbFresh.CheckedChanged

        ' Rebuilds the list for the new fresh state, keeping the current package when its code
        ' exists in the new list.
        PopulatePackaging()

    End Sub

    Private Sub cmbPackage_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbPackage.SelectedIndexChanged

        UpdateFormDisplay()

        ' Update BBD
        m_blnIgnoreBBDChanges = True
        ' With no package selected the offset text becomes empty, TryParse fails in UpdateBBD, and
        ' best-before stays where it was.
        txtBbdOffset.Text = If(TryCast(cmbPackage.SelectedItem, ProductExpiry)?.BestBeforeOffset, String.Empty)
        UpdateBBD()
        m_blnIgnoreBBDChanges = False

    End Sub

    Private Sub dtpPackedOn_ValueChanged(sender As Object, e As EventArgs) Handles dtpPackedOn.ValueChanged

        ' Packed-on changed, so best-before moves and the offset stays fixed.
        If m_blnIgnoreBBDChanges = False Then
            m_blnIgnoreBBDChanges = True
            UpdateBBD()
            m_blnIgnoreBBDChanges = False
        End If

    End Sub

    Private Sub butChangeBbdOffset_Click(sender As Object, e As EventArgs) Handles butChangeBbdOffset.Click

        ' Check current value
        Dim intBbdOffset As Integer
        ' An unparsable current offset starts the dialog at 0. The new text raises TextChanged,
        ' which recomputes best-before.
        Integer.TryParse(txtBbdOffset.Text, intBbdOffset)

        ' Popup new value
        Using frmNewBbdOffset As New frmPopupQuantityAmount("Enter Best Before offset", intBbdOffset)
            If frmNewBbdOffset.ShowDialog(Me) = DialogResult.OK Then
                txtBbdOffset.Text = frmNewBbdOffset.Value
            End If
        End Using

    End Sub

    Private Sub txtBbdOffset_TextChanged(sender As Object, e As EventArgs) Handles txtBbdOffset.TextChanged

        If m_blnIgnoreBBDChanges = False Then
            m_blnIgnoreBBDChanges = True
            UpdateBBD()
            m_blnIgnoreBBDChanges = False
        End If

    End Sub

    Private Sub dtpBestBefore_ValueChanged(sender As Object, e As EventArgs) Handles dtpBestBefore.ValueChanged

        ' Best-before edited directly, so the offset is derived from it instead. Packed on day D
        ' with best-before on D+7 gives an offset of 7.
        If m_blnIgnoreBBDChanges = False Then
            m_blnIgnoreBBDChanges = True
            UpdateOffset()
            m_blnIgnoreBBDChanges = False
        End If

    End Sub


    Private Sub tsTare_TareSelected(sender As Object, e As EventArgs) Handles tsTare.TareSelected

        ' Goes through TareKg, so the selected tare is pushed to the scale and the selector
        ' reverts if the scale refuses.
        Me.TareKg = tsTare.TareValue

    End Sub

    Private Sub butPrint_Click(sender As Object, e As EventArgs) Handles butPrint.Click

        ' Ignore incoming scale data because we will adjust values manually
        m_blnIgnoreScaleData = True
        ' Prints the weight currently shown, whether it was typed in or last read from the scale.
        ScaleWeightAccepted(Me.NetWeight)
        m_blnIgnoreScaleData = False

    End Sub

    ''' <summary>
    ''' Public entry point for a caller that already knows the weight. Tare is zeroed on the scale
    ''' first, manual mode stops scale readings from replacing the value, and the total is
    ''' recomputed from the current price.
    ''' </summary>
    Public Sub SetNetWeight(ByVal decWeight As Decimal)

        m_blnIgnoreScaleData = True
        m_blnManualWeight = True
        Me.TareKg = 0
        Me.NetWeight = decWeight
        Me.TotalPriceIncTax = Me.NetWeight * Me.PricePerUnitIncTax
        m_blnIgnoreScaleData = False

    End Sub

    ''' <summary>
    ''' Keeps retrying ScaleSetParams until it succeeds or the user picks anything other than Retry.
    ''' Only ApplicationException is caught; any other exception propagates to the caller. Returns
    ''' True only on success.
    ''' </summary>
    Private Function UpdatePriceAndTareOnScale() As Boolean

        Dim booSuccess As Boolean
        Dim booFinished As Boolean = False
        Dim eResult As DialogResult

        While Not booFinished

            Try
                PosHardware.ScaleSetParams(m_decTareKg, m_decPricePerUnitIncTax)
                booSuccess = True

                booFinished = True
            Catch ex As ApplicationException

                eResult = MessageBox.Show(Me, String.Format("{0}{1}{2}Try again?", ex.Message, vbCrLf, vbCrLf), _
                "Error setting tare", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)

                If eResult <> Windows.Forms.DialogResult.Retry Then
                    booSuccess = False

                    booFinished = True
                End If

            End Try

        End While

        Return booSuccess

    End Function

    ''' <summary>
    ''' Needs Product to be set, because the messenger call reads its Description directly.
    ''' </summary>
    Private Sub UpdateFormDisplay()

        ' All properties here should be not null and should reflect when properties are changed

        txtProductPlu.Text = If(m_pProduct IsNot Nothing, m_pProduct.ProductCode, String.Empty)
        txtProduct.Text = If(m_pProduct IsNot Nothing, m_pProduct.Description, String.Empty)

        txtTare.Text = TareKg.ToString("F3")
        txtPricePerKilo.Text = PricePerUnitIncTax.ToString("C")

        txtNetWeight.Text = NetWeight.ToString("F3")

        ApplicationMessager.OnSaleScaleUpdate(m_pProduct.Description, WeightValid, NetWeight, TareKg,
                                              PricePerUnitIncTax, TotalPriceIncTax)

        ' Print is allowed only in StreamModeManual or after a manual weight, and only with a
        ' weight above zero and a package selected.
        butPrint.Enabled = ((Settings.ScaleMode = clsSettings.ScaleModeEnum.StreamModeManual OrElse m_blnManualWeight) AndAlso
                            m_decNetWeight > 0D AndAlso cmbPackage.SelectedItem IsNot Nothing)

    End Sub

    Private Sub OnWeightObtained(e As ScaleEventArgs) Handles m_amMessenger.ScaleGotWeight

        ' The event can be raised off the UI thread. BeginInvoke queues the work without waiting,
        ' which is why the ignore flag is checked again when it runs.
        If Me.InvokeRequired Then

            Me.BeginInvoke(Sub() WeightObtained(e))

        Else
            WeightObtained(e)

        End If

    End Sub

    Private Sub WeightObtained(e As ScaleEventArgs)

        'Has the window been initialized with the scale parameters (is the product set)
        'Do we have a valid weight?
        If Not m_blnIgnoreScaleData AndAlso
            Not m_blnManualWeight Then

            'Check if the scale is ready and we have a readable weight
            WeightValid = (e.Status = ScaleStatusEnum.Valid)

            NetWeight = e.NetWeightKg
            ' The scale's own total replaces the price × weight figure that the NetWeight setter
            ' just computed.
            TotalPriceIncTax = e.PriceTotalIncTax

            ' Overrides the rule UpdateFormDisplay applies, but only until the next display
            ' refresh.
            butPrint.Enabled = WeightValid

            Select Case e.Status

                Case ScaleStatusEnum.Valid
                    Select Case Settings.ScaleMode

                        Case clsSettings.ScaleModeEnum.StableMode
                            ' Minimum amount of weight before auto accept stable scales
                            If NetWeight > Settings.ScaleResolution * 5 Then

                                ' Print
                                m_blnIgnoreScaleData = True
                                ScaleWeightAccepted(NetWeight)
                                m_blnIgnoreScaleData = False

                            End If

                        Case clsSettings.ScaleModeEnum.StreamModeAuto

                            ' Add new raw sample to buffer
                            m_cabBuffer.SaveSample(e.NetWeightKg)

                            ' After a print, the weight must average below five steps before
                            ' another print can happen, so one item on the pan prints once.
                            If m_blnWaitingForWeightZero Then

                                ' Check buffer for weight zero return, which resets the flag ready for the next weighing
                                If (m_cabBuffer.Valid AndAlso m_cabBuffer.Average < Settings.ScaleResolution * 5) Then
                                    ' Reset flag waiting for weight zero
                                    m_blnWaitingForWeightZero = False
                                End If

                            Else ' Not m_blnWaitingForWeightZero
                                ' Check buffer for average (100% load) and variance
                                If (m_cabBuffer.Valid AndAlso
                                    m_cabBuffer.Average > Settings.ScaleResolution * 5 AndAlso
                                    m_cabBuffer.Variance <= Settings.ScaleAutoAcceptVariance) Then

                                    ' Set flag waiting for return to zero
                                    m_blnWaitingForWeightZero = True

                                    ' Print
                                    m_blnIgnoreScaleData = True
                                    ScaleWeightAccepted(NetWeight)
                                    m_blnIgnoreScaleData = False

                                End If
                            End If

                    End Select

                Case Else
                    ' Any non-valid status empties the window, so averaging restarts from fresh
                    ' samples.
                    m_cabBuffer.Clear()
            End Select

        End If

    End Sub

    Private Sub ScaleWeightAccepted(decWeight As Decimal)

        'Send print label command
        Try
            ' The weight comes from the parameter, but prices, total and dates are read from the
            ' current form state.
            BusinessLogic.PrintLabelWeight(m_pProduct, decWeight, PricePerUnitExTax, PricePerUnitIncTax, TotalPriceIncTax, dtpPackedOn.Value.Date, dtpBestBefore.Value.Date)
        Catch ex As Exception
            ' Every exception is logged and shown rather than rethrown, so the caller's flag reset
            ' and automatic weighing carry on afterwards.
            Log.LogError("Error trying to print weight label", ex)
            Dim errStr As String = String.Format("There was an error trying to print this label.{0}{1}{2}: {3}", vbCrLf, vbCrLf, ex.GetType.Name, ex.Message)
            MessageBox.Show(Me, errStr, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub LoadExpiries()

        Using scConn = New SqlConnection(g_strConnectionString)
            scConn.Open()

            ' Load needs the connection already open. The result replaces any previously loaded
            ' rows.
            m_lstExpiries = ProductExpiry.Load(scConn, m_pProduct.ProductCode)

            scConn.Close()
        End Using

    End Sub

    ''' <summary>
    ''' Picks the selection in this order: the current package if its code is still in the filtered
    ''' list; the product's own package unless Config.LabelPrintDefaultUseIW is set; the "IW" code.
    ''' If none of these exists, whatever the binding selects is kept.
    ''' </summary>
    Private Sub PopulatePackaging()

        ' Default to current package, unless new depending on criteria
        Dim peSelected As ProductExpiry = Nothing

        If m_lstExpiries IsNot Nothing Then

            ' Get current item, if any
            If cmbPackage.SelectedItem IsNot Nothing Then peSelected = CType(cmbPackage.SelectedItem, ProductExpiry)

            m_blPackaging = New BindingList(Of ProductExpiry)(m_lstExpiries.
                                                                 Where(Function(peExp) peExp.Fresh = cbFresh.Checked).
                                                                 Select(Function(peExp) peExp).
                                                                 ToList())

            cmbPackage.DisplayMember = "PackagingDescription"
            ' Rebinding resets the selection and raises SelectedIndexChanged, so the previous
            ' choice is captured beforehand.
            cmbPackage.DataSource = m_blPackaging

            If peSelected IsNot Nothing AndAlso Not m_blPackaging.Any(Function(peExp) peExp.PackagingCode = peSelected.PackagingCode) Then peSelected = Nothing

            ' Look for selected, if we don't have one previously set

            ' IW config
            If peSelected Is Nothing AndAlso
               Not Config.LabelPrintDefaultUseIW AndAlso
               m_pProduct IsNot Nothing AndAlso m_pProduct.Package IsNot Nothing Then
                For Each peExp As ProductExpiry In m_blPackaging
                    If peExp.PackagingCode = m_pProduct.Package Then
                        peSelected = peExp
                        Exit For
                    End If
                Next
            End If

            ' Default to IW
            If peSelected Is Nothing Then
                For Each peExp As ProductExpiry In m_blPackaging
                    If peExp.PackagingCode = "IW" Then
                        peSelected = peExp
                        Exit For
                    End If
                Next
            End If

            ' Select default or existing
            If peSelected IsNot Nothing Then
                ' Matches by code because peSelected may belong to the list that was just
                ' replaced, not to m_blPackaging.
                For Each peExp As ProductExpiry In m_blPackaging

                    If peExp.PackagingCode = peSelected.PackagingCode Then
                        cmbPackage.SelectedItem = peExp
                        Exit For
                    End If

                Next
            End If

        End If

    End Sub

    Private Sub UpdateBBD()

        ' Check current value
        Dim intBbdOffset As Integer

        ' An empty or unparsable offset leaves best-before unchanged. A negative offset puts
        ' best-before before the packed-on date.
        If Integer.TryParse(txtBbdOffset.Text, intBbdOffset) Then
            dtpBestBefore.Value = dtpPackedOn.Value.Date + TimeSpan.FromDays(intBbdOffset)
        End If

    End Sub

    Private Sub UpdateOffset()

        ' Both dates are truncated to midnight, so TotalDays is a whole number before it is
        ' converted to text.
        txtBbdOffset.Text = (dtpBestBefore.Value.Date - dtpPackedOn.Value.Date).TotalDays

    End Sub

End Class
