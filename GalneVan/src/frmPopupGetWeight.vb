' A modal popup that weighs one product on the scale and shows its tare, net weight, price per
' kilo and total, optionally for a sale. The constructor chooses a tare and unit price and pushes
' them to the scale hardware through SetParams. Load binds the text boxes to the properties
' through INotifyPropertyChanged, creates the messenger that delivers ScaleGotWeight events,
' starts the scale session and then lets scale data through. Readings are marshalled onto the UI
' thread, update the values and, depending on Settings.ScaleMode, close with OK, enable Accept or
' auto-accept a steady average. m_blnIgnoreScaleData, read and written under SyncLock Me, blocks
' readings before Load finishes, while a price or tare dialog is open, and after Accept or close.
Partial Friend Class frmPopupGetWeight
    Implements System.ComponentModel.INotifyPropertyChanged

    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Nullable sale ID that is passed to OnSaleScaleEnd when the form is accepted, cancelled or
    ''' closed.
    ''' </summary>
    Private m_lngSaleID As Long?
    Private m_pProduct As Product
    Private m_sSpecial As Special

    Private m_decTareKg As Decimal
    Private m_decNetWeightKg As Decimal
    Private m_decPricePerUnitIncTax As Decimal
    Private m_decTotalPrice As Decimal

    ''' <summary>
    ''' Because the field is WithEvents, OnWeightObtained receives ScaleGotWeight only while it
    ''' holds the instance created in Load, and setting it to Nothing in FormClosed unhooks the
    ''' handler.
    ''' </summary>
    Private WithEvents m_amMessenger As ApplicationMessager ' keep this here so that GC doesn't get rid of it.

    ''' <summary>
    ''' Rolling sample window sized by Settings.ScaleAutoAcceptSamples; only StreamModeAuto adds
    ''' samples to it.
    ''' </summary>
    Private m_cabBuffer As New clsCircularAverageBuffer(Settings.ScaleAutoAcceptSamples)
    Private m_blnIgnoreScaleData As Boolean
    Private Delegate Sub DelegateWeightData(ByVal decWeight As Decimal)

    ''' <summary>
    ''' True only when the last scale reading had Valid status; it is passed to every
    ''' ApplicationMessager call.
    ''' </summary>
    Private _WeightValid As Boolean

    Sub New(ByVal lngSaleID As Long?, ByVal pProduct As Product, ByVal sSpecial As Special, Optional ByVal decPricePerUnitIncTax As Decimal? = Nothing)
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()


        ' Add any initialization after the InitializeComponent() call.
        m_lngSaleID = lngSaleID
        m_pProduct = pProduct
        m_sSpecial = sSpecial

        txtProductName.Text = m_pProduct.Description

        ' Set tare and price from default values, then switch from
        ' default params to dynamic params.
        Dim decTare As Decimal
        ' With DisableTare the tare is forced to zero; otherwise the product's tare is rounded to
        ' the scale resolution before use.
        If Config.DisableTare Then
            decTare = 0
        Else
            decTare = RoundToPrecision(pProduct.TareWeight, Settings.ScaleResolution)
        End If

        ' A special's price overrides any price passed in; otherwise the passed price wins,
        ' falling back to the ex-tax price, grossed up for taxable products, e.g. 10.00 ex tax at
        ' TaxRate 0.1 gives 11.00.
        If Not m_sSpecial Is Nothing Then
            decPricePerUnitIncTax = m_sSpecial.PriceIncTax
        ElseIf pProduct.Taxable Then
            decPricePerUnitIncTax = If(decPricePerUnitIncTax, pProduct.PricePerUnitExTax * (1 + Config.TaxRate))
        Else
            decPricePerUnitIncTax = If(decPricePerUnitIncTax, pProduct.PricePerUnitExTax)
        End If

        ' Set before SetParams so no reading is processed until Load has bound the controls and
        ' started the session.
        m_blnIgnoreScaleData = True ' defaults to true until everything is ready
        ' In the non-special branches If() always yields a value, so .Value does not fail there.
        SetParams(decTare, decPricePerUnitIncTax.Value)
    End Sub

    Public Property TareKg() As Decimal
        Get
            Return m_decTareKg
        End Get
        Set(ByVal value As Decimal)
            ' The check uses the unrounded value, so a value that rounds to the current tare still
            ' rewrites it and resends the parameters.
            If Not Object.Equals(m_decTareKg, value) Then
                m_decTareKg = RoundToPrecision(value, Settings.ScaleResolution)
                tsTare.TareValue = m_decTareKg
                ' The scale always receives tare and price together, so the current price is
                ' resent with the new tare.
                PosHardware.ScaleSetParams(m_decTareKg, m_decPricePerUnitIncTax)
                RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("TareKg"))
            End If
        End Set
    End Property

    Public Property PricePerUnitIncTax() As Decimal
        Get
            Return m_decPricePerUnitIncTax
        End Get
        Set(ByVal value As Decimal)
            If Not Object.Equals(m_decPricePerUnitIncTax, value) Then
                m_decPricePerUnitIncTax = value
                PosHardware.ScaleSetParams(m_decTareKg, m_decPricePerUnitIncTax)
                RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("PricePerUnitIncTax"))
            End If
        End Set
    End Property

    ''' <summary>
    ''' Only WeightDataReceived sets this, from each scale reading.
    ''' </summary>
    Public Property NetWeight() As Decimal
        Get
            Return m_decNetWeightKg
        End Get
        Private Set(ByVal value As Decimal)
            If Not Object.Equals(m_decNetWeightKg, value) Then
                m_decNetWeightKg = value
                RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("NetWeight"))
            End If
        End Set
    End Property

    ''' <summary>
    ''' The getter always recomputes price × weight; the private setter stores the scale's total
    ''' only so the change event makes the bound box re-read this computed value, e.g. 11.00 × 0.5
    ''' kg shows 5.50.
    ''' </summary>
    Public Property TotalPriceIncTax() As Decimal
        Get
            ' We assume that TotalPriceIncTax is always 
            ' read only and is always calculated this way.
            Return RoundMoneyToWholeCents(PricePerUnitIncTax * m_decNetWeightKg)
        End Get
        Private Set(ByVal value As Decimal)
            If Not Object.Equals(m_decTotalPrice, value) Then
                m_decTotalPrice = value
                RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("TotalPriceIncTax"))
            End If
        End Set
    End Property

    ''' <summary>
    ''' Raises no change event because no control binds to it.
    ''' </summary>
    Private Property WeightValid() As Boolean
        Get
            Return _WeightValid
        End Get
        Set(value As Boolean)
            _WeightValid = value
        End Set
    End Property

    ''' <summary>
    ''' Each nullable argument lets a caller change just one parameter; the hardware is updated at
    ''' most once, and only if something changed.
    ''' </summary>
    Public Sub SetParams(ByVal decTareKg As Decimal?, ByVal decPricePerUnitIncTax As Decimal?)
        Dim blnParamsChanged As Boolean
        If decTareKg.HasValue AndAlso Not Object.Equals(m_decTareKg, decTareKg.Value) Then
            m_decTareKg = RoundToPrecision(decTareKg.Value, Settings.ScaleResolution)
            tsTare.TareValue = m_decTareKg
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("TareKg"))
            blnParamsChanged = True
        End If
        If decPricePerUnitIncTax.HasValue AndAlso Not Object.Equals(m_decPricePerUnitIncTax, decPricePerUnitIncTax.Value) Then
            m_decPricePerUnitIncTax = decPricePerUnitIncTax.Value
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("PricePerUnitIncTax"))
            blnParamsChanged = True
        End If
        If blnParamsChanged Then
            PosHardware.ScaleSetParams(m_decTareKg, m_decPricePerUnitIncTax)
        End If
    End Sub

