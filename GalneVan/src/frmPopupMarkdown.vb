''' <summary>
''' A popup dialog that turns an original price into a new price by applying a chosen markdown. On
''' load it fills a binding list with a "Custom" entry followed by the active markdowns read from
''' the database, then binds that list to the grid. Selecting a database entry computes the new
''' price and locks the textbox and keypad. Selecting Custom unlocks them for manual entry. Accept
''' or the end of the enter chain parses the textbox into NewPrice and closes with OK; otherwise the
''' textbox turns red and the form beeps. OriginalPrice must hold the right value before a database
''' entry is selected, because both markdown kinds are computed from it.
''' </summary>
Public Class frmPopupMarkdown
    Private m_decOriginalPrice As Decimal
    Private m_decNewPrice As Decimal
    Private m_blMarkdowns As New System.ComponentModel.BindingList(Of MarkdownEntry)

#Region "Properties"
    Public Property OriginalPrice As Decimal
        Get
            Return Me.m_decOriginalPrice
        End Get
        Set(value As Decimal)
            Me.m_decOriginalPrice = value
            ' Shows the price to two decimals and selects it, so the first keypress replaces it.
            Me.txtAmount.Text = Me.m_decOriginalPrice.ToString("N2")
            Me.txtAmount.SelectAll()
        End Set
    End Property

    Public ReadOnly Property NewPrice As Decimal
        Get
            Return Me.m_decNewPrice
        End Get
    End Property

    Public ReadOnly Property IsBlank As Boolean
        Get
            ' Tests only for empty text, not whether the text parses.
            Return (Me.txtAmount.Text.Length = 0)
        End Get
    End Property
#End Region

    Private Sub frmPopupWeightAmount_Load(sender As Object, e As EventArgs) Handles Me.Load
        modGlobals.g_objDisplayManager.CheckFormBounds(Me)

        Me.atmManager.EnrolledTextboxes.AddRange(New TextBox() {Me.txtAmount})
        Me.atmManager.ActiveTextbox = Me.txtAmount

        Me.txtAmount.SelectAll()

        ' The list is filled before binding, so Custom is the grid's first row.
        PopulateMarkdowns()
        Me.dgvMarkdowns.DataSource = Me.m_blMarkdowns
    End Sub

    Private Sub atmManager_EnterChainEndReached(sender As Object, e As EventArgs) Handles atmManager.EnterChainEndReached
        ' TryParse writes straight into m_decNewPrice, replacing any value computed from a
        ' database row. The Currency style with a Nothing provider accepts current-culture symbols
        ' and separators.
        If (Me.txtAmount.Text.Length > 0 AndAlso Decimal.TryParse(Me.txtAmount.Text, System.Globalization.NumberStyles.Currency, Nothing, Me.m_decNewPrice)) Then
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Else
            Me.txtAmount.BackColor = Color.Red
            Beep()
        End If
    End Sub

    Private Sub dgvMarkdowns_SelectionChanged(sender As Object, e As EventArgs) Handles dgvMarkdowns.SelectionChanged
        Dim meData As MarkdownEntry = Nothing
        ' Uses full-row selection when present and otherwise falls back to the row owning the
        ' first selected cell, so either selection mode yields an entry.
        If (Me.dgvMarkdowns.SelectedRows.Count > 0) Then
            meData = DirectCast(Me.dgvMarkdowns.SelectedRows(0).DataBoundItem, MarkdownEntry)
        ElseIf (Me.dgvMarkdowns.SelectedCells.Count > 0) Then
            meData = DirectCast(Me.dgvMarkdowns.SelectedCells(0).OwningRow.DataBoundItem, MarkdownEntry)
        End If

        If (meData IsNot Nothing) Then
            If (TypeOf meData Is MarkdownEntryCustom) Then
                Me.txtAmount.Enabled = True
                Me.kpKeypad.Enabled = True

                Me.txtAmount.Focus()
                Me.txtAmount.SelectAll()
            Else
                Dim decMarkdown As Decimal

                Dim meDB As MarkdownEntryDatabase = DirectCast(meData, MarkdownEntryDatabase)
                ' For the Amount type, the stored value is subtracted as is: 20.00 minus 5 gives
                ' 15.00. For a percentage, 15 becomes 20.00 × 0.15 = 3.00, giving 17.00.
                If (meDB.Row.POSMarkdownType = ePosMarkdownType.Amount) Then
                    decMarkdown = meDB.Row.POSMarkdownAmount
                Else
                    decMarkdown = Me.m_decOriginalPrice * (meDB.Row.POSMarkdownAmount / 100D)
                End If

                Me.m_decNewPrice = Me.m_decOriginalPrice - decMarkdown
                ' Accept re-parses this formatted text, so the returned NewPrice is the
                ' two-decimal rounded figure.
                Me.txtAmount.Text = Me.m_decNewPrice.ToString("N2")

                Me.txtAmount.Enabled = False
                Me.kpKeypad.Enabled = False
            End If
        End If
    End Sub

    Private Sub butAccept_Click(sender As Object, e As EventArgs) Handles butAccept.Click
        ' Same validation as the enter-chain handler, so both ways of confirming behave the same.
        If (Me.txtAmount.Text.Length > 0 AndAlso Decimal.TryParse(Me.txtAmount.Text, System.Globalization.NumberStyles.Currency, Nothing, Me.m_decNewPrice)) Then
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Else
            Me.txtAmount.BackColor = Color.Red
            Beep()
        End If
    End Sub

    Private Sub PopulateMarkdowns()
        Me.m_blMarkdowns.Add(New MarkdownEntryCustom)

        Using dbconn As New SqlClient.SqlConnection(g_strConnectionString)
            dbconn.Open()

            For Each pmMarkdown As DbPcsPosMarkdown In DbPcsPosMarkdown.LoadAllActive(dbconn, Nothing)
                Me.m_blMarkdowns.Add(New MarkdownEntryDatabase(pmMarkdown))
            Next

            dbconn.Close()
        End Using
    End Sub

    Private Class MarkdownEntry
        Public Property DisplayName As String
    End Class

    Private Class MarkdownEntryCustom
        Inherits MarkdownEntry

        Public Sub New()
            Me.DisplayName = "Custom"
        End Sub
    End Class

    Private Class MarkdownEntryDatabase
        Inherits MarkdownEntry

        <System.ComponentModel.Browsable(False)>
        Public ReadOnly Property Row As DbPcsPosMarkdown

        Public Sub New(ByVal pmMarkdown As DbPcsPosMarkdown)
            'Use the calculated markdown amount as the display name
            Dim strMarkdownAmount As String
            If (pmMarkdown.POSMarkdownType = ePosMarkdownType.Amount) Then
                strMarkdownAmount = pmMarkdown.POSMarkdownAmount.ToString("C2")
            Else
                ' The percentage is stored as a whole number, so 15 becomes 0.15 and displays as
                ' "15%".
                strMarkdownAmount = String.Format("{0:#0.##%}", pmMarkdown.POSMarkdownAmount / 100D)
            End If

            Me.DisplayName = pmMarkdown.POSMarkdownName & " (" & strMarkdownAmount & ")"
            Me._Row = pmMarkdown
        End Sub
    End Class
End Class
