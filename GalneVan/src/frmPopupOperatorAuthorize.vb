Imports System.ComponentModel
Imports System.Data.SqlClient

Public Class frmPopupOperatorAuthorize

    ''' <summary>
    ''' Indicates the permission that the operator must have to be allowed to access the function triggering this form.
    ''' Is set by the 'parent' form before displaying this form.
    ''' </summary>
    Public Property RequiredPermission As PermissionEnum

    ''' <summary>
    ''' Returns the operator that was used for authorization.
    ''' </summary>
    Public ReadOnly Property AuthorizingOperator As DbPcsOperator
        Get
            Return m_oOperator
        End Get
    End Property

    ''' <summary>
    ''' Returns the permission set of the operator that was used for authorization.
    ''' </summary>
    Public ReadOnly Property AuthorizingOperatorPermissionSet As PermissionSet
        Get
            Return m_psPermissions
        End Get
    End Property

    ''' <summary>
    ''' The operator attempting to authorize.
    ''' </summary>
    Dim m_oOperator As DbPcsOperator

    ''' <summary>
    ''' The permissions for the above operator.
    ''' </summary>
    Dim m_psPermissions As PermissionSet

    Private WithEvents m_srScan As ScanReceiver

    Private Sub frmPopupOperatorAuthorize_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        g_objDisplayManager.CheckFormBounds(Me)

        If Config.AllowLoginWithOperatorBarcode Then
            m_srScan = New ScanReceiver
            m_srScan.Enabled = True
        End If

        lblInstructions.Text = String.Format(lblInstructions.Text, PermissionSet.GetPermissionDisplayName(RequiredPermission))

        atmManager.EnrolledTextboxes.Add(txtUsername)
        atmManager.EnrolledTextboxes.Add(txtPassword)
        atmManager.ActiveTextbox = txtUsername
    End Sub


    Private Sub frmPopupOperatorAuthorize_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        If m_srScan IsNot Nothing Then
            ' release the scan receiver to prevent the events from propagating after we're closed
            m_srScan.Dispose()
            m_srScan = Nothing
        End If
    End Sub

    Private Sub m_srScan_OnScanEvent(ByVal sender As Object, ByVal e As GalneVan.modPosEventArgs.ScannerEventArgs) Handles m_srScan.OnScanEvent
        Try

            Dim psAuthorization As PermissionSet = Authorize(e.ScannerData)

            If psAuthorization Is Nothing Then
                lblStatus.Text = "Login failed: Operator barcode not found."
            ElseIf Not PermissionSet.HasPermission(RequiredPermission, psAuthorization) Then
                lblStatus.Text = String.Format("Sorry, this operator does not have the ""{0}"" permission.", PermissionSet.GetPermissionDisplayName(RequiredPermission))
            Else

                ' Store the permissions!
                m_psPermissions = psAuthorization

                ' Return the allowed state
                Me.DialogResult = DialogResult.OK
            End If
        Catch ex As Exception
            lblStatus.Text = "Auth failed: " & ex.GetType().ToString
        End Try

    End Sub

    Private Sub atmManager_EnterChainEndReached(ByVal sender As Object, ByVal e As System.EventArgs) Handles atmManager.EnterChainEndReached
        butAccept.PerformClick()
    End Sub

    Private Sub Textbox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtUsername.TextChanged, txtPassword.TextChanged
        lblStatus.Text = ""
    End Sub

    Private Sub butAccept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butAccept.Click
        Try

            Dim psAuthorization As PermissionSet = Authorize(txtUsername.Text, txtPassword.Text)

            If psAuthorization Is Nothing Then
                lblStatus.Text = "Login failed: Invalid username/password."
            ElseIf Not PermissionSet.HasPermission(RequiredPermission, psAuthorization) Then
                lblStatus.Text = String.Format("Sorry, this operator does not have the ""{0}"" permission.", PermissionSet.GetPermissionDisplayName(RequiredPermission))
            Else

                ' Store the permissions!
                m_psPermissions = psAuthorization

                ' Return the allowed state
                Me.DialogResult = DialogResult.OK
            End If
        Catch ex As Exception
            lblStatus.Text = "Auth failed: " & ex.GetType().ToString
        End Try
    End Sub


    ''' <summary>
    ''' Authorizes based on a scanned Barcode.
    ''' </summary>
    ''' <param name="strBarcode">The scanned barcode</param>
    ''' <returns>The permission set of the operator, or Nothing if the barcode is not a valid operator</returns>
    Private Function Authorize(ByVal strBarcode As String) As PermissionSet

        Dim psPermissionSet As PermissionSet = Nothing

        Using scConn As New SqlClient.SqlConnection(g_strConnectionString)

            scConn.Open()

            m_oOperator = DbPcsOperator.LoadByBarcodeActive(strBarcode, scConn, Nothing)

            If m_oOperator IsNot Nothing Then
                psPermissionSet = GetOperatorPermissions(m_oOperator, scConn)
            End If

            scConn.Close()

        End Using

        Return psPermissionSet

    End Function

    ''' <summary>
    ''' Authorises based on a manually entered username and password
    ''' </summary>
    ''' <param name="strOperatorCode">The operator code in text form</param>
    ''' <param name="strPassword">The password to check against</param>
    ''' <returns>The permission set if authorized, or nothing if failed.</returns>
    Private Function Authorize(ByVal strOperatorCode As String, ByVal strPassword As String) As PermissionSet

        Dim psPermissionSet As PermissionSet = Nothing

        ' If the string is an invalid number, return nothing as well.
        Dim iOperatorCode As Short
        If Not Short.TryParse(strOperatorCode, iOperatorCode) Then Return Nothing

        ' Load the operator based on the username! nothing to return if it doesn't exist
        Using scConn As New SqlConnection(g_strConnectionString)
            scConn.Open()

            m_oOperator = DbPcsOperator.LoadByID(iOperatorCode, scConn, Nothing)

            If m_oOperator IsNot Nothing Then

                ' Ensure that the password is the right one
                If m_oOperator.fldOperatorPassword = strPassword Then
                    psPermissionSet = GetOperatorPermissions(m_oOperator, scConn)
                End If

            End If


            scConn.Close()
        End Using
        Return psPermissionSet
    End Function

    Private Function GetOperatorPermissions(ByVal oOperator As DbPcsOperator, ByVal scConnection As SqlConnection) As PermissionSet
        Dim psPermissionSet As PermissionSet

        ' Load the operator's permissions and check
        If oOperator.OperatorPreviledge.HasValue Then
            psPermissionSet = PermissionSet.LoadByPrivilegeID(scConnection, oOperator.OperatorPreviledge.Value)

            ' The previledge may not exist in the table -- correct this by simply returning a new permission set
            If psPermissionSet Is Nothing Then
                psPermissionSet = New PermissionSet
            End If

        Else
            psPermissionSet = New PermissionSet
        End If

        Return psPermissionSet
    End Function


End Class
