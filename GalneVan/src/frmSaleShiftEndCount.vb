' Runs the end-of-shift cash count. On load it tries to open the cash drawer. If no active cash
' payment exists, it ends the shift at zero and returns to the idle screen; otherwise it fills a
' grid with one Denomination per configured till denomination. The operator types or weighs a
' count for the selected row, and each confirmed entry stores the count, refreshes the running
' total and moves to the next row. After the last row and a Yes answer, the counts are written to
' PosTillCounts, the shift is ended with their summed value, and the idle screen is shown.
Imports System.ComponentModel
Imports System.Globalization
Imports System.Windows.Forms.DataGridViewContentAlignment
Imports System.Data.SqlClient

Public Class frmSaleShiftEndCount
    ''' <summary>
    ''' Grid data source; each item's Count is edited in place and later read by GetTotal and
    ''' RecordDenominations.
    ''' </summary>
    Private m_blDenominations As BindingList(Of Denomination)
    ''' <summary>
    ''' Assigned only in the grid's SelectionChanged handler; NextEntry and butWeigh_Click write
    ''' counts through it, so it must track the highlighted row.
    ''' </summary>
    Private m_dSelectedDenomination As Denomination

    Private Sub frmSaleShiftEnd_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Keeps the second layout row from being taller than the form's client area.
        If tlpContainer.RowStyles(1).Height > Me.ClientSize.Height Then
            tlpContainer.RowStyles(1).Height = Me.ClientSize.Height
        End If

        ' Open cash drawer
        Dim blnOpenCashDrawerSuccess As Boolean = False
        ' Repeats the drawer kick until it reports success or the user answers anything but Yes;
        ' the count goes ahead either way.
        While Not blnOpenCashDrawerSuccess
            blnOpenCashDrawerSuccess = PosHardware.KickCashDrawer()
            If Not blnOpenCashDrawerSuccess Then
                If MessageBox.Show(g_objDisplayManager.PrimaryForm, "Cash drawer failed to open. Try again?", "Cash Drawer Fail", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) <> DialogResult.Yes Then
                    Exit While
                End If
            End If
        End While

        ' Exit immediately if there's no active Cash payment in the shift.
        Dim blnExit As Boolean = False
        Using con As New SqlConnection(g_strConnectionString)
            con.Open()
            ' With no active payment named CASH there is nothing to count, so the shift is closed
            ' with 0 cash on hand and the grid is never built.
            Dim pay As DbPcsPayment = DbPcsPayment.LoadByNameCIActive("CASH", con, Nothing)
            If pay Is Nothing Then
                'No active cash payments, then end shift with $0
                BusinessLogic.EndShift(g_lngShiftID, 0, con, Me)
                blnExit = True
            End If
            con.Close()
        End Using

        ' The shift ID is passed to OnShiftEnd before it is reset to -1, so this order must stay;
        ' NextEntry ends a counted shift with the same sequence.
        If blnExit Then
            ApplicationMessager.OnShiftEnd(g_lngShiftID)
            g_lngShiftID = -1
            g_objDisplayManager.ShowPrimaryForm(New frmSaleTerminalIdle())
            Return
        End If

        ' Get denominations
        m_blDenominations = CreateDenominationsTable()
        ' Every count starts at 0, so the first total shown is zero.
        lblTotal.Text = String.Format("Total: {0:C2}", GetTotal(m_blDenominations))

        dgvDenominations.DataSource = m_blDenominations
        dgvDenominations.Columns("dgvcCount").HeaderCell.Style.Alignment = MiddleRight

        ' The expected amount is only displayed; nothing compares it with the counted total.
        If Config.ShowExpectedCountOnShiftEnd Then
            Dim decExpectedCashcount As Decimal = BusinessLogic.GetExpectedTillCashCount(g_lngShiftID)
            lblExpected.Visible = True
            lblExpected.Text = "Expected: " & decExpectedCashcount.ToString("C2")
        Else
            lblExpected.Visible = False
        End If

        ' Enrolls txtValue with atmManager, whose EnterChainEndReached event is what commits typed
        ' entries through NextEntry.
        atmManager.EnrolledTextboxes.AddRange(New TextBox() {txtValue})
        atmManager.ActiveTextbox = txtValue
    End Sub

    ''' <summary>
    ''' Copies the selected row's count into txtValue and selects the text so a typed number
    ''' replaces it. Weighing is enabled only for denominations with a coin weight, and the field is
    ''' cleared when no bound row is selected.
    ''' </summary>
    Private Sub dgvDenominations_SelectionChanged(sender As Object, e As EventArgs) Handles dgvDenominations.SelectionChanged
        If dgvDenominations.SelectedRows.Count > 0 Then
            m_dSelectedDenomination = TryCast(dgvDenominations.SelectedRows(0).DataBoundItem, Denomination)
            If m_dSelectedDenomination IsNot Nothing Then
                butWeigh.Enabled = m_dSelectedDenomination.CoinWeight.HasValue
                txtValue.Text = m_dSelectedDenomination.Count.ToString()
                txtValue.SelectAll()
            Else
                butWeigh.Enabled = False
                txtValue.Text = String.Empty
                txtValue.SelectAll()
            End If
        Else
            butWeigh.Enabled = False
            txtValue.Text = String.Empty
            txtValue.SelectAll()
        End If
    End Sub

    Private Sub butWeigh_Click(sender As Object, e As EventArgs) Handles butWeigh.Click
        ' Nothing to do if there is no row selected.
        If m_dSelectedDenomination Is Nothing Then Exit Sub

        If Not m_dSelectedDenomination.CoinWeight.HasValue Then
            Exit Sub
        End If

        ' The weighing popup is opened only for a selected denomination with a positive coin
        ' weight.
        If m_dSelectedDenomination.CoinWeight.Value <= 0 Then
            Exit Sub
        End If

        Using frm As New frmPopupCoinWeigh
            frm.Denomination = m_dSelectedDenomination.Name
            frm.CoinWeight = m_dSelectedDenomination.CoinWeight.Value
            frm.CoinValue = m_dSelectedDenomination.Value
            ' On OK the count is stored and also placed in txtValue, because NextEntry parses
            ' txtValue again, stores it and advances.
            If frm.ShowDialog(Me) = DialogResult.OK Then
                ' Set the count
                m_dSelectedDenomination.Count = frm.CoinCount
                txtValue.Text = frm.CoinCount
                NextEntry()
            End If
        End Using
    End Sub

    Private Sub atmManager_EnterChainEndReached(sender As Object, e As EventArgs) Handles atmManager.EnterChainEndReached
        NextEntry()
    End Sub

    ''' <summary>
    ''' Leaves without saving counts or ending the shift.
    ''' </summary>
    Private Sub butCancel_Click(sender As Object, e As EventArgs) Handles butCancel.Click
        Using New TraceObject
            g_objDisplayManager.ShowPrimaryForm(New frmSaleSalesScreen)
        End Using
    End Sub

