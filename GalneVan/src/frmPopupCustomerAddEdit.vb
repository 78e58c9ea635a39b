''' <summary>
''' Creates a new customer or edits the one assigned through Customer, copying its fields into the
''' text boxes and back again. On load it fills the state autocomplete list and shows the current
''' customer. It also enrolls the text boxes with atmManager, so pressing Enter at the end of the
''' chain clicks Save. Saving opens a connection, rejects a customer code already held by a
''' different customer, then writes the record and closes the dialog with OK. A newly created
''' customer is added to Cache.Customers only after its save succeeds.
''' </summary>
Public Class frmPopupCustomerAddEdit

    Dim m_acscStates As New AutoCompleteStringCollection
    Dim m_cCustomer As DbPcsCustomer
    Public Property Customer() As DbPcsCustomer
        Get
            Return m_cCustomer
        End Get
        Set(value As DbPcsCustomer)
            ' Assigning refreshes the text boxes at once; Load calls LoadCustomer again, so a
            ' customer set before the form is shown still appears.
            m_cCustomer = value

            LoadCustomer()
        End Set
    End Property

    Private Sub frmPopupCustomerCreate_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        g_objDisplayManager.CheckFormBounds(Me)

        LoadStatesList()
        txtState.AutoCompleteCustomSource = m_acscStates

        LoadCustomer()

        atmManager.EnrolledTextboxes.Add(txtCode)
        atmManager.EnrolledTextboxes.Add(txtName)
        atmManager.EnrolledTextboxes.Add(txtTelephone)
        atmManager.EnrolledTextboxes.Add(txtFax)
        atmManager.EnrolledTextboxes.Add(txtEmail)
        atmManager.EnrolledTextboxes.Add(txtWeb)
        atmManager.EnrolledTextboxes.Add(txtAddress)
        atmManager.EnrolledTextboxes.Add(txtCity)
        atmManager.EnrolledTextboxes.Add(txtState)
        atmManager.EnrolledTextboxes.Add(txtPostcode)
        atmManager.EnrolledTextboxes.Add(txtAccountingCode)

        atmManager.ActiveTextbox = txtCode

        ' This runs after LoadCustomer, so an existing customer's button ends up reading "Save",
        ' not the "Update" that LoadCustomer set.
        butSave.Text = If(Customer IsNot Nothing, "Save", "Create")

    End Sub

    Private Sub atmManager_EnterChainEndReached(sender As Object, e As System.EventArgs) Handles atmManager.EnterChainEndReached
        ' While code or name is empty the button is disabled, so Enter on the last box does
        ' nothing.
        If butSave.Enabled Then
            butSave.PerformClick()
        End If
    End Sub

    Private Sub txtCode_TextChanged(sender As Object, e As System.EventArgs) Handles txtCode.TextChanged, txtName.TextChanged
        ' Whitespace counts as text here, so a code of a single space enables Save.
        butSave.Enabled = txtCode.Text.Length > 0 AndAlso txtName.Text.Length > 0
    End Sub

    Private Sub butSave_Click(sender As System.Object, e As System.EventArgs) Handles butSave.Click
        Try
            Dim bConflict As Boolean
            Dim cCustomer As DbPcsCustomer
            Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                scConnection.Open()

                cCustomer = DbPcsCustomer.LoadByCustomerCode(txtCode.Text, scConnection, Nothing)
                ' A conflict needs a customer with this code and either no customer being edited
                ' or a different ID. Editing ID 5 and keeping its code finds ID 5, so there is no
                ' conflict; typing a code owned by ID 7 conflicts.
                bConflict = cCustomer IsNot Nothing AndAlso (m_cCustomer Is Nothing OrElse Not Object.Equals(m_cCustomer.fldCustomerID, cCustomer.fldCustomerID))
                If Not bConflict Then SaveCustomer(scConnection)

                scConnection.Close()
            End Using
            ' The form stays open on a conflict, so the user can change the code and try again.
            If bConflict Then
                MessageBox.Show(Me, "Customer code is already in use by another customer. Please enter a different customer code.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Else
                Me.DialogResult = DialogResult.OK
                Me.Close()
            End If
        Catch ex As Exception
            ' Exceptions from the lookup or from SaveCustomer land here and leave the form open.
            MessageBox.Show(Me, String.Format("There was an error creating the new customer.{0}{1}{2}: {3}", vbNewLine, vbNewLine, ex.GetType().Name, ex.Message), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub LoadCustomer()
        If m_cCustomer IsNot Nothing Then
            txtCode.Text = m_cCustomer.fldCustomerCode
            txtName.Text = m_cCustomer.fldCustomerName
            txtTelephone.Text = m_cCustomer.fldCustomerTel
            txtFax.Text = m_cCustomer.fldCustomerFax
            txtEmail.Text = m_cCustomer.fldCustomerEmail
            txtWeb.Text = m_cCustomer.fldCustomerWeb
            txtAddress.Text = m_cCustomer.fldCustomerAddress
            txtCity.Text = m_cCustomer.fldCustomerCity
            txtState.Text = m_cCustomer.fldCustomerState
            txtPostcode.Text = m_cCustomer.fldCustomerPostcode
            ' A Nothing accounting code is shown as an empty box.
            txtAccountingCode.Text = If(m_cCustomer.CustomerAccountingCode, String.Empty)
            butSave.Text = "Update"
            Me.Text = "Update Customer"
        Else
            butSave.Text = "Create"
            Me.Text = "Create Customer"
        End If
    End Sub

    Private Sub SaveCustomer(scConnection As SqlClient.SqlConnection)
        Dim newrecord As Boolean
        ' newrecord records that this call created the object, so a failed save can undo it.
        If m_cCustomer Is Nothing Then
            m_cCustomer = New DbPcsCustomer
            newrecord = True
        End If

        m_cCustomer.fldCustomerCode = txtCode.Text
        m_cCustomer.fldCustomerName = txtName.Text
        m_cCustomer.fldCustomerTel = txtTelephone.Text
        m_cCustomer.fldCustomerFax = txtFax.Text
        m_cCustomer.fldCustomerEmail = txtEmail.Text
        m_cCustomer.fldCustomerWeb = txtWeb.Text
        m_cCustomer.fldCustomerAddress = txtAddress.Text
        m_cCustomer.fldCustomerCity = txtCity.Text
        m_cCustomer.fldCustomerState = txtState.Text
        m_cCustomer.fldCustomerPostcode = txtPostcode.Text
        m_cCustomer.CustomerAccountingCode = txtAccountingCode.Text

        Try
            m_cCustomer.Save(scConnection, Nothing)
        Catch
            ' Dropping the new object keeps the form in create mode for a retry. An edited
            ' customer keeps the typed values in memory even though its save failed.
            If newrecord Then m_cCustomer = Nothing
            Throw
        End Try

        'Add the customer to the system.
        If newrecord Then
            Cache.Customers.Add(m_cCustomer)
        End If
    End Sub

    Private Sub LoadStatesList()
        ' These are suggestions only; txtState still accepts any text.
        m_acscStates.Add("NSW")
        m_acscStates.Add("NT")
        m_acscStates.Add("QLD")
        m_acscStates.Add("SA")
        m_acscStates.Add("TAS")
        m_acscStates.Add("VIC")
        m_acscStates.Add("WA")
    End Sub

End Class
