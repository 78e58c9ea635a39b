' Popup for entering sale notes: loading fills a list with template texts from the database,
' picking one copies it into the notes textbox, and editing that text clears the list selection,
' while callers read or preset the text through Notes.
Imports System.Data.SqlClient

Public Class frmPopupSaleNotes

    Public Property Notes() As String
        Get
            Return txtNotes.Text()
        End Get
        Set(value As String)
            txtNotes.Text = value
        End Set
    End Property

    Private Sub frmPopupSuspendSale_Load(sender As Object, e As EventArgs) Handles Me.Load
        g_objDisplayManager.CheckFormBounds(Me)
        Me.atmManager.EnrolledTextboxes.AddRange(New TextBox() {txtNotes})
        Me.atmManager.ActiveTextbox = txtNotes

        Using dbConnection As New SqlConnection(g_strConnectionString)
            dbConnection.Open()
            ' The list holds only plain strings, which the cast when a template is picked relies
            ' on.
            For Each noteTemplate As DbPcsPosSaleNotesTemplate In DbPcsPosSaleNotesTemplate.LoadAll(dbConnection, Nothing)
                Me.lbNotes.Items.Add(noteTemplate.SaleNotesTemplateText)
            Next
            dbConnection.Close()
        End Using
    End Sub


    Private Sub atmManager_EnterChainEndReached(sender As Object, e As EventArgs) Handles atmManager.EnterChainEndReached
        butSave.PerformClick()
    End Sub

    Private Sub lbNotes_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lbNotes.SelectedIndexChanged
        ' Copying the item raises TextChanged, which sets SelectedIndex to -1 and re-enters this
        ' handler, so this check stops that pass from casting a null item.
        If (lbNotes.SelectedIndex >= 0) Then
            txtNotes.Text = DirectCast(lbNotes.SelectedItem, String)
        End If
    End Sub

    Private Sub txtNotes_TextChanged(sender As Object, e As EventArgs) Handles txtNotes.TextChanged
        lbNotes.SelectedIndex = -1
    End Sub
End Class
