' A dialog that creates a new customer record or edits the one assigned through the Customer
' property. Setting Customer, or loading the form, copies the record into the textboxes. The
' Create button first looks up the typed code in the database and rejects it if another customer
' already uses it. Otherwise it writes the textbox values into the record, saves it on the same
' connection, adds new records to Cache.Customers and closes with DialogResult.OK.
Imports System.Data.SqlClient

Public Class frmPopupCustomerCreate

	Private m_acscStates As New AutoCompleteStringCollection
	Private m_cCustomer As DbPcsCustomer

	Public Property Customer() As DbPcsCustomer
		Get
			Return m_cCustomer
		End Get
		Set(value As DbPcsCustomer)
			m_cCustomer = value

			LoadCustomer()
		End Set
	End Property

	Private Sub frmPopupCustomerCreate_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

		g_objDisplayManager.CheckFormBounds(Me)

		LoadStatesList()
		txtState.AutoCompleteCustomSource = m_acscStates

		' Runs after the states autocomplete source is attached, so a customer assigned before the
		' form was shown gets its fields filled now.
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

		atmManager.ActiveTextbox = txtCode

		' This is set after LoadCustomer, so the final caption is "Save" for an existing customer
		' or "Create" otherwise, replacing the one LoadCustomer set.
		butCreate.Text = If(Customer IsNot Nothing, "Save", "Create")
	End Sub

	Private Sub atmManager_EnterChainEndReached(sender As Object, e As EventArgs) Handles atmManager.EnterChainEndReached

		' Pressing Enter at the end of the chain submits, but only while both code and name are
		' filled.
		If butCreate.Enabled Then butCreate.PerformClick()

	End Sub

	''' <summary>
	''' Handles both txtCode and txtName, so clearing either box disables the button.
	''' </summary>
	Private Sub txtCode_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtCode.TextChanged, txtName.TextChanged

		butCreate.Enabled = (txtCode.Text.Length > 0 AndAlso txtName.Text.Length > 0)

	End Sub

	Private Sub butCreate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butCreate.Click

		Try
			Dim bDuplicate As Boolean
			Using scConnection = New SqlConnection(g_strConnectionString)
				scConnection.Open()

				Dim objCustomer = DbPcsCustomer.LoadByCustomerCode(Me.txtCode.Text, scConnection, Nothing)
				' A match counts as a duplicate unless it is the customer being edited. Editing
				' customer 7 without changing its code finds customer 7, so this is no duplicate.
				' A new customer whose code is already in the database is always a duplicate.
				bDuplicate = (objCustomer IsNot Nothing AndAlso (m_cCustomer Is Nothing OrElse Not Object.Equals(m_cCustomer.fldCustomerID, objCustomer.fldCustomerID)))

				If Not bDuplicate Then SaveCustomer(scConnection)

				scConnection.Close()
			End Using

			If bDuplicate Then
				MessageBox.Show(Me, "Customer code is already in use by another customer. Please enter a different customer code.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
			Else
				DialogResult = DialogResult.OK
				Me.Close()
			End If
		Catch ex As Exception
			' Any failure from opening the connection, the lookup or the save lands here, and the
			' form stays open.
			MessageBox.Show(Me, String.Format("There was an error creating the new customer.{0}{1}{2}: {3}", vbNewLine, vbNewLine, ex.GetType.Name, ex.Message), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
		End Try
	End Sub

	Private Sub LoadCustomer()

		' With no customer set, the textboxes are left as they are and only the captions change.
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

			butCreate.Text = "Update"

			Me.Text = "Update Customer"
		Else

			butCreate.Text = "Create"
			Me.Text = "Create Customer"
		End If

	End Sub

	Private Sub SaveCustomer(scConnection As SqlConnection)

		Dim bNew As Boolean

		' No customer means create mode, and bNew limits the rollback and the cache add below to
		' new records.
		If m_cCustomer Is Nothing Then

			m_cCustomer = New DbPcsCustomer
			bNew = True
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

		Try
			m_cCustomer.Save(scConnection, Nothing)
		Catch
			' Clears the new object when its save fails, so a retry is again treated as a create,
			' then rethrows to butCreate_Click.
			If bNew Then m_cCustomer = Nothing
			Throw
		End Try

        ' Runs only for new customers, and only after Save succeeded.
        If bNew Then Cache.Customers.Add(m_cCustomer)

    End Sub

	Private Sub LoadStatesList()

		' Fixed state abbreviations offered by txtState's autocomplete.
		m_acscStates.Add("NSW")
		m_acscStates.Add("NT")
		m_acscStates.Add("QLD")
		m_acscStates.Add("SA")
		m_acscStates.Add("TAS")
		m_acscStates.Add("VIC")
		m_acscStates.Add("WA")

	End Sub

End Class