#Region " Methods "

    ''' <summary>
    ''' Commits txtValue to the selected denomination, then advances or, on the last row, offers to
    ''' end the shift. Only whitespace around digits is allowed, so " 12 " parses but "-3", "1,000"
    ''' or an empty box fails and just beeps and refocuses the field.
    ''' </summary>
    Private Sub NextEntry()
        Dim newCount As Integer
        If dgvDenominations.SelectedRows.Count > 0 AndAlso Integer.TryParse(txtValue.Text, NumberStyles.AllowLeadingWhite Or NumberStyles.AllowTrailingWhite, Nothing, newCount) Then
            'record the selected row denomination count
            Dim dgvActiveRow As DataGridViewRow = dgvDenominations.SelectedRows(0)
            m_dSelectedDenomination.Count = newCount

            ' Update the Total label
            lblTotal.Text = String.Format("Total: {0:C2}", GetTotal(m_blDenominations))

            ' Go to next row
            If dgvActiveRow.Index < m_blDenominations.Count - 1 Then
                dgvActiveRow.Selected = False
                dgvDenominations.Rows(dgvActiveRow.Index + 1).Selected = True
            Else
                ' Only Yes ends the shift; No or Cancel go back to row 0 with all counts kept for
                ' rechecking.
                If MessageBox.Show(g_objDisplayManager.PrimaryForm,
                                    "Are you ready to end this shift?",
                                    "End Shift",
                                    MessageBoxButtons.YesNoCancel,
                                    MessageBoxIcon.Question) = DialogResult.Yes Then

                    ' Counts are saved before EndShift, and the cash on hand passed to it is
                    ' summed from the same list.
                    Dim decCashOnHand As Decimal = RecordDenominations(g_lngShiftID, m_blDenominations)

                    Using con As New SqlConnection(g_strConnectionString)
                        con.Open()
                        BusinessLogic.EndShift(g_lngShiftID, decCashOnHand, con, Me)
                        con.Close()
                    End Using

                    ApplicationMessager.OnShiftEnd(g_lngShiftID)
                    g_lngShiftID = -1
                    Dim frm As New frmSaleTerminalIdle
                    g_objDisplayManager.ShowPrimaryForm(frm)
                Else
                    dgvActiveRow.Selected = False
                    dgvDenominations.Rows(0).Selected = True
                End If
            End If
        Else
            Beep()
            txtValue.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Builds one Denomination per record in the order LoadAllSorted returns, which becomes the
    ''' grid's row order.
    ''' </summary>
    Private Function CreateDenominationsTable() As BindingList(Of Denomination)
        Dim dictDenominations As New BindingList(Of Denomination)

        Using con As New SqlConnection(g_strConnectionString)
            con.Open()

            For Each den As DbPcsPosTillCountDenomination In DbPcsPosTillCountDenomination.LoadAllSorted(con, Nothing)
                dictDenominations.Add(New Denomination(den))
            Next

            con.Close()
        End Using

        Return dictDenominations
    End Function

    ''' <summary>
    ''' Upserts one PosTillCounts row per denomination for the shift: it tries UPDATE first and
    ''' INSERTs only when no row matched, so recounting the same shift overwrites the earlier
    ''' counts. It returns the summed value; for example, 3 × 0.25 stores TotalValue 0.75 and adds
    ''' 0.75.
    ''' </summary>
    Private Function RecordDenominations(lngShiftID As Long, blDenominations As BindingList(Of Denomination)) As Decimal
        Dim strSql As String
        Dim decCashOnHand As Decimal
        Using con As New SqlConnection(g_strConnectionString)
            con.Open()

            strSql = "UPDATE [PosTillCounts] SET [Count] = @Count, [Value] = @Value, [TotalValue] = @Count * @Value " &
                     "WHERE [fldSalesShiftID] = @fldSalesShiftID AND [DenominationID] = @DenominationID;"
            Using cmdUpdate As New SqlCommand(strSql, con)
                ' The shift ID is fixed for both commands, while the per-denomination parameters
                ' are reassigned on each loop pass.
                cmdUpdate.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = lngShiftID
                cmdUpdate.Parameters.Add("@DenominationID", SqlDbType.Int)
                cmdUpdate.Parameters.Add("@Count", SqlDbType.Int)
                cmdUpdate.Parameters.Add("@Value", SqlDbType.Decimal)

                strSql = "INSERT INTO [PosTillCounts] ([fldSalesShiftID], [DenominationID], [Count], [Value], [TotalValue]) " &
                         "VALUES (@fldSalesShiftID, @DenominationID, @Count, @Value, @Count * @Value);"
                Using cmdInsert As New SqlCommand(strSql, con)
                    cmdInsert.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = lngShiftID
                    cmdInsert.Parameters.Add("@DenominationID", SqlDbType.Int)
                    cmdInsert.Parameters.Add("@Count", SqlDbType.Int)
                    cmdInsert.Parameters.Add("@Value", SqlDbType.Decimal)

                    For Each den As Denomination In blDenominations
                        cmdUpdate.Parameters("@DenominationID").Value = den.ID
                        cmdUpdate.Parameters("@Count").Value = den.Count
                        cmdUpdate.Parameters("@Value").Value = den.Value

                        If cmdUpdate.ExecuteNonQuery() = 0 Then
                            cmdInsert.Parameters("@DenominationID").Value = den.ID
                            cmdInsert.Parameters("@Count").Value = den.Count
                            cmdInsert.Parameters("@Value").Value = den.Value

                            cmdInsert.ExecuteNonQuery()
                        End If

                        ' Every denomination is added whether it was updated or inserted, so the
                        ' result equals GetTotal for the same list.
                        decCashOnHand += den.Count * den.Value
                    Next
                End Using
            End Using
            con.Close()
        End Using
        Return decCashOnHand
    End Function

    ''' <summary>
    ''' Sums Count × Value over the list; for example, 4 × 5.00 + 10 × 0.10 gives 21.00.
    ''' </summary>
    Private Function GetTotal(blDenominations As BindingList(Of Denomination)) As Decimal
        Dim decTotal As Decimal

        For Each den As Denomination In blDenominations
            decTotal += den.Count * den.Value
        Next

        Return decTotal
    End Function