#Region "Form Handlers"

    Private Sub frmPopupGetWeight_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        ' Accept stays disabled until a valid reading arrives in StreamModeManual.
        butAccept.Enabled = False
        butChangePrice.Enabled = PermissionSet.CanGetPermission(PermissionEnum.AllowChangePrice, g_psOperatorPermissions)
        butChangeTare.Enabled = PermissionSet.CanGetPermission(PermissionEnum.AllowCustomTare, g_psOperatorPermissions)

        ' Two-way bindings formatted as currency ("C") or three decimals ("F3"), refreshed by the
        ' PropertyChanged events the setters raise.
        txtPricePerKilo.DataBindings.Add("Text", Me, "PricePerUnitIncTax", True, DataSourceUpdateMode.OnPropertyChanged, String.Empty, "C")
        txtTare.DataBindings.Add("Text", Me, "TareKg", True, DataSourceUpdateMode.OnPropertyChanged, String.Empty, "F3")
        txtWeight.DataBindings.Add("Text", Me, "NetWeight", True, DataSourceUpdateMode.OnPropertyChanged, String.Empty, "F3")
        txtTotalPrice.DataBindings.Add("Text", Me, "TotalPriceIncTax", True, DataSourceUpdateMode.OnPropertyChanged, String.Empty, "C")

        ' With no quick tares, the form shrinks by the panel height plus 6 and the first button
        ' row collapses to zero height.
        If tsTare.NumTares = 0 Then
            ' Hide Quick Tare UI if no tares defined
            tsTare.Enabled = False
            pnlFastTare.Visible = False
            Me.Height -= pnlFastTare.Height + 6
            tlpButtons.RowStyles(0).SizeType = SizeType.Absolute
            tlpButtons.RowStyles(0).Height = 0
        Else
            ' Makes the selector show the tare already chosen in the constructor.
            tsTare.TareValue = TareKg
        End If

        g_objDisplayManager.CheckFormBounds(Me)

        ' Assigning the WithEvents field is what connects OnWeightObtained, so no readings arrive
        ' before this point.
        m_amMessenger = New ApplicationMessager()
        ApplicationMessager.OnSaleScaleStart(m_pProduct.Description, WeightValid, NetWeight, TareKg, PricePerUnitIncTax, TotalPriceIncTax)

        ' Cleared last, after bindings and the session start, so the first reading sees a fully
        ' set-up form.
        SyncLock Me
            m_blnIgnoreScaleData = False
        End SyncLock
    End Sub

    Private Sub frmPopupGetWeight_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        SyncLock Me
            m_blnIgnoreScaleData = True ' Note: It's possible that the scale has already called the OnWeightObtained callback and is blocked by this.
        End SyncLock

        ' Ends the session and resets the scale parameters so the tare and price set here don't
        ' carry over.
        ApplicationMessager.OnSaleScaleEnd(m_lngSaleID)
        PosHardware.ScaleResetParams()
        m_amMessenger = Nothing
    End Sub

    Private Sub butAccept_Click(ByVal sender As Object, ByVal e As EventArgs) Handles butAccept.Click
        SyncLock Me
            ' Readings are blocked before the session ends so a late reading can't change the
            ' values or the DialogResult after the operator accepts.
            m_blnIgnoreScaleData = True
        End SyncLock
        ApplicationMessager.OnSaleScaleEnd(m_lngSaleID)
        DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub butCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles butCancel.Click
        ' Cancel leaves the flag alone; FormClosed sets it when the dialog closes.
        ApplicationMessager.OnSaleScaleEnd(m_lngSaleID)
        DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

