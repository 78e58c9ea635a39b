''' <summary>
''' Lets the user pick a customer from a searchable list and exposes the choice through Customer.
''' Typing restarts timSearchTimer, and only its tick calls PopulateData, which fills
''' m_lstCustomersResult from DbPcsCustomer.Filter or Cache.Customers and rebinds ddcCustomers.
''' m_blnIgnoreEvents is raised during each rebind so the row-change handler leaves Customer alone,
''' and afterwards the previous Customer is reselected if it is still listed. The New and Edit
''' buttons open frmPopupCustomerAddEdit and splice its result into the same list before rebinding
''' and selecting it.
''' </summary>
Public Class frmPopupCustomerSelect

    ''' <summary>
    ''' The rows currently shown. PopulateData refills it and the New and Edit handlers change it in
    ''' place, so every rebind passes this one list to ddcCustomers.
    ''' </summary>
    Dim m_lstCustomersResult As New List(Of Object)
    ''' <summary>
    ''' True only around DataList assignments, so SelectedRowChanged raised by rebinding does not
    ''' overwrite Customer or the button states.
    ''' </summary>
    Dim m_blnIgnoreEvents As Boolean

    ''' <summary>
    ''' A caller may set it beforehand to preselect a row. It follows the grid selection and becomes
    ''' Nothing when the preselected customer is absent from the results.
    ''' </summary>
    Public Property Customer As DbPcsCustomer

#Region " Form Routines "

    Private Sub frmPopupCustomerSelect_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        g_objDisplayManager.CheckFormBounds(Me)

        PopulateData()

        atmManager.EnrolledTextboxes.Add(txtSearch)
        atmManager.ActiveTextbox = txtSearch

    End Sub

    'Populates the details on the form.
    Private Sub PopulateData()

        'Populate the customers list
        If txtSearch.Text.Length > 0 Then
            ' Filter runs only for non-empty text; an empty box lists all of Cache.Customers.
            m_lstCustomersResult.Clear()
            m_lstCustomersResult.AddRange(DbPcsCustomer.Filter(txtSearch.Text))
        Else
            m_lstCustomersResult.Clear()
            m_lstCustomersResult.AddRange(Cache.Customers)
        End If

        m_blnIgnoreEvents = True
        ddcCustomers.DataList = m_lstCustomersResult
        m_blnIgnoreEvents = False

        If Customer IsNot Nothing Then
            Dim blnFound As Boolean
            ' Matching uses reference identity (Is), so an equal but distinct instance counts as
            ' not found.
            For Each c As DbPcsCustomer In m_lstCustomersResult
                If c Is Customer Then
                    ddcCustomers.SelectedRow = c
                    blnFound = True
                    Exit For
                End If
            Next
            'Couldn't find customer, so deselect customer
            If Not blnFound Then
                Customer = Nothing
                butEdit.Enabled = False
                butAccept.Enabled = False
            End If
        Else
            ' With the flag now cleared, any SelectedRowChanged raised by selecting the top row
            ' reaches the handler, which sets Customer and enables the buttons.
            If m_lstCustomersResult.Count > 0 Then
                'Try selecting the top customer
                ddcCustomers.SelectedRow = m_lstCustomersResult(0)
            Else
                'Set the selected row to null
                ddcCustomers.SelectedRow = Nothing
            End If
        End If

    End Sub

#End Region

#Region " Child Control Events "

    Private Sub txtSearch_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSearch.TextChanged
        'Theres a new search query. Kick off a timer which will wait X milliseconds before actually processing it
        timSearchTimer.Enabled = False
        ' Turning the timer off and on restarts its interval, so continued typing postpones the
        ' search until a pause of one full interval.
        timSearchTimer.Enabled = True
    End Sub

    Private Sub timSearchTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles timSearchTimer.Tick
        'Search timer has elapsed, so grab the results
        timSearchTimer.Enabled = False
        ' Disabling first makes each pause trigger only one search.
        PopulateData()
    End Sub

    Private Sub ddcCustomers_SelectedRowChanged(ByVal sender As Object, ByVal e As DataDisplayConfigurable.SelectedRowChangedEventArgs) Handles ddcCustomers.SelectedRowChanged
        If m_blnIgnoreEvents Then Exit Sub

        Customer = CType(e.SelectedRow, DbPcsCustomer)
        butEdit.Enabled = e.SelectedRow IsNot Nothing
        butAccept.Enabled = e.SelectedRow IsNot Nothing

    End Sub

    Private Sub butNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butNew.Click
        'Creating a new customer, so show the edit window
        Using frm As New frmPopupCustomerAddEdit
            If frm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                ' The new customer is appended whether or not it matches the search text, and it
                ' stays until the next PopulateData.
                m_lstCustomersResult.Add(frm.Customer)
                m_blnIgnoreEvents = True
                ddcCustomers.DataList = m_lstCustomersResult
                m_blnIgnoreEvents = False

                'Select the new customer
                ddcCustomers.SelectedRow = frm.Customer
            End If
        End Using
    End Sub

    Private Sub butEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butEdit.Click

        'Editing the selected customer, so show the edit window
        Using frm As New frmPopupCustomerAddEdit
            frm.Customer = Me.Customer
            If frm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                ' IndexOf finds the old entry by Equals. The edited object replaces it at the same
                ' position, or it is appended if the old entry is no longer listed.
                Dim intIndex As Integer = m_lstCustomersResult.IndexOf(Me.Customer)
                If intIndex >= 0 Then
                    m_lstCustomersResult(intIndex) = frm.Customer
                Else
                    m_lstCustomersResult.Add(frm.Customer)
                End If
                m_blnIgnoreEvents = True
                ddcCustomers.DataList = m_lstCustomersResult
                m_blnIgnoreEvents = False

                'Select the edited customer
                ddcCustomers.SelectedRow = frm.Customer
            End If
        End Using

    End Sub

#End Region

End Class
