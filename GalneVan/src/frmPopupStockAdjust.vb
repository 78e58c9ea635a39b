Imports Valtatia.Barcoding
Imports Valtatia.HardwareInterface.Client
Imports Valtatia.Logging
Imports System.Data.SqlClient

''' <summary>
''' Stocktake dialog. Counts typed on the keypad or selected by scan are kept in the NewAmount
''' column of an in-memory table. Nothing reaches the database until Accept.
''' </summary>
Public Class frmPopupStockAdjust

    '== Members =================================================
    Private m_dtStocktake As DataTable
    ''' <summary>
    ''' The row whose amount txtCount currently shows. SaveAmount writes the textbox back into this
    ''' row, so it must be saved before this field is changed.
    ''' </summary>
    Private m_drSelectedRow As DataRow
    Private WithEvents m_srScan As ScanReceiver

    '== Construction ======================================================================================================
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub


    '== Private Subs ======================================================================================================

    Private Sub frmPopupStocktake_Load(sender As Object, e As EventArgs) Handles Me.Load

        'Ensure that the dialog fits within the screen boundaries.
        g_objDisplayManager.CheckFormBounds(Me)

        'Get and assign stocktake datatable
        m_dtStocktake = GetStocktakeTable()
        ' Only the three designer columns are shown. ProductCode, Barcode and the level columns
        ' stay hidden.
        dgvgSale.AutoGenerateColumns = False
        dgvgSale.DataSource = m_dtStocktake

        'Attach the updating textbox to the keyboard
        atmManager.EnrolledTextboxes.Add(txtCount)
        atmManager.ActiveTextbox = txtCount

        'Set up the scanner
        m_srScan = New ScanReceiver
        m_srScan.Enabled = True

    End Sub
    Private Sub frmPopupStocktake_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        'Dispose of the scanner receiver
        If m_srScan IsNot Nothing Then
            ' Stops scan events once the form closes. Clearing the field means a second close does
            ' not dispose the receiver twice.
            m_srScan.Dispose()
            m_srScan = Nothing
        End If

    End Sub
    Private Sub m_srScan_OnScanEvent(sender As Object, e As ScannerEventArgs) Handles m_srScan.OnScanEvent

        'The scan is handled on the GUI thread.
        If InvokeRequired Then
            ' Scanner events can arrive off the GUI thread. The grid and textbox must only be
            ' touched on the GUI thread, so the scan is queued there.
            BeginInvoke(Sub() HandleScan(e.ScannerData))
        Else
            HandleScan(e.ScannerData)
        End If

    End Sub
    Private Sub dgvgSale_SelectionChanged(sender As Object, e As EventArgs) Handles dgvgSale.SelectionChanged

        If dgvgSale.SelectedCells.Count > 0 AndAlso dgvgSale.SelectedCells(0).OwningRow IsNot Nothing AndAlso dgvgSale.SelectedCells(0).OwningRow.DataBoundItem IsNot Nothing Then

            RecordClicked(CType(dgvgSale.SelectedCells(0).OwningRow.DataBoundItem, DataRowView).Row)

        End If

        ' With FullRowSelect both branches usually hit the same row. The second call writes back
        ' the text just loaded, so the row's value is unchanged.
        If dgvgSale.SelectedRows.Count > 0 AndAlso dgvgSale.SelectedRows(0).DataBoundItem IsNot Nothing Then

            RecordClicked(CType(dgvgSale.SelectedRows(0).DataBoundItem, DataRowView).Row)

        End If

    End Sub
    Private Sub butCancel_Click(sender As Object, e As EventArgs) Handles butCancel.Click

        ' Closing without saving discards every NewAmount entered.
        Me.Close()

    End Sub
    Private Sub butAccept_Click(sender As Object, e As EventArgs) Handles butAccept.Click

        'Save current values and update the datatable
        RecordClicked(Nothing)
        ' If saving throws, the exception propagates and Close is skipped, leaving the dialog open
        ' with its edits.
        UpdateStockLevels(m_dtStocktake)

        'Hide Form on accept
        Me.Close()

    End Sub

    Private Sub kKeypad_InputEnter() Handles kKeypad.InputEnter

        'Save the current amount and reload the value.
        SaveAmount()
        ' The saved value stays visible but selected, so the next entry can replace it.
        txtCount.SelectAll()

    End Sub
    ''' <summary>
    ''' The order matters: save the old row before switching, or the typed count would land on the
    ''' new row.
    ''' </summary>
    Private Sub RecordClicked(drRow As DataRow)

        'First save the change to the current record
        SaveAmount()

        'Update the userinterface to reflect the newly selected record
        m_drSelectedRow = drRow
        LoadAmount()

    End Sub
    Private Sub SaveAmount()

        If m_drSelectedRow IsNot Nothing Then
            Dim dAmount As Decimal
            ' Empty or unparseable text, for example "abc", clears NewAmount. UpdateStockLevels
            ' skips rows with no amount, so that product keeps its database level.
            If Not String.IsNullOrEmpty(txtCount.Text) AndAlso Decimal.TryParse(txtCount.Text, dAmount) Then
                m_drSelectedRow("NewAmount") = dAmount
            Else
                m_drSelectedRow("NewAmount") = DBNull.Value
            End If
        End If

    End Sub
    Private Sub LoadAmount()

        If m_drSelectedRow IsNot Nothing Then

            If m_drSelectedRow.IsNull("NewAmount") Then
                txtCount.Text = String.Empty
            Else
                ' The implicit Decimal-to-String conversion uses the current culture, as
                ' Decimal.TryParse does in SaveAmount. This keeps the round trip consistent.
                txtCount.Text = m_drSelectedRow("NewAmount")
            End If

        End If

    End Sub
    Private Sub HandleScan(strBarcode As String)

        'Get the product first
        Dim drProduct As DataRow = GetProduct(strBarcode)

        'Scan quantity not supported, search for row
        If drProduct Is Nothing Then

            AppSound.EmitProductNotFound()

        Else

            're-enumerate through the rows and re-select
            Dim drgToSelect As DataGridViewRow = Nothing
            For Each dgrRow As DataGridViewRow In dgvgSale.Rows
                ' Matches on ProductCode, the first column, to find the grid row bound to the
                ' product found by the scan.
                If CType(dgrRow.DataBoundItem, DataRowView).Row.Item(0) = drProduct.Item(0) Then
                    drgToSelect = dgrRow
                    Exit For
                End If
            Next

            'If found, select
            If drgToSelect IsNot Nothing Then

                'Select it in the datagrid if found
                drgToSelect.Selected = True
                ' Setting Selected already raises SelectionChanged for this row. This explicit
                ' call ensures the row becomes current even if no event fired.
                RecordClicked(drProduct)

                'Make the beep sound indicating a successful item add
                AppSound.EmitItemAdded()

            Else
                'Make the item not found sound.
                AppSound.EmitProductNotFound()
            End If

        End If

    End Sub
    Private Function GetStocktakeTable() As DataTable

        'Create the stockstake table
        Dim dtStocktake As New DataTable

        'Create the columns
        dtStocktake.Columns.Add("ProductCode", GetType(String)).AllowDBNull = False
        dtStocktake.Columns.Add("Barcode", GetType(String)).AllowDBNull = False
        dtStocktake.Columns.Add("CustCode", GetType(String)).AllowDBNull = False
        dtStocktake.Columns.Add("CategoryID", GetType(Long)).AllowDBNull = False
        dtStocktake.Columns.Add("Category", GetType(String)).AllowDBNull = False
        dtStocktake.Columns.Add("Description", GetType(String)).AllowDBNull = False
        dtStocktake.Columns.Add("WeightBased", GetType(Boolean)).AllowDBNull = False
        dtStocktake.Columns.Add("CurrentQuantity", GetType(Decimal)).AllowDBNull = False
        dtStocktake.Columns.Add("CurrentWeight", GetType(Decimal)).AllowDBNull = False
        dtStocktake.Columns.Add("NewQuantity", GetType(Decimal)) 'in this case this is amount to adjust to
        dtStocktake.Columns.Add("NewWeight", GetType(Decimal))
        dtStocktake.Columns.Add("NewAmount", GetType(Decimal)) 'Will contain calculated new stocktake figure

        'Now we connect to the database and load the requires data.
        Using scConnection As New SqlConnection(g_strConnectionString)

            scConnection.Open()

            'First find the required categories.
            Dim dicCategories As Dictionary(Of Long, String) = GetProductCategoryDictionary(scConnection)

            'Only get the selected category
            Dim strSQL As String = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductCustCode], [fldProductDescription], [fldProductWeightBase], [fldProductLevel], [fldProductLevelWeight] FROM [Product] WHERE [fldProductActive] = 1 AND [fldProductCategoryID] = @CategoryID"

            'Create command and add parameter
            Using cmdCommand As New SqlCommand(strSQL, scConnection)
                ' One command is reused for every category. Only the parameter value changes, so
                ' rows arrive grouped by category in dictionary order.
                cmdCommand.Parameters.Add("@CategoryID", SqlDbType.BigInt)

                'Enumerate through the dictionary
                For Each kvpCategory As KeyValuePair(Of Long, String) In dicCategories
                    cmdCommand.Parameters("@CategoryID").Value = kvpCategory.Key

                    'Use a datareader for speed
                    Using drReader As SqlDataReader = cmdCommand.ExecuteReader
                        While drReader.Read
                            ' Values fill the columns by position. NewQuantity and NewWeight get
                            ' DBNull, and NewAmount is not supplied, so it starts as DBNull. A
                            ' NULL in any non-nullable column makes this Add throw and the dialog
                            ' fails to load.
                            dtStocktake.Rows.Add(drReader.Item("fldProductCode"), _
                                                 drReader.Item("fldProductEANBarcode"), _
                                                 drReader.Item("fldProductCustCode"), _
                                                 kvpCategory.Key, _
                                                 kvpCategory.Value, _
                                                 drReader.Item("fldProductDescription"), _
                                                 drReader.Item("fldProductWeightBase"), _
                                                 drReader.Item("fldProductLevel"), _
                                                 drReader.Item("fldProductLevelWeight"), _
                                                 DBNull.Value, _
                                                 DBNull.Value)
                        End While
                        drReader.Close()
                    End Using

                Next
            End Using

            'Close connection
            scConnection.Close()

        End Using

        Return dtStocktake

    End Function
    Private Function GetProductCategoryDictionary(scConnection As SqlConnection) As Dictionary(Of Long, String)

        'See if only certain categories are configured to be shown.
        Dim lstShowCategories As List(Of String) = Nothing
        Dim dicCategories As New Dictionary(Of Long, String)
        ' An empty display list means every active category is shown.
        If Config.CategoryDisplayList.Count > 0 Then

            'Make the list of categories lower case.
            lstShowCategories = New List(Of String)
            For Each strCategory As String In Config.CategoryDisplayList
                ' Both sides are lower-cased, so the configured names match categories
                ' case-insensitively.
                lstShowCategories.Add(strCategory.ToLower)
            Next

        End If

        'Load active categories from the database.
        For Each dbCategory As DbPcsProductCategory In DbPcsProductCategory.LoadAllActive(scConnection, Nothing)

            'Only add it if required
            If lstShowCategories Is Nothing OrElse lstShowCategories.Contains(dbCategory.fldProductCategoryDescription.ToLower) Then
                dicCategories.Add(dbCategory.fldProductCategoryID, dbCategory.fldProductCategoryDescription)
            End If

        Next

        Return dicCategories

    End Function
    ''' <summary>
    ''' Writes every row that has a NewAmount in one transaction. Either all products are updated or
    ''' none are.
    ''' </summary>
    Private Sub UpdateStockLevels(dtTable As DataTable)

        'Get the column to determine the product to update first
        Dim dcProduct As DataColumn = dtTable.Columns("ProductCode")
        Dim dcWeightBased As DataColumn = dtTable.Columns("WeightBased")
        Dim dcNewAmount As DataColumn = dtTable.Columns("NewAmount")

        'Open the connection
        Using scConnection As New SqlConnection(g_strConnectionString)
            scConnection.Open()

            'Start transaction
            Using sqlTransaction As SqlTransaction = scConnection.BeginTransaction

                Try

                    'Now we need to loop through each stocktake item to set the current amount.
                    Dim strSelectSQL As String = "SELECT [fldProductLevel], [fldProductLevelWeight] FROM [Product] WITH (ROWLOCK, UPDLOCK) WHERE [fldProductCode] = @ProductCode"
                    Using sqlSelectCmd As New SqlCommand(strSelectSQL, scConnection, sqlTransaction)
                        sqlSelectCmd.Parameters.Add("@ProductCode", SqlDbType.VarChar)

                        'Then update the row in the table.
                        Dim strUpdateSQL As String = "UPDATE [Product] SET [fldProductLevel] = @ProductLevel, [fldProductLevelWeight] = @ProductLevelWeight WHERE [fldProductCode] = @ProductCode"
                        Using sqlUpdateCmd As New SqlCommand(strUpdateSQL, scConnection, sqlTransaction)
                            sqlUpdateCmd.Parameters.Add("@ProductLevel", SqlDbType.Decimal)
                            sqlUpdateCmd.Parameters.Add("@ProductLevelWeight", SqlDbType.Decimal)
                            sqlUpdateCmd.Parameters.Add("@ProductCode", SqlDbType.VarChar)

                            'Get the current levels for this product
                            For Each drStocktake As DataRow In dtTable.Rows

                                'If the new amount was specified, we update it.
                                If Not drStocktake.IsNull(dcNewAmount) Then

                                    'First get the current level
                                    sqlSelectCmd.Parameters(0).Value = drStocktake(dcProduct)
                                    Dim bFound As Boolean = False
                                    Dim dCurrentLevel As Decimal
                                    Dim dCurrentWeight As Decimal
                                    Using drReader As SqlDataReader = sqlSelectCmd.ExecuteReader
                                        Try
                                            ' A product no longer in the database is skipped
                                            ' without error.
                                            If drReader.Read Then
                                                bFound = True
                                                dCurrentLevel = drReader(0)
                                                dCurrentWeight = drReader(1)
                                            End If
                                        Finally
                                            drReader.Close()
                                        End Try
                                    End Using

                                    'Do the update if a row was found.
                                    If bFound Then

                                        'So, in this case the NewAmount field is the level we adjust the stock to.
                                        If Not drStocktake.IsNull(dcNewAmount) Then

                                            'Set the specified amount.
                                            If CBool(drStocktake(dcWeightBased)) Then
                                                ' Only the figure matching the product type is
                                                ' replaced. For example, a weight-based product with
                                                ' NewAmount 2.5 gets fldProductLevelWeight = 2.5,
                                                ' and fldProductLevel keeps its current value.
                                                dCurrentWeight = drStocktake(dcNewAmount)
                                            Else
                                                dCurrentLevel = drStocktake(dcNewAmount)
                                            End If

                                        End If

                                        'Then update the row in the table.
                                        sqlUpdateCmd.Parameters(0).Value = dCurrentLevel
                                        sqlUpdateCmd.Parameters(1).Value = dCurrentWeight
                                        sqlUpdateCmd.Parameters(2).Value = drStocktake(dcProduct)
                                        sqlUpdateCmd.ExecuteNonQuery()

                                    End If

                                End If

                            Next

                        End Using
                    End Using

                    'Commit the changes
                    sqlTransaction.Commit()

                Catch ex As Exception
                    ' Any failure, including a NULL level that cannot convert to Decimal, undoes
                    ' every product already written, then rethrows.
                    sqlTransaction.Rollback()
                    Throw
                End Try

            End Using

            'Close the connection
            scConnection.Close()

        End Using

    End Sub
    ''' <summary>
    ''' Lookup order: product code, barcode, barcode with leading zeros removed, then customer code.
    ''' The first hit wins.
    ''' </summary>
    Private Function GetProduct(strCode As String) As DataRow

        Dim drProduct As DataRow

        'Check for product code, EAN barcode or customer code
        drProduct = GetProduct(strCode, m_dtStocktake.Columns("ProductCode"))
        If drProduct Is Nothing Then
            drProduct = GetProduct(strCode, m_dtStocktake.Columns("Barcode"))
        End If

        'Also search bar code with prepended zeros if applicable.
        Dim lScan As Long
        If drProduct Is Nothing AndAlso Long.TryParse(strCode, lScan) Then
            ' Long round-tripping drops leading zeros. For example, "00012345" is searched as
            ' "12345".
            drProduct = GetProduct(lScan.ToString, m_dtStocktake.Columns("Barcode"))
        End If

        'Also search the customer code.
        If drProduct Is Nothing Then
            drProduct = GetProduct(strCode, m_dtStocktake.Columns("CustCode"))
        End If

        Return drProduct

    End Function
    ''' <summary>
    ''' Linear scan that returns the first row whose column equals the code. Later duplicates are
    ''' never found.
    ''' </summary>
    Private Function GetProduct(strProductBarcode As String, dcColumn As DataColumn) As DataRow

        'Loop through the stocktake rows, searching for the first occurrence of the product.
        For Each drItem As DataRow In m_dtStocktake.Rows

            If Not drItem.IsNull(dcColumn) AndAlso drItem(dcColumn) = strProductBarcode Then

                'Found it
                Return drItem

            End If

        Next

        Return Nothing

    End Function

End Class
