' Dialog for setting up a serial scale connection. LoadScale copies the stored settings into the
' controls, and SaveScale writes them back when OK is clicked. The Test button creates or disposes
' a ScaleSerial built from the current control values, which makes it a start/stop toggle. While
' an instance exists, each Sample it raises is moved onto the UI thread and shown with a running
' count. The instance is disposed when the test stops or the form closes.
Imports System.ComponentModel
Imports System.IO.Ports

Public Class frmConfigScaleSerial

    ''' <summary>
    ''' WithEvents attaches the Sample handler to whatever instance is assigned. Nothing means no
    ''' test is running, and butTest_Click uses that to decide whether to start or stop.
    ''' </summary>
    Private WithEvents m_ssScale As ScaleSerial

    ''' <summary>
    ''' Counts the samples received since the current test started. It is reset each time a test
    ''' starts.
    ''' </summary>
    Private m_intSamples As Integer

#Region " Form Load & Unload "

    Private Sub frmConfigScaleSerial_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        g_objDisplayManager.CheckFormBounds(Me)
        ' The port list is filled before LoadScale runs, so the stored port name is the last value
        ' written to the box.
        PopulateComPorts()
        LoadScale()

    End Sub

    Private Sub frmConfigScaleSerial_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing

        ' The null check is needed because the form can close without a test ever being started.
        If m_ssScale IsNot Nothing Then
            m_ssScale.Dispose()
            m_ssScale = Nothing
        End If
    End Sub

#End Region

#Region " Test Button "

    Private Sub butTest_Click(sender As Object, e As EventArgs) Handles butTest.Click

        Try

            ' Every parse runs inside the constructor's argument list, so bad input throws before
            ' m_ssScale is assigned. The form then stays idle and the button text is unchanged.
            ' For example, "Even" in cmbParity parses to Parity.Even, but a name that is not a
            ' Parity member throws.
            If m_ssScale Is Nothing Then
                m_intSamples = 0
                m_ssScale = New ScaleSerial(cmbComPort.Text, Integer.Parse(cmbBaud.Text), _
                                            CType([Enum].Parse(GetType(Parity), cmbParity.Text), Parity), _
                                            Integer.Parse(cmbDataBits.Text), _
                                            CType([Enum].Parse(GetType(StopBits), cmbStopBits.Text), StopBits), _
                                            chkXonXoff.Checked, chkRtsCts.Checked, chkDsrDtr.Checked, _
                                            txtLeading.Text, txtTrailing.Text, txtInit.Text, txtEnquire.Text, _
                                            txtTareCommand.Text)
                butTest.Text = "Stop &Test"
            Else
                ' Setting the field back to Nothing returns the form to idle, so the next click
                ' starts a fresh test.
                m_ssScale.Dispose()
                m_ssScale = Nothing
                butTest.Text = "Start &Test"
            End If

        Catch ex As Exception
            MessageBox.Show(Me, String.Format("There was a problem starting or stopping the test. Check your settings and try again.{0}{1}{2} - {3}", _
                           vbCrLf, vbCrLf, ex.GetType.Name, ex.Message), _
                           "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


    Private Sub m_ssScale_Sample(sender As Object, e As ScaleSerialSampleEventArgs) Handles m_ssScale.Sample

        ' The check allows Sample to arrive on a thread other than the UI thread. BeginInvoke
        ' queues the update without making the raising thread wait for the UI.
        If Me.InvokeRequired Then
            BeginInvoke(Sub() HandleScaleSample(e))
        Else
            HandleScaleSample(e)
        End If
    End Sub

#End Region

#Region " OK Button "

    Private Sub butOK_Click(sender As Object, e As EventArgs) Handles butOK.Click

        ' If a parse in SaveScale throws, DialogResult is never set and no setting is changed.
        Try
            SaveScale()
            DialogResult = Windows.Forms.DialogResult.OK
        Catch ex As Exception
            MessageBox.Show(Me, String.Format("There was a problem saving the settings. Check your settings and try again.{0}{1}{2} - {3}", _
                           vbCrLf, vbCrLf, ex.GetType.Name, ex.Message), _
                           "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

#End Region

#Region " Private Functions "

    Private Sub PopulateComPorts()

        ' Clearing first prevents duplicate entries if the list is rebuilt.
        cmbComPort.Items.Clear()
        Dim arrPorts = SerialPort.GetPortNames

        For Each strPortName In arrPorts
            cmbComPort.Items.Add(strPortName)
        Next
    End Sub

    Private Sub LoadScale()

        cmbComPort.Text = Settings.ScaleComPort
        cmbBaud.Text = Settings.ScaleBaudRate
        ' Enums are shown by name so that Enum.Parse in SaveScale and butTest_Click can read them
        ' back. For example, StopBits.One becomes "One" and parses back to StopBits.One.
        cmbParity.Text = Settings.ScaleParity.ToString
        cmbDataBits.Text = Settings.ScaleDataBits
        cmbStopBits.Text = Settings.ScaleStopBits.ToString
        chkRtsCts.Checked = Settings.ScaleRtsCts
        chkDsrDtr.Checked = Settings.ScaleDsrDtr
        chkXonXoff.Checked = Settings.ScaleXonXoff
        txtInit.Text = Settings.ScaleInit
        txtEnquire.Text = Settings.ScaleEnquire
        txtTareCommand.Text = Settings.ScaleTareCommand
        txtLeading.Text = Settings.ScaleLeading
        txtTrailing.Text = Settings.ScaleTrailing

    End Sub

    Private Sub SaveScale()

        ' All four parses come before the first Settings assignment, so any parse failure happens
        ' before anything is written.
        Dim intBaud As Integer = Integer.Parse(cmbBaud.Text)
        Dim parParity As Parity = CType([Enum].Parse(GetType(Parity), cmbParity.Text), Parity)
        Dim intDataBits As Integer = Integer.Parse(cmbDataBits.Text)
        Dim sbStopBits As StopBits = CType([Enum].Parse(GetType(StopBits), cmbStopBits.Text), StopBits)
        Settings.ScaleComPort = cmbComPort.Text
        Settings.ScaleBaudRate = intBaud
        Settings.ScaleParity = parParity
        Settings.ScaleDataBits = intDataBits
        Settings.ScaleStopBits = sbStopBits
        Settings.ScaleRtsCts = chkRtsCts.Checked
        Settings.ScaleDsrDtr = chkDsrDtr.Checked
        Settings.ScaleXonXoff = chkXonXoff.Checked
        Settings.ScaleInit = txtInit.Text
        Settings.ScaleEnquire = txtEnquire.Text
        Settings.ScaleTareCommand = txtTareCommand.Text
        Settings.ScaleLeading = txtLeading.Text
        Settings.ScaleTrailing = txtTrailing.Text

    End Sub

    Private Sub HandleScaleSample(e As ScaleSerialSampleEventArgs)

        ' The counter is only touched on the UI thread, because every call arrives through
        ' m_ssScale_Sample's marshalling.
        m_intSamples += 1
        hdPre.Value = e.Pre
        hdHeader.Value = e.Header
        hdBody.Value = e.Body
        hdFooter.Value = e.Footer
        ' F3 always shows three decimals, so a value of 12.5 appears as "Weight: 12.500 kg".
        lblTestWeight.Text = String.Format("Weight: {0:F3} kg", e.Value)
        lblTestSamples.Text = String.Format("Samples: {0}", m_intSamples)

    End Sub

#End Region

End Class
