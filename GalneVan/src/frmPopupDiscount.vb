' Shows a dialog for choosing a discount type and a discount reason, both loaded from the database
' as active records when the form loads. The caller may set DiscountTypeID and DiscountReasonID
' before showing the form so that Load can preselect them. After an OK result the caller reads the
' chosen IDs back from the same properties.
Imports System.Data.SqlClient

Public Class frmPopupDiscount
    Dim m_lstDiscountTypes As List(Of DbPcsDiscountType)
    Dim m_lstDiscountReasons As List(Of DbPcsDiscountReason)
    Public Property DiscountReasonID As Integer = -1
    Public Property DiscountTypeID As Integer = -1

    Private Sub frmPopupDiscount_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        g_objDisplayManager.CheckFormBounds(Me) 'check form size in case of small screen
        'Added code to allow the user to choose their discount reason and type
        Using cnTemp As New System.Data.SqlClient.SqlConnection(g_strConnectionString)

            ' Both lists are read on one connection, and the combos bind to the in-memory lists
            ' afterwards.
            cnTemp.Open()
            m_lstDiscountTypes = DbPcsDiscountType.LoadAllActive(cnTemp, Nothing)
            m_lstDiscountReasons = DbPcsDiscountReason.LoadAllActive(cnTemp, Nothing)
            cnTemp.Close()
        End Using

        ' NotAccessible hides manager-only types, and RequireManager keeps them but adds a suffix
        ' to their labels. Any other mode leaves the list as loaded.
        Select Case g_psOperatorPermissions.AllowManagerDiscounts
            Case PermissionModeEnum.NotAccessible
                m_lstDiscountTypes.RemoveAll(Function(dt) dt.DiscountTypeManagerOnly = True)
            Case PermissionModeEnum.RequireManager
                For Each dt In m_lstDiscountTypes
                    If dt.DiscountTypeManagerOnly = True Then
                        dt.fldDiscountTypeDescription &= " (Approval Req'd)"
                    End If
                Next
        End Select

        Me.cmbDiscountType.DisplayMember = "fldDiscountTypeDescription"
        Me.cmbDiscountType.ValueMember = "fldDiscountTypeID"
        Me.cmbDiscountType.DataSource = m_lstDiscountTypes
        ' A preset ID of -1, or one missing from the list, matches nothing, so the first entry is
        ' chosen instead. An empty list leaves nothing selected.
        Me.cmbDiscountType.SelectedItem = m_lstDiscountTypes.FirstOrDefault(Function(dt) dt.fldDiscountTypeID = DiscountTypeID)
        If Me.cmbDiscountType.SelectedItem Is Nothing AndAlso m_lstDiscountTypes.Count > 0 Then
            Me.cmbDiscountType.SelectedIndex = 0
        End If
        Me.cmbDiscountReason.DisplayMember = "fldDiscountResonDescription"
        Me.cmbDiscountReason.ValueMember = "fldDiscountResonID"
        Me.cmbDiscountReason.DataSource = m_lstDiscountReasons
        Me.cmbDiscountReason.SelectedItem = m_lstDiscountReasons.FirstOrDefault(Function(dr) dr.fldDiscountResonID = DiscountReasonID)
        If Me.cmbDiscountReason.SelectedItem Is Nothing AndAlso m_lstDiscountReasons.Count > 0 Then
            Me.cmbDiscountReason.SelectedIndex = 0
        End If

    End Sub

    Private Sub butAccept_Click(sender As Object, e As EventArgs) Handles butAccept.Click

        Dim dt As DbPcsDiscountType = TryCast(Me.cmbDiscountType.SelectedItem, DbPcsDiscountType)
        ' With no type selected, the dialog stays open.
        If dt Is Nothing Then Exit Sub
        If dt.DiscountTypeManagerOnly = True Then
            'manager discount type - needs permission
            If Not PermissionSet.GetPermission(Me, PermissionEnum.AllowManagerDiscounts, g_psOperatorPermissions) Then
                ' A denied permission leaves the dialog open and both ID properties unchanged.
                Exit Sub
            End If
        End If

        'passed checks

        If Me.cmbDiscountType.SelectedItem IsNot Nothing Then Me.DiscountTypeID = CInt(Me.cmbDiscountType.SelectedValue)

        ' With no reason selected, DiscountReasonID keeps the caller's value, which may still be
        ' -1.
        If Me.cmbDiscountReason.SelectedItem IsNot Nothing Then Me.DiscountReasonID = CInt(Me.cmbDiscountReason.SelectedValue)

        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub butCancel_Click(sender As Object, e As EventArgs) Handles butCancel.Click
        ' Both ID properties keep the values the caller set.
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub
End Class
