' Shows a popup grid of buttons, one per configured hot cashier who is also an active operator, so
' the user can switch to that operator and resume their open sale. Populate builds m_lstOperators
' and the buttons once on load. PosSync status updates then refresh both in place, matched by
' EntryID. A button click or an operator barcode scan both lead, after an optional password
' prompt, to DoLogin. DoLogin reserves the operator and any sale through PosSync, then closes with
' OK and leaves OperatorCode and SaleID for the caller; SaleID is -1 when there is no sale to
' resume.
Imports System.ComponentModel
Imports Valtatia

Public Class frmPopupHotCashier

    ''' <summary>
    ''' Pixel size of one button cell and the gap on each side; used only to size the form in the
    ''' constructor.
    ''' </summary>
    Private Const BUTTON_WIDTH As Integer = 128
    Private Const BUTTON_HEIGHT As Integer = 128
    Private Const BUTTON_MARGIN As Integer = 3

#Region "Properties"

    ''' <summary>
    ''' Created in Load after Populate; its OperatorsUpdated event drives RefreshSales until it is
    ''' disposed on closing.
    ''' </summary>
    Private WithEvents m_psSync As PosSync
    ''' <summary>
    ''' One entry per button, in the same order as the buttons in flpOperators.
    ''' </summary>
    Private WithEvents m_lstOperators As New List(Of HotCashierEntry)

    ''' <summary>
    ''' Only created when barcode login is configured; otherwise it stays Nothing and no scan events
    ''' arrive.
    ''' </summary>
    Private WithEvents m_srScan As ScanReceiver

    ''' <summary>
    ''' Per-button state; the nullable members stay Nothing when PosSync reports no status for the
    ''' operator.
    ''' </summary>
    Private Class HotCashierEntry

        ''' <summary>
        ''' Sequence number starting at 1, assigned in sort order by Populate; it is the only link
        ''' between an entry and its button.
        ''' </summary>
        Public Property EntryID As Integer
        Public Property SaleID As Long?
        Public Property Cashier As String
        Public Property OperatorCode As Integer
        Public Property Terminal As String
        Public Property SaleTotal As Decimal?
        Public Property InTender As Boolean?
        Public Property OperatorBarcode As String

    End Class

    ''' <summary>
    ''' Result for the caller: the sale that was loaded, or -1 when the operator has no sale to
    ''' resume.
    ''' </summary>
    Public Property SaleID As Integer

    ''' <summary>
    ''' Result for the caller, set by DoLogin once PosSync has granted the operator.
    ''' </summary>
    Public Property OperatorCode As Integer

#End Region

    Public Sub New()

        InitializeComponent()

        'Size the form to the number of buttons
        Dim intWidth = (Config.HotCashierNumButtonsHorizontal * (BUTTON_WIDTH + (2 * BUTTON_MARGIN)))
        ' Each cell is 128 + 2 * 3 = 134 pixels, so 4 columns give a width of 536 and 3 rows a
        ' height of 402. The height also includes the panel's top offset.
        Dim intHeight = (Config.HotCashierNumButtonsVertical * (BUTTON_HEIGHT + (2 * BUTTON_MARGIN))) + flpOperators.Top

        Dim intScrollbarWidth As Integer = SystemInformation.VerticalScrollBarWidth

        ' The scrollbar width is added so the configured number of columns still fits when the
        ' panel shows a vertical scrollbar.
        Me.ClientSize = New Size(intScrollbarWidth + intWidth, intHeight)

    End Sub

#Region "Form Events"

    Private Sub frmPopupHotCashier_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        g_objDisplayManager.CheckFormBounds(Me)

        ' Failures from the scanner or Populate are swallowed, so the form can open with some or
        ' no buttons.
        Try
            If Config.AllowLoginWithOperatorBarcode Then
                m_srScan = New ScanReceiver() With {.Enabled = True}
            End If

            Populate()

        Catch

        End Try

        ' Created after Populate, so status updates are applied to a list that is already built.
        m_psSync = New PosSync

    End Sub

    Private Sub frmPopupHotCashier_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing

        If Not m_psSync Is Nothing Then
            m_psSync.Dispose()
            m_psSync = Nothing
        End If

        If m_srScan IsNot Nothing Then
            m_srScan.Dispose()
            m_srScan = Nothing
        End If

    End Sub

#End Region

#Region "m_psSync Events"

    ''' <summary>
    ''' The event can be raised off the UI thread. RefreshSales changes controls, so the call is
    ''' marshalled with BeginInvoke, and errors in both paths are ignored.
    ''' </summary>
    Private Sub m_psSync_OperatorsUpdated(sender As Object, e As EventArgs) Handles m_psSync.OperatorsUpdated

        If Me.InvokeRequired Then
            Me.BeginInvoke(
            Sub()
                Try

                    RefreshSales

                Catch

                End Try
            End Sub)

            Exit Sub

        End If

        Try

            RefreshSales

        Catch

        End Try


    End Sub

