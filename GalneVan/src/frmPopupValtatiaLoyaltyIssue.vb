' Popup that issues a new loyalty card: a number is scanned or typed on the scan page and checked
' against the database, and if no card has it, the user picks a customer (or none) and a card is
' created and saved. The form moves between four pages (scan, select customer, error, success)
' through the Show methods. Each Show method selects its page, turns the scanner on or off and
' resets the on-screen keypad's enrolled textboxes. The caller reads the outcome through
' LoyaltyCard and Customer after the form closes.
Imports System.Data.SqlClient
Imports Valtatia.Controls.MultiPageContainer.MultiPage

Public Class frmPopupValtatiaLoyaltyIssue

    ''' <summary>
    ''' Set when a number is entered and reused by DoActivate, so activation always uses the number
    ''' that was checked.
    ''' </summary>
    Private m_strCardNumber As String
    Private m_cCustomer As DbPcsCustomer
    Private m_plcCard As PosLoyaltyCard

    ''' <summary>
    ''' Created in Load and disposed in Closed; the Show methods switch it on only while the scan
    ''' page is shown.
    ''' </summary>
    Private WithEvents m_srScan As ScanReceiver
    ''' <summary>
    ''' Built once per form load, so the customer list is not reloaded when the user goes back and
    ''' scans again.
    ''' </summary>
    Private m_lstCustomers As List(Of CustomerSelection)

    Public ReadOnly Property LoyaltyCard As PosLoyaltyCard
        Get
            Return (m_plcCard)
        End Get
    End Property

    Public ReadOnly Property Customer As DbPcsCustomer
        Get
            Return (m_cCustomer)
        End Get
    End Property

    Private Sub frmPopupPaymentValtatiaLoyalty_Load(sender As Object, e As EventArgs) Handles Me.Load

        g_objDisplayManager.CheckFormBounds(Me)

        ' Must exist before ShowScan runs, because ShowScan sets its Enabled flag.
        m_srScan = New ScanReceiver

        m_lstCustomers = CustomerSelection.Load
        ShowScan()

    End Sub

    Private Sub frmPopupPaymentValtatiaLoyalty_Closed(sender As Object, e As EventArgs) Handles Me.Closed

        m_srScan.Dispose()
        m_srScan = Nothing

    End Sub

    Private Sub m_srScan_OnScanEvent(sender As Object, e As modPosEventArgs.ScannerEventArgs) Handles m_srScan.OnScanEvent

        ' Scans that arrive while another page is shown are ignored.
        If mpcContainer.SelectedPage Is mppScan Then

            ' The box shows whatever was scanned, but only a non-empty value starts the lookup.
            txtEntry.Text = e.ScannerData

            If Not String.IsNullOrEmpty(e.ScannerData) Then
                LoyaltyCardEntered(e.ScannerData)
            End If
        End If

    End Sub

    Private Sub atmManager_EnterChainEndReached(sender As Object, e As EventArgs) Handles atmManager.EnterChainEndReached

        If mpcContainer.SelectedPage Is mppScan Then
            If Not String.IsNullOrEmpty(txtEntry.Text) Then
                LoyaltyCardEntered(txtEntry.Text)
            End If
        End If

    End Sub

    Private Sub lstCustomers_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstCustomers.SelectedIndexChanged

        butActivate.Enabled = (lstCustomers.SelectedItem IsNot Nothing)

    End Sub

    Private Sub butActivate_Click(sender As Object, e As EventArgs) Handles butActivate.Click

        If (lstCustomers.SelectedItem IsNot Nothing) Then
            ' The "(No Customer)" entry carries a Nothing customer, so choosing it gives the same
            ' result as having no selection.
            m_cCustomer = DirectCast(lstCustomers.SelectedItem, CustomerSelection).Customer
        Else
            m_cCustomer = Nothing
        End If

        DoActivate()

    End Sub

    Private Sub butErrorBack_Click(sender As Object, e As EventArgs) Handles butErrorBack.Click

        ShowScan()

    End Sub

    Private Sub butResultBack_Click(sender As Object, e As EventArgs)

        ShowScan()

    End Sub

    Private Sub LoyaltyCardEntered(strCardNumber As String)

        m_strCardNumber = strCardNumber

        Using cnnSQL As SqlConnection = New SqlConnection(g_strConnectionString)
            cnnSQL.Open()

            ' The same lookup runs again in DoActivate, because the card could be created between
            ' scanning and activation.
            m_plcCard = PosLoyaltyCard.LoadByCardNumber(strCardNumber, cnnSQL, Nothing)

            cnnSQL.Close()
        End Using

        If (m_plcCard IsNot Nothing) Then

            ShowError("Loyalty card is already active.")

        Else

            ShowCustomer()

        End If

    End Sub

    Private Sub ShowScan()

        mpcContainer.SelectedPage = mppScan

        m_srScan.Enabled = True

        atmManager.EnrolledTextboxes.Clear()
        atmManager.EnrolledTextboxes.AddRange({txtEntry})
        atmManager.ActiveTextbox = txtEntry
        atmManager.KeyInputControl = kpKeypad
        txtEntry.Text = String.Empty
        txtEntry.Focus()
        Me.ActiveControl = txtEntry

    End Sub

    Private Sub ShowCustomer()

        mpcContainer.SelectedPage = mppSelectCustomer

        m_srScan.Enabled = False

        atmManager.EnrolledTextboxes.Clear()
        Me.ActiveControl = Nothing

        lstCustomers.DisplayMember = "Name"
        lstCustomers.ValueMember = "ID"
        lstCustomers.DataSource = m_lstCustomers

    End Sub

    Private Sub DoActivate()

        Using cnnSQL As SqlConnection = New SqlConnection(g_strConnectionString)
            cnnSQL.Open()

            ' Repeats the existence check on the connection that then saves the card, so the check
            ' and the save share one connection.
            m_plcCard = PosLoyaltyCard.LoadByCardNumber(m_strCardNumber, cnnSQL, Nothing)

            If (m_plcCard IsNot Nothing) Then
                ShowError("Card number already exists.")
            Else
                ' The ?. operator passes Nothing as the customer ID when no customer was chosen.
                m_plcCard = New PosLoyaltyCard(m_strCardNumber, True, 0L, m_cCustomer?.fldCustomerID, String.Empty)

                m_plcCard.Save(cnnSQL, Nothing)

                ShowSuccess()
            End If

            cnnSQL.Close()
        End Using

    End Sub

    Private Sub ShowSuccess()

        ' Once a card is saved, the cancel button is relabelled, because closing is now the only
        ' step left.
        butCancel.Text = "&Close"

        mpcContainer.SelectedPage = mppSuccess
        m_srScan.Enabled = False

        atmManager.EnrolledTextboxes.Clear()
        Me.ActiveControl = Nothing

    End Sub

    Private Sub ShowError(strErrorText As String)

        lblErrorText.Text = strErrorText

        mpcContainer.SelectedPage = mppError
        m_srScan.Enabled = False

        atmManager.EnrolledTextboxes.Clear()
        Me.ActiveControl = Nothing

    End Sub

    Private Class CustomerSelection

        <ComponentModel.Browsable(False)>
        Public ReadOnly Property ID As Integer

        Public ReadOnly Property Name As String

        Public ReadOnly Property Customer As DbPcsCustomer

        ''' <summary>
        ''' Private, so entries can only be made through Load.
        ''' </summary>
        Private Sub New(intID As Integer, strName As String, cCustomer As DbPcsCustomer)
            Me.ID = intID
            Me.Name = strName
            Me.Customer = cCustomer

        End Sub

        ''' <summary>
        ''' No return type is declared, so the function returns Object, and assigning the result to
        ''' m_lstCustomers converts it back to the list type.
        ''' </summary>
        Public Shared Function Load()

            Dim lstResult As New List(Of CustomerSelection)

            ' ID -1 marks the no-customer choice and keeps it first in the list, ahead of every
            ' cached customer.
            lstResult.Add(New CustomerSelection(-1, "(No Customer)", Nothing))

            For Each c In Cache.Customers
                lstResult.Add(New CustomerSelection(c.fldCustomerID, c.fldCustomerName, c))
            Next

            Return (lstResult)
        End Function

    End Class

End Class