#End Region

#Region " Denomination Class "

    ''' <summary>
    ''' Grid row for one denomination. Count is its only settable property, and it raises
    ''' PropertyChanged so the bound grid shows new counts.
    ''' </summary>
    Private Class Denomination
        Implements ComponentModel.INotifyPropertyChanged

        Public Sub New(ptcdDenom As DbPcsPosTillCountDenomination)
            ID = ptcdDenom.DenominationID
            Name = ptcdDenom.Name
            Value = ptcdDenom.Value
            CoinWeight = ptcdDenom.CoinWeight
        End Sub

        Public Event PropertyChanged As ComponentModel.PropertyChangedEventHandler Implements ComponentModel.INotifyPropertyChanged.PropertyChanged

        Public ReadOnly Property ID As Integer

        Public ReadOnly Property Name As String

        Public ReadOnly Property Value As Decimal

        ''' <summary>
        ''' When this is Nothing, the weigh button stays disabled for this denomination.
        ''' </summary>
        Public ReadOnly Property CoinWeight As Decimal?

        Private m_intCount As Integer
        Public Property Count As Integer
            Get
                Return m_intCount
            End Get
            Set(value As Integer)
                ' The event fires only on a real change, so storing the same count again, as
                ' happens after weighing, does not raise it a second time.
                If Not Object.Equals(m_intCount, value) Then
                    m_intCount = value
                    RaiseEvent PropertyChanged(Me, New ComponentModel.PropertyChangedEventArgs(NameOf(Count)))
                End If
            End Set
        End Property
    End Class

#End Region


End Class
