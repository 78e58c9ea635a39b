''' <summary>
''' Dialog for choosing and checking a SQL Server connection. The ConnectionString property converts
''' between a connection string and the server, authentication, credential and data-store controls.
''' Opening the data-store dropdown fills it once from the server's database list, and the test
''' button validates the fields before running a trivial query. OK first asks whether the chosen
''' database needs an upgrade and may run it, closing with DialogResult.OK only when no upgrade is
''' needed or the upgrade reports success.
''' </summary>
Public Class frmConfigDatabase

    ''' <summary>
    ''' The getter rebuilds the string from the controls on every read, so each read reflects the
    ''' current field values; when SQL Server authentication is off, the username and password boxes
    ''' are ignored.
    ''' </summary>
    Public Property ConnectionString() As String
        Get
            Using objTrace As New TraceObject
                Try
                    Dim csb As New SqlClient.SqlConnectionStringBuilder
                    If rbAuthSqlServer.Checked Then
                        csb.UserID = txtDatabaseUsername.Text
                        csb.Password = txtDatabasePassword.Text
                        csb.IntegratedSecurity = False
                    Else
                        csb.IntegratedSecurity = True
                    End If
                    csb.DataSource = txtDatabaseServer.Text
                    csb.InitialCatalog = cmbDatabaseDatastore.Text
                    ' Limits connection attempts to five seconds; the test button applies the same
                    ' limit.
                    csb.ConnectTimeout = 5

                    Return csb.ConnectionString
                Catch ex As Exception
                    objTrace.Exception(ex)
                    ' A failure while building the string is traced and yields Nothing instead of
                    ' propagating.
                    Return Nothing
                End Try
            End Using
        End Get
        Set(ByVal value As String)
            Using objTrace As New TraceObject
                Try
                    Dim csb As New SqlClient.SqlConnectionStringBuilder
                    ' Assigning an unparseable string throws here and is only traced, so the
                    ' controls keep their earlier values.
                    csb.ConnectionString = value
                    txtDatabaseUsername.Text = csb.UserID
                    txtDatabasePassword.Text = csb.Password
                    txtDatabaseServer.Text = csb.DataSource
                    cmbDatabaseDatastore.Text = csb.InitialCatalog
                    ' Setting both radio buttons explicitly fires their CheckedChanged handlers,
                    ' which enable or disable the credential boxes to match.
                    rbAuthWindows.Checked = csb.IntegratedSecurity
                    rbAuthSqlServer.Checked = Not csb.IntegratedSecurity
                Catch ex As Exception
                    objTrace.Exception(ex)
                End Try
            End Using
        End Set
    End Property

    Private Sub frmConfigDatabase_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        g_objDisplayManager.CheckFormBounds(Me)
    End Sub

    Private Sub cmbDatabaseDatastore_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbDatabaseDatastore.DropDown
        Using objTrace As New TraceObject
            ' Queries only when a server is entered, SQL Server credentials are complete if that
            ' mode is chosen, and the list is still empty. The list is therefore fetched once;
            ' changing the server later does not refresh it, while a failed fetch leaves it empty
            ' so the next dropdown retries.
            If txtDatabaseServer.Text.Length > 0 AndAlso _
               (Not rbAuthSqlServer.Checked OrElse _
                (txtDatabaseUsername.Text.Length > 0 AndAlso _
                 txtDatabasePassword.Text.Length > 0)) AndAlso _
               cmbDatabaseDatastore.Items.Count = 0 Then

                Me.Cursor = Cursors.WaitCursor
                Try
                    ' No InitialCatalog is set, so the connection uses the login's default
                    ' database and reads the list from master.
                    Dim csb As New SqlClient.SqlConnectionStringBuilder
                    If rbAuthSqlServer.Checked Then
                        csb.UserID = txtDatabaseUsername.Text
                        csb.Password = txtDatabasePassword.Text
                        csb.IntegratedSecurity = False
                    Else
                        csb.IntegratedSecurity = True
                    End If
                    csb.DataSource = txtDatabaseServer.Text

                    Using cn As New SqlClient.SqlConnection(csb.ConnectionString)
                        cn.Open()

                        Using cm As New SqlClient.SqlCommand("SELECT name FROM master..sysdatabases ORDER BY name ASC", cn)
                            Dim rd As SqlClient.SqlDataReader = cm.ExecuteReader()
                            While rd.Read
                                cmbDatabaseDatastore.Items.Add(rd("name"))
                            End While
                            rd.Close()
                        End Using
                    End Using
                Catch ex As System.Exception
                    objTrace.Exception(ex)
                End Try
                ' Placed after the Try block so the cursor is restored whether the query succeeded
                ' or was caught and traced.
                Me.Cursor = Cursors.Default
            End If
        End Using
    End Sub

    Private Sub butDatabaseTest_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butDatabaseTest.Click
        Using objTrace As New TraceObject
            ' Fields are checked in the order server, username, password, data store; the first
            ' missing one gets a message and the focus, and no connection is attempted.
            If txtDatabaseServer.Text.Length = 0 Then
                MsgBox("Please select a server.", MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly)
                txtDatabaseServer.Focus()
            ElseIf rbAuthSqlServer.Checked AndAlso _
                   txtDatabaseUsername.Text.Length = 0 Then
                MsgBox("Please enter a username.", MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly)
                txtDatabaseUsername.Focus()
            ElseIf rbAuthSqlServer.Checked AndAlso _
                   txtDatabasePassword.Text.Length = 0 Then
                MsgBox("Please enter a password.", MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly)
                txtDatabasePassword.Focus()
            ElseIf cmbDatabaseDatastore.Text.Length = 0 Then
                MsgBox("Please select a data store.", MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly)
                cmbDatabaseDatastore.Focus()
            Else
                Me.Cursor = Cursors.WaitCursor
                Try
                    Dim csb As New SqlClient.SqlConnectionStringBuilder
                    If rbAuthSqlServer.Checked Then
                        csb.UserID = txtDatabaseUsername.Text
                        csb.Password = txtDatabasePassword.Text
                        csb.IntegratedSecurity = False
                    Else
                        csb.IntegratedSecurity = True
                    End If
                    csb.DataSource = txtDatabaseServer.Text
                    csb.InitialCatalog = cmbDatabaseDatastore.Text
                    csb.ConnectTimeout = 5
                    Using cn As New SqlClient.SqlConnection(csb.ConnectionString)
                        cn.Open()
                        Using cm As New SqlClient.SqlCommand("SELECT 1", cn)
                            cm.CommandTimeout = 5
                            Dim val As Object = cm.ExecuteScalar()
                            ' The scalar must be a non-null, non-DBNull value equal to 1. For
                            ' example, a DBNull result throws a bare ApplicationException, which
                            ' the catch below reports like any connection failure.
                            If val Is Nothing OrElse _
                                TypeOf val Is System.DBNull OrElse _
                                CInt(val) <> 1 Then
                                Throw New ApplicationException()
                            End If
                        End Using
                        cn.Close()
                    End Using
                    MsgBox("Connection successful!")
                Catch ex As System.Exception
                    objTrace.Exception(ex)
                    MsgBox(ex.Message, MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly)
                End Try
                ' Restored after the catch, so it also runs when the test fails.
                Me.Cursor = Cursors.Default
            End If
        End Using
    End Sub

    Private Sub rbAuthWindows_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbAuthWindows.CheckedChanged
        Using objTrace As New TraceObject
            ' Both radio handlers read rbAuthSqlServer rather than their own sender, so a change
            ' on either radio leaves the credential boxes in the same state.
            txtDatabaseUsername.Enabled = rbAuthSqlServer.Checked
            txtDatabasePassword.Enabled = rbAuthSqlServer.Checked
        End Using
    End Sub

    Private Sub rbAuthSqlServer_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbAuthSqlServer.CheckedChanged
        Using objTrace As New TraceObject
            txtDatabaseUsername.Enabled = rbAuthSqlServer.Checked
            txtDatabasePassword.Enabled = rbAuthSqlServer.Checked
        End Using
    End Sub

    Private Sub butOK_Click(sender As Object, e As EventArgs) Handles butOK.Click
        Dim NeedsUpgrade As Boolean
        Try
            ' ConnectionString is read again on each use, so the upgrade check and the upgrade
            ' both use the values in the fields at click time.
            NeedsUpgrade = CheckDatabaseUpgradeNeeded(ConnectionString)
        Catch ex As Exception
            ' Any failure in the upgrade check is shown with its exception type and message, and
            ' the dialog stays open.
            MessageBox.Show(Me, "Failed to communicate with database." & vbCrLf & vbCrLf & ex.GetType().Name & ": " & ex.Message, "Database Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End Try

        If NeedsUpgrade Then
            If MessageBox.Show(Me, "This database needs to be upgraded to work with this version." & vbCrLf & vbCrLf & "Perform database upgrade?", "Database Upgrade", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                ' If the user declines or the upgrade returns False, DialogResult stays unset and
                ' the dialog remains open for another attempt.
                If CheckAndUpgradeDatabase(ConnectionString) Then
                    DialogResult = DialogResult.OK
                End If
            End If
        Else
            DialogResult = DialogResult.OK
        End If
    End Sub
End Class