#End Region

    ''' <summary>
    ''' Finds the operator whose barcode equals the scanned data. Empty barcodes never match, an
    ''' unknown scan is ignored, and if barcodes repeat, the last match wins.
    ''' </summary>
    Private Sub m_srScan_OnScanEvent(ByVal sender As Object, ByVal e As modPosEventArgs.ScannerEventArgs) Handles m_srScan.OnScanEvent

        Dim entry As HotCashierEntry = Nothing

        For Each op In m_lstOperators
            If Not String.IsNullOrEmpty(op.OperatorBarcode) AndAlso Object.Equals(op.OperatorBarcode, e.ScannerData) Then
                entry = op
            End If
        Next

        If entry Is Nothing Then
            Exit Sub
        End If

        If Config.HotCashierRequirePassword Then
            Using frm As New frmPopupOperatorPassword
                frm.OperatorCode = entry.OperatorCode
                frm.OperatorName = entry.Cashier
                If frm.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                    DoLogin(entry)
                End If
            End Using
        Else
            DoLogin(entry)
        End If

    End Sub

#Region "Form Logic"

    ''' <summary>
    ''' Joins the hot cashier list to active operators through a lookup. A missing key gives an
    ''' empty sequence, so FirstOrDefault returns Nothing instead of throwing. It merges live
    ''' PosSync status and keeps a sale only if it still exists and is not complete. It clears the
    ''' list but not the buttons, so it is meant to run once.
    ''' </summary>
    Private Sub Populate()

        Dim lstCashiers As New List(Of DbPcsPosHotCashier)
        Dim dctOperatorStatuses As New Dictionary(Of Integer, Valtatia.PosSync.OperatorStatus)

        dctOperatorStatuses = PosSync.GetOperatorStatuses()

        Dim intEntryID As Integer = 0

        Using conn As New SqlClient.SqlConnection(g_strConnectionString)

            conn.Open()

            'get list of active operators
            Dim lstActiveOperators = DbPcsOperator.LoadAllActive(conn, Nothing)
            Dim lkpActiveOperators As ILookup(Of Short, DbPcsOperator) = lstActiveOperators.ToLookup(Function(o) o.fldOperatorCode)

            'get list of hot cashiers
            lstCashiers = DbPcsPosHotCashier.LoadAll(conn, Nothing)
            m_lstOperators.Clear()

            'Loop through list of hot cashiers
            For Each cashier In lstCashiers.OrderBy(Function(o) o.HotCashierSortOrder)

                'is listed cashier in active operator list?
                Dim op = lkpActiveOperators(cashier.OperatorCode).FirstOrDefault
                ' Hot cashiers with no active operator are skipped and use no EntryID, so the IDs
                ' stay contiguous.
                If Not op Is Nothing Then

                    intEntryID += 1

                    Dim obj As New HotCashierEntry

                    'You need to be able to sign in as such an operator (They are active in the operator table)
                    obj.EntryID = intEntryID
                    obj.OperatorCode = op.fldOperatorCode
                    obj.OperatorBarcode = op.OperatorBarcode
                    obj.Cashier = op.fldOperatorName

                    ' Without a status entry, Terminal, SaleID, SaleTotal and InTender remain
                    ' Nothing.
                    If dctOperatorStatuses.ContainsKey(cashier.OperatorCode) Then

                        Dim clsStatus As Valtatia.PosSync.OperatorStatus = dctOperatorStatuses.Item(cashier.OperatorCode)

                        obj.Terminal = clsStatus.Terminal

                        If clsStatus.SaleID.HasValue Then
                            'does current sale still exist? (and is it not completed?)
                            If DbPcsSale.QuerySaleExistsAndIsNotComplete(clsStatus.SaleID.Value, conn) Then
                                obj.SaleID = clsStatus.SaleID.Value
                            End If

                        End If

                        obj.SaleTotal = clsStatus.Total
                        ' When InTender has no value, this If yields False, not Nothing, because
                        ' Nothing converts to the Boolean default.
                        obj.InTender = If(clsStatus.InTender.HasValue, clsStatus.InTender.Value, Nothing)

                    End If

                    AddButton(obj)
                    m_lstOperators.Add(obj)
                End If

            Next

            conn.Close()

        End Using

    End Sub

    ''' <summary>
    ''' Overwrites each entry from the current PosSync status and clears entries that have none.
    ''' Unlike Populate, it does not check the database for the sale, so DoLogin checks again before
    ''' using it.
    ''' </summary>
    Private Sub RefreshSales()

        Dim dctOperatorStatuses As Dictionary(Of Integer, Valtatia.PosSync.OperatorStatus) = PosSync.GetOperatorStatuses()

        For Each cashier In m_lstOperators

            If dctOperatorStatuses.ContainsKey(cashier.OperatorCode) Then
                Dim clsStatus As Valtatia.PosSync.OperatorStatus = dctOperatorStatuses.Item(cashier.OperatorCode)

                cashier.Terminal = clsStatus.Terminal
                cashier.SaleID = clsStatus.SaleID
                cashier.SaleTotal = clsStatus.Total
                cashier.InTender = If(clsStatus.InTender.HasValue, clsStatus.InTender.Value, Nothing)

            Else
                cashier.Terminal = Nothing
                cashier.SaleID = Nothing
                cashier.SaleTotal = Nothing
                cashier.InTender = Nothing

            End If

            UpdateButton(cashier)

        Next

    End Sub

    ''' <summary>
    ''' A refused operator request or sale load shows a message and leaves the form open without a
    ''' DialogResult. Any path that sets DialogResult to OK closes the modal form.
    ''' </summary>
    Private Sub DoLogin(ByVal hceEntry As HotCashierEntry)

        'we are not allowed to sign in as a cashier, who is in a multiop sale
        If Not PosSync.RequestOperator(hceEntry.OperatorCode) Then
            MessageBox.Show(Me, "Sorry, this user is currently busy." & vbNewLine & vbNewLine & "This user cannot be selected right now.", "Load Failed", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        ' Set before the sale checks, so it keeps this value even if the sale load below is
        ' refused.
        OperatorCode = hceEntry.OperatorCode

        If hceEntry.SaleID.HasValue Then

            'is there a sale still there at all?
            Dim blnOpen As Boolean
            ' The status may be stale, so the sale is checked again before PosSync is asked to
            ' load it.
            Using conn As New SqlClient.SqlConnection(g_strConnectionString)
                conn.Open()
                blnOpen = DbPcsSale.QuerySaleExistsAndIsNotComplete(hceEntry.SaleID.Value, conn)
                conn.Close()
            End Using

            If Not blnOpen Then
                'no sale there. Let the calling form batch no sale of yourself
                SaleID = -1
                ' The sale is gone, so this counts as a login with no sale to resume.
                Me.DialogResult = Windows.Forms.DialogResult.OK
                Exit Sub
            End If

            'try to load the sale
            If PosSync.RequestSaleLoad(hceEntry.SaleID.Value) Then

                SaleID = hceEntry.SaleID.Value

                Me.DialogResult = Windows.Forms.DialogResult.OK
                Exit Sub

            Else

                ' PosSync refused the sale, although the operator request above was already
                ' granted.
                MessageBox.Show(Me, "Sorry, another terminal is tendering this sale." & vbNewLine & vbNewLine & "This sale cannot be opened here.", "Load Failed", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub

            End If

        End If

        ' The operator has no sale to resume, so the caller gets -1.
        SaleID = -1

        Me.DialogResult = Windows.Forms.DialogResult.OK

    End Sub

    ''' <summary>
    ''' Maps the clicked button back to its entry through EntryID and then follows the same password
    ''' and login flow as a scan.
    ''' </summary>
    Private Sub Cashier_Click(ByVal sender As Object, ByVal e As EventArgs)

        Dim btn As ucHotCashierButton = sender

        'find the entry matching this button
        Dim entry As HotCashierEntry = Nothing
        For Each hce In m_lstOperators
            If hce.EntryID = btn.EntryID Then
                entry = hce
            End If
        Next

        If entry Is Nothing Then
            Exit Sub
        End If

        If Config.HotCashierRequirePassword Then
            Using frm As New frmPopupOperatorPassword
                frm.OperatorCode = entry.OperatorCode
                frm.OperatorName = entry.Cashier
                If frm.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                    DoLogin(entry)
                End If
            End Using
        Else
            DoLogin(entry)
        End If

    End Sub

    Private Sub AddButton(ByVal hceEntry As HotCashierEntry)

        Dim btn As New ucHotCashierButton
        btn.EntryID = hceEntry.EntryID
        btn.OperatorName = hceEntry.Cashier
        btn.OperatorCode = hceEntry.OperatorCode

        btn.Terminal = hceEntry.Terminal
        btn.SaleTotal = hceEntry.SaleTotal
        ' Buttons show a missing InTender value as False.
        btn.InTender = If(hceEntry.InTender, False)

        AddHandler btn.Click, AddressOf Cashier_Click
        flpOperators.Controls.Add(btn)

    End Sub

    ''' <summary>
    ''' Searches every control in the panel for the button with this EntryID, skipping controls that
    ''' are not hot cashier buttons.
    ''' </summary>
    Private Sub UpdateButton(ByVal hceEntry As HotCashierEntry)

        For Each ctl As Control In flpOperators.Controls
            If TypeOf ctl Is ucHotCashierButton Then
                Dim btn As ucHotCashierButton = ctl
                If btn.EntryID = hceEntry.EntryID Then
                    btn.OperatorName = hceEntry.Cashier
                    btn.OperatorCode = hceEntry.OperatorCode
                    btn.Terminal = hceEntry.Terminal
                    btn.SaleTotal = hceEntry.SaleTotal
                    btn.InTender = If(hceEntry.InTender, False)
                End If
            End If
        Next

    End Sub

#End Region

End Class
