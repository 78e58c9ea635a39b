''' <summary>
''' Dialog that edits a connection string through the embedded dceEditor. Setting ConnectionString
''' loads the editor and stores the value. Ok copies the editor's value back before closing, while
''' Cancel closes and keeps the stored value, so callers read ConnectionString after the form
''' closes.
''' </summary>
Public Class frmDatabaseConnectionEditor

    Private m_strConnectionString As String

    Public Property ConnectionString() As String
        Get
            Return Me.m_strConnectionString
        End Get
        Set(ByVal value As String)
            dceEditor.ConnectionString = value
            Me.m_strConnectionString = value
        End Set
    End Property

    Private Sub butCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butCancel.Click
        Me.Close()
    End Sub

    Private Sub butOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butOk.Click
        Me.m_strConnectionString = dceEditor.ConnectionString
        Me.Close()
    End Sub
End Class
