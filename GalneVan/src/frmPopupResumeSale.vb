' Shows the held (parked) sales in a grid and lets the user choose one to resume, either by
' selecting a row and pressing OK or by scanning a barcode that holds the sale ID. On load the
' form reads held sales and operators over one connection into m_lstRecords, binds that list to
' the grid, then starts the scanner. The chosen ID is exposed through SaleID once DialogResult is
' set to OK.
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Linq

Partial Public Class frmPopupResumeSale
    ''' <summary>
    ''' One grid row per held sale; the grid binds to these read-only properties.
    ''' </summary>
    Private Class DisplayData
        Public ReadOnly Property SaleID As Long
        Public ReadOnly Property Comment As String
        Public ReadOnly Property TerminalName As String
        Public ReadOnly Property OperatorCode As String
        Public ReadOnly Property SaleTotal As Decimal

        Private Sub New(sSale As DbPcsSale, oOperator As DbPcsOperator)
            Me.SaleID = sSale.fldSaleID
            Me.Comment = If(sSale.fldSaleHoldComment, String.Empty)
            Me.TerminalName = If(sSale.fldSaleComputerName, String.Empty)
            Me.SaleTotal = sSale.fldSaleGrandTotalEx.Value

            If oOperator IsNot Nothing Then
                Me.OperatorCode = oOperator.fldOperatorCode & " - " & oOperator.fldOperatorName
            Else
                ' Used when the sale has no operator code or no operator with that code exists.
                Me.OperatorCode = "???"
            End If
        End Sub
        Public Shared Function Load(scConnection As SqlConnection) As List(Of DisplayData)
            Dim lstReturn As New List(Of DisplayData)
            ' Indexing a Lookup with an absent code yields an empty sequence, so FirstOrDefault
            ' gives Nothing; if two operators share a code, the first one is used.
            Dim lolOperators As Lookup(Of Short, DbPcsOperator) = DbPcsOperator.LoadAll(scConnection, Nothing).ToLookup(Function(o) o.fldOperatorCode)

            For Each sSale In DbPcsSale.LoadAllHeldSales(scConnection, Nothing)
                lstReturn.Add(New DisplayData(sSale, If(sSale.fldOperatorCode.HasValue, lolOperators(sSale.fldOperatorCode.Value).FirstOrDefault, Nothing)))
            Next

            Return lstReturn
        End Function
    End Class

    ''' <summary>
    ''' Stays -1 when the dialog closes without a sale being chosen.
    ''' </summary>
    Dim m_lngSaleID As Long = -1

    Public ReadOnly Property SaleID As Long
        Get
            Return m_lngSaleID
        End Get
    End Property
    Private m_lstRecords As List(Of DisplayData)
    Private WithEvents m_srScan As ScanReceiver

    Private Sub frmPopupResumeSale_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
        g_objDisplayManager.CheckFormBounds(Me)

        PopulateSales()

        ' Without held sales there is nothing to resume, so OK stays disabled.
        Me.butOK.Enabled = dgvSales.Rows.Count > 0

        ' Scanning starts only after m_lstRecords is filled, because the scan handler searches
        ' that list.
        m_srScan = New ScanReceiver()
        m_srScan.Enabled = True
    End Sub
    Private Sub frmPopupResumeSale_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        If m_srScan IsNot Nothing Then
            m_srScan.Dispose()
            m_srScan = Nothing
        End If
    End Sub

    Private Sub m_srScan_OnScanEvent(sender As Object, e As modPosEventArgs.ScannerEventArgs) Handles m_srScan.OnScanEvent

        Dim i As Integer
        Dim strBarcode As String

        strBarcode = e.ScannerData

        ' A scan such as "1042" picks sale 1042. Scans that are not numeric or match no listed
        ' sale are ignored, and the dialog stays open.
        If Integer.TryParse(strBarcode, i) Then
            For Each rData In m_lstRecords
                If rData.SaleID = i Then
                    Me.m_lngSaleID = rData.SaleID
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                    Exit Sub
                End If
            Next
        End If

    End Sub

    Private Sub PopulateSales()
        Using cnnConn As New SqlConnection(g_strConnectionString)
            cnnConn.Open()
            m_lstRecords = DisplayData.Load(cnnConn)
            cnnConn.Close()
        End Using

        dgvSales.DataSource = m_lstRecords
    End Sub

    Private Sub butOK_Click(sender As System.Object, e As System.EventArgs) Handles butOK.Click
        If dgvSales.SelectedRows.Count > 0 Then
            ' The grid is bound to m_lstRecords, so each row's DataBoundItem is a DisplayData.
            Me.m_lngSaleID = DirectCast(dgvSales.SelectedRows(0).DataBoundItem, DisplayData).SaleID
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If
    End Sub


End Class
