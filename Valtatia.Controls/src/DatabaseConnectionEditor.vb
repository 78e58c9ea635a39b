Imports System.Data.SqlClient

''' <summary>
''' Edits a SQL Server connection string through its parts: server, sign-in type, user name,
''' password and database. The server list is filled by a SqlServerDiscovery probe started when
''' the control loads; the database list is read from the server when it is first dropped down.
''' </summary>
Public Class DatabaseConnectionEditor

    Private WithEvents m_sdDiscovery As SqlServerDiscovery

    ''' <summary>
    ''' Rebuilt from the fields on every read. Credentials go in only under SQL Server sign-in.
    ''' </summary>
    Public Property ConnectionString() As String
        Get
            Dim csb As SqlConnectionStringBuilder = BuildConnectionString()
            csb.InitialCatalog = cmbDatabase.Text
            ' Five seconds, so an unreachable server fails quickly.
            csb.ConnectTimeout = 5
            Return csb.ConnectionString
        End Get
        Set(ByVal value As String)
            Dim csb As SqlConnectionStringBuilder
            Try
                csb = New SqlConnectionStringBuilder(value)
            Catch ex As ArgumentException
                ' An unparsable string leaves every field as it was.
                Return
            End Try
            txtUsername.Text = csb.UserID
            txtPassword.Text = csb.Password
            cmbServer.Text = csb.DataSource
            cmbDatabase.Items.Clear()
            cmbDatabase.Text = csb.InitialCatalog
            rbAuthWindows.Checked = csb.IntegratedSecurity
            rbAuthSqlServer.Checked = Not csb.IntegratedSecurity
        End Set
    End Property

    Private Function BuildConnectionString() As SqlConnectionStringBuilder
        Dim csb As New SqlConnectionStringBuilder
        If rbAuthSqlServer.Checked Then
            csb.UserID = txtUsername.Text
            csb.Password = txtPassword.Text
            csb.IntegratedSecurity = False
        Else
            csb.IntegratedSecurity = True
        End If
        csb.DataSource = cmbServer.Text
        Return csb
    End Function

    Private Sub DatabaseConnectionEditor_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        If Not DesignMode Then
            m_sdDiscovery = New SqlServerDiscovery()
            m_sdDiscovery.SendProbe()
        End If
    End Sub

    Private Sub DatabaseConnectionEditor_Disposed(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Disposed
        If m_sdDiscovery IsNot Nothing Then m_sdDiscovery.Dispose()
    End Sub

    ''' <summary>
    ''' Raised on a thread-pool thread, so the server is added on the UI thread.
    ''' </summary>
    Private Sub m_sdDiscovery_ServerDiscovered(ByVal sender As Object, ByVal e As SqlServerDiscovery.ServerFoundEventArgs) Handles m_sdDiscovery.ServerDiscovered
        If IsHandleCreated Then
            BeginInvoke(New Action(Sub()
                                       If Not cmbServer.Items.Contains(e.DataSource) Then cmbServer.Items.Add(e.DataSource)
                                   End Sub))
        End If
    End Sub

    Private Sub cmbServer_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbServer.TextChanged
        ' Another server has other databases.
        cmbDatabase.Items.Clear()
    End Sub

    Private Sub cmbDatabase_DropDown(ByVal sender As Object, ByVal e As EventArgs) Handles cmbDatabase.DropDown
        ' Needs a server, plus credentials under SQL Server sign-in. Fetches only while the list is
        ' empty, so a failed fetch is retried on the next drop-down.
        If cmbServer.Text.Length > 0 AndAlso _
           (Not rbAuthSqlServer.Checked OrElse txtUsername.Text.Length > 0) AndAlso _
           cmbDatabase.Items.Count = 0 Then

            Me.Cursor = Cursors.WaitCursor
            Try
                Dim csb As SqlConnectionStringBuilder = BuildConnectionString()
                csb.ConnectTimeout = 5
                Using cn As New SqlConnection(csb.ConnectionString)
                    cn.Open()
                    Using cm As New SqlCommand("SELECT name FROM master..sysdatabases ORDER BY name ASC", cn)
                        Using rd As SqlDataReader = cm.ExecuteReader()
                            While rd.Read
                                cmbDatabase.Items.Add(rd("name"))
                            End While
                        End Using
                    End Using
                End Using
            Catch ex As Exception
                ' No server reached: the list stays empty and the name can still be typed.
            End Try
            Me.Cursor = Cursors.Default
        End If
    End Sub

    Private Sub rbAuth_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles rbAuthWindows.CheckedChanged, rbAuthSqlServer.CheckedChanged
        txtUsername.Enabled = rbAuthSqlServer.Checked
        txtPassword.Enabled = rbAuthSqlServer.Checked
    End Sub
End Class
