Imports System.Net
Imports System.Net.Sockets
Imports System.Text

Public Class DatabaseConnectionEditorTests

    ''' <summary>
    ''' Finds a child control by name at any depth and casts it. A missing name makes the (0) index
    ''' throw, so a renamed designer field fails the test here.
    ''' </summary>
    Private Shared Function Field(Of T As Control)(ctlParent As Control, strName As String) As T
        Return DirectCast(ctlParent.Controls.Find(strName, True)(0), T)
    End Function

    <Fact>
    Public Sub EditorBuildsTheConnectionStringFromItsFields()
        Using dce As New DatabaseConnectionEditor()
            ' The empty server and catalog must survive the round trip unchanged, including key
            ' order and spelling.
            dce.ConnectionString = "Data Source=;Initial Catalog=;Integrated Security=True;Connect Timeout=5"
            Assert.Equal("Data Source=;Initial Catalog=;Integrated Security=True;Connect Timeout=5", dce.ConnectionString)
            ' Integrated security disables the user name box; choosing SQL Server sign-in below
            ' enables it.
            Assert.False(Field(Of TextBox)(dce, "txtUsername").Enabled)

            Field(Of ComboBox)(dce, "cmbServer").Text = "TILL1\SQLEXPRESS"
            Field(Of RadioButton)(dce, "rbAuthSqlServer").Checked = True
            Assert.True(Field(Of TextBox)(dce, "txtUsername").Enabled)
            Field(Of TextBox)(dce, "txtUsername").Text = "pos"
            Field(Of TextBox)(dce, "txtPassword").Text = "secret"
            Field(Of ComboBox)(dce, "cmbDatabase").Text = "GalneVan"
            ' The string is parsed back rather than compared as text, so this part does not depend
            ' on key order. Connect Timeout 5 is kept from the string set at the start.
            Dim csb As New SqlClient.SqlConnectionStringBuilder(dce.ConnectionString)
            Assert.Equal({"TILL1\SQLEXPRESS", "GalneVan", "pos", "secret"}, {csb.DataSource, csb.InitialCatalog, csb.UserID, csb.Password})
            Assert.False(csb.IntegratedSecurity)
            Assert.Equal(5, csb.ConnectTimeout)

            ' Windows sign-in leaves the credentials out.
            Field(Of RadioButton)(dce, "rbAuthWindows").Checked = True
            csb = New SqlClient.SqlConnectionStringBuilder(dce.ConnectionString)
            Assert.True(csb.IntegratedSecurity)
            ' The builder reads UserID as empty when the key is absent.
            Assert.Equal("", csb.UserID)
        End Using
    End Sub

    <Fact>
    Public Sub DialogReturnsTheEditedStringOnOkOnly()
        Using frm As New frmDatabaseConnectionEditor()
            frm.ConnectionString = "Data Source=OLD;Initial Catalog=Pos;Integrated Security=True;Connect Timeout=5"
            Dim swOpen As Diagnostics.Stopwatch = Diagnostics.Stopwatch.StartNew()
            ' Shown is raised inside ShowDialog's message loop, so the handler edits the fields
            ' and closes the dialog while ShowDialog is still waiting.
            AddHandler frm.Shown, Sub()
                                      Field(Of ComboBox)(frm, "cmbServer").Text = "NEW"
                                      Field(Of Button)(frm, "butCancel").PerformClick()
                                  End Sub
            frm.ShowDialog()
            ' Cancel leaves the string as it was set, even though the server box was changed to
            ' NEW.
            Assert.Contains("Data Source=OLD;", frm.ConnectionString)
            ' The server probe runs in the background: the form opens and closes without waiting for it.
            Assert.True(swOpen.ElapsedMilliseconds < 3000, swOpen.ElapsedMilliseconds.ToString())
        End Using
        Using frm As New frmDatabaseConnectionEditor()
            frm.ConnectionString = "Data Source=OLD;Initial Catalog=Pos;Integrated Security=True;Connect Timeout=5"
            AddHandler frm.Shown, Sub()
                                      Field(Of ComboBox)(frm, "cmbServer").Text = "NEW"
                                      Field(Of ComboBox)(frm, "cmbDatabase").Text = "Pos"
                                      Field(Of Button)(frm, "butOk").PerformClick()
                                  End Sub
            frm.ShowDialog()
            ' On OK the string is compared as exact text: only Data Source changes, and the other
            ' keys keep their order and values.
            Assert.Equal("Data Source=NEW;Initial Catalog=Pos;Integrated Security=True;Connect Timeout=5", frm.ConnectionString)
        End Using
    End Sub

    <Fact>
    Public Sub DiscoveryReportsTheServersABrowserAnswers()
        ' A SQL Browser on this machine, answering the probe as SQL Server does.
        Using ucBrowser As New UdpClient()
            ' ReuseAddress lets this socket bind port 1434 even if a SQL Browser service on the
            ' machine already holds it.
            ucBrowser.Client.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True)
            ucBrowser.Client.Bind(New IPEndPoint(IPAddress.Any, 1434))
            ' Only one receive is started, so the fake browser answers a single probe.
            ucBrowser.BeginReceive(Sub(ar)
                                       Dim epFrom As New IPEndPoint(IPAddress.Any, 0)
                                       Try
                                           ' Datagrams whose first byte is not 2 are ignored.
                                           ' Disposing the client at the end of the test completes
                                           ' the pending receive with ObjectDisposedException, and
                                           ' that ends the callback.
                                           If ucBrowser.EndReceive(ar, epFrom)(0) <> 2 Then Return
                                       Catch ex As ObjectDisposedException
                                           Return
                                       End Try
                                       Dim baText() As Byte = Encoding.ASCII.GetBytes("ServerName;TILL1;InstanceName;SQLEXPRESS;IsClustered;No;Version;15.0.2000.5;tcp;1433;;ServerName;TILL1;InstanceName;MSSQLSERVER;tcp;1434;;")
                                       ' The reply is the byte 5, then the text length as two
                                       ' bytes from BitConverter, then the ASCII text. Instances
                                       ' are separated by ;; and each one is a list of name;value
                                       ' pairs.
                                       Dim baReply As New List(Of Byte) From {5}
                                       baReply.AddRange(BitConverter.GetBytes(CUShort(baText.Length)))
                                       baReply.AddRange(baText)
                                       ucBrowser.Send(baReply.ToArray(), baReply.Count, epFrom)
                                   End Sub, Nothing)

            ' ProbeTimeout 1500 is well under the 5000 ms wait, so ProbeComplete should be raised
            ' before the wait gives up.
            Using sd As New SqlServerDiscovery() With {.ProbeTimeout = 1500}
                Dim lstFound As New List(Of String)
                Dim mreDone As New Threading.ManualResetEvent(False)
                AddHandler sd.ServerDiscovered, Sub(s, e)
                                                    ' The list is locked because the discovery events
                                                    ' may be raised off the test thread.
                                                    SyncLock lstFound
                                                        lstFound.Add(e.DataSource & " " & e.Properties("tcp"))
                                                    End SyncLock
                                                End Sub
                AddHandler sd.ProbeComplete, Sub(s, e) mreDone.Set()
                sd.SendProbe()
                Assert.True(mreDone.WaitOne(5000))
                ' Each instance is reported as server\instance with its tcp value, the default
                ' instance included. Distinct lets the same server be reported more than once
                ' without failing the test.
                Assert.Equal({"TILL1\SQLEXPRESS 1433", "TILL1\MSSQLSERVER 1434"}, lstFound.Distinct())
            End Using
        End Using
    End Sub
End Class