#End Region

#Region "Displayed value change handlers"

    ''' <summary>
    ''' May run on the scale's thread, so the flag is checked there first to drop readings cheaply.
    ''' </summary>
    Private Sub OnWeightObtained(ByVal e As ScaleEventArgs) Handles m_amMessenger.ScaleGotWeight
        SyncLock Me
            If m_blnIgnoreScaleData Then Exit Sub
        End SyncLock

        ' We use begininvoke because invoke seems to deadlock when this is called from the serial thread
        ' and the main thread receives some other COM port event during the call to Invoke.
        If Me.InvokeRequired Then
            BeginInvoke(Sub() WeightDataReceived(e))
        Else
            WeightDataReceived(e)
        End If

    End Sub

    Private Sub WeightDataReceived(ByVal e As ScaleEventArgs)
        SyncLock Me
            ' Checked again because the flag can change between BeginInvoke queuing the call and
            ' its running on the UI thread.
            If m_blnIgnoreScaleData Then Exit Sub
        End SyncLock
        ' The properties are updated before OnSaleScaleUpdate so it reports this reading's values.
        WeightValid = (e.Status = ScaleStatusEnum.Valid)
        NetWeight = e.NetWeightKg
        TotalPriceIncTax = e.PriceTotalIncTax
        ApplicationMessager.OnSaleScaleUpdate(m_pProduct.Description, WeightValid, NetWeight, TareKg, PricePerUnitIncTax, TotalPriceIncTax)
        ' An unstable or invalid reading empties the buffer, so earlier samples do not count
        ' toward the next auto-accept average.
        If e.Status <> ScaleStatusEnum.Valid Then
            ' Clear the average buffer
            m_cabBuffer.Clear()
            butAccept.Enabled = False
        Else
            Select Case Settings.ScaleMode
                Case clsSettings.ScaleModeEnum.StableMode
                    ' In stable mode the first valid reading closes the form as accepted.
                    DialogResult = System.Windows.Forms.DialogResult.OK

                Case clsSettings.ScaleModeEnum.StreamModeManual
                    butAccept.Enabled = WeightValid ' we've already assured that the weight is valid.

                Case clsSettings.ScaleModeEnum.StreamModeAuto
                    m_cabBuffer.SaveSample(e.NetWeightKg)
                    ' Auto-accept needs a valid buffer, an average above five scale steps (e.g.
                    ' above 0.025 kg at 0.005 kg resolution) so an empty platter isn't taken, and
                    ' variance within ScaleAutoAcceptVariance.
                    If m_cabBuffer.Valid AndAlso m_cabBuffer.Average > Settings.ScaleResolution * 5 AndAlso m_cabBuffer.Variance <= Settings.ScaleAutoAcceptVariance Then
                        DialogResult = System.Windows.Forms.DialogResult.OK
                    End If

            End Select

        End If
    End Sub

#End Region

#Region "Change price handler"

    Private Sub butChangePrice_Click(ByVal sender As Object, ByVal e As EventArgs) Handles butChangePrice.Click
        ' Readings are paused while the modal price dialog is open; Finally resumes them even
        ' after an error, a cancel or a refused permission.
        SyncLock Me
            m_blnIgnoreScaleData = True
        End SyncLock

        Try

            If PermissionSet.GetPermission(Me, PermissionEnum.AllowChangePrice, g_psOperatorPermissions) Then
                Using frmNewPrice As New frmPopupMoneyAmount("Enter new price/kg", PricePerUnitIncTax)

                    If frmNewPrice.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                        ' The setter sends the new price with the current tare to the scale.
                        PricePerUnitIncTax = frmNewPrice.Value
                    End If

                End Using
            End If

        Catch eh As Exception
            HandleRecoverableError(eh)

        Finally
            SyncLock Me
                m_blnIgnoreScaleData = False
            End SyncLock
        End Try
    End Sub

#End Region

#Region "Change tare handlers"

    Private Sub butChangeTare_Click(ByVal sender As Object, ByVal e As EventArgs) Handles butChangeTare.Click
        SyncLock Me
            m_blnIgnoreScaleData = True
        End SyncLock

        Try

            If PermissionSet.GetPermission(Me, PermissionEnum.AllowCustomTare, g_psOperatorPermissions) Then

                ' PopupWeight dialog now allows input in lb, so can enter tare in lb. 
                ' Changed from scale depednent entry of lb tares/kg based on Conditional Compilation flag directly 
                ' to weight dialog with seperate Acurrate and Lazy entry modes
                Using frmNewTare As New frmPopupWeightAmount("Enter new tare", TareKg)

                    If frmNewTare.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                        ' The TareKg setter rounds the value, updates the selector and the scale;
                        ' the update call below then reports the new tare.
                        TareKg = frmNewTare.Value

                        ApplicationMessager.OnSaleScaleUpdate(m_pProduct.Description, WeightValid, NetWeight, TareKg, PricePerUnitIncTax, TotalPriceIncTax)

                    End If

                End Using
            End If

        Catch eh As Exception
            HandleRecoverableError(eh)

        Finally
            SyncLock Me
                m_blnIgnoreScaleData = False
            End SyncLock
        End Try
    End Sub

#End Region

#Region "Tare selector handler"

    Private Sub tsTare_TareSelected(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsTare.TareSelected
        ' The setter writes the rounded tare back to the selector and sends it with the current
        ' price to the scale.
        TareKg = tsTare.TareValue
        ApplicationMessager.OnSaleScaleUpdate(m_pProduct.Description, WeightValid, NetWeight, TareKg, PricePerUnitIncTax, TotalPriceIncTax)
    End Sub

#End Region

End Class
