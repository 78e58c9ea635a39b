' Counts coins of one denomination from live scale readings: loading starts a scale session and
' creates the messenger whose ScaleGotWeight event is marshalled onto the UI thread. A valid
' reading stores the net kilograms and recomputes count, deviation and total, as do the CoinWeight
' and CoinValue setters, so CoinWeight must hold a nonzero value before either setter runs.
' Example: 0.0573 kg at 0.00567 kg per coin gives 10.106, rounded to 10 coins, deviation 0.106,
' total 2.50 at 0.25 each. Invalid readings keep the last count but blank the labels. Accept,
' Cancel and closing each end the session.
Partial Public Class frmPopupCoinWeigh
    Private WithEvents m_amMessenger As ApplicationMessager

    Private m_decCoinWeight As Decimal
    Private m_decCoinValue As Decimal

    Private m_blnWeightValid As Boolean
    Private m_decWeight As Decimal

    Private m_intCoinCount As Integer
    Private m_decDeviation As Decimal
    Private m_decDollarTotal As Decimal
    Public Property Denomination As String
        Get
            Return lblDenomination.Text
        End Get
        Set(value As String)
            lblDenomination.Text = value
        End Set
    End Property
    Public Property CoinWeight As Decimal
        Get
            Return m_decCoinWeight
        End Get
        Set(value As Decimal)
            m_decCoinWeight = value
            CalculateCount()
            UpdateDisplay()
        End Set
    End Property
    Public Property CoinValue As Decimal
        Get
            Return m_decCoinValue
        End Get
        Set(value As Decimal)
            m_decCoinValue = value
            CalculateCount()
            UpdateDisplay()
        End Set
    End Property
    Public ReadOnly Property CoinCount As Integer
        Get
            Return m_intCoinCount
        End Get
    End Property

    Private Sub frmPopupCoinWeigh_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
        g_objDisplayManager.CheckFormBounds(Me)

        m_amMessenger = New ApplicationMessager()
        ApplicationMessager.OnSaleScaleStart(String.Empty, m_blnWeightValid, 0D, 0D, 0D, 0D)
    End Sub
    Private Sub frmPopupCoinWeigh_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        m_amMessenger = Nothing
        ApplicationMessager.OnSaleScaleEnd(Nothing)
    End Sub

    Private Sub butAccept_Click(sender As System.Object, e As System.EventArgs) Handles butAccept.Click
        m_amMessenger = Nothing
        ApplicationMessager.OnSaleScaleEnd(Nothing)

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub
    Private Sub butCancel_Click(sender As System.Object, e As System.EventArgs) Handles butCancel.Click
        m_amMessenger = Nothing
        ApplicationMessager.OnSaleScaleEnd(Nothing)

        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub m_amMessenger_ScaleGotWeight(e As ScaleEventArgs) Handles m_amMessenger.ScaleGotWeight
        If (Me.InvokeRequired) Then
            Me.BeginInvoke(New MethodInvoker(Sub() WeightDataReceived(e)))
        Else
            WeightDataReceived(e)
        End If
    End Sub
    Private Sub WeightDataReceived(e As ScaleEventArgs)
        If (e.Status <> ScaleStatusEnum.Valid) Then
            m_blnWeightValid = False
        Else
            m_blnWeightValid = True
            m_decWeight = e.NetWeightKg

            CalculateCount()
        End If

        UpdateDisplay()
    End Sub

    Private Sub CalculateCount()
        Dim decRawCount As Decimal
        decRawCount = m_decWeight / m_decCoinWeight
        m_intCoinCount = CInt(Math.Round(decRawCount))
        m_decDeviation = decRawCount - m_intCoinCount
        m_decDollarTotal = m_intCoinCount * m_decCoinValue
    End Sub
    Private Sub UpdateDisplay()
        If m_blnWeightValid Then
            lblWeight.Text = String.Format("{0:F3} kg", m_decWeight)
            lblCount.Text = String.Format("{0} coins", CoinCount)
            dmDeviation.Deviation = m_decDeviation
            lblDollarTotal.Text = m_decDollarTotal.ToString("C2")
        Else
            lblWeight.Text = "-.--- kg"
            lblCount.Text = "- coins"
            dmDeviation.Deviation = Nothing
            lblDollarTotal.Text = "-.--"
        End If
    End Sub
End Class
