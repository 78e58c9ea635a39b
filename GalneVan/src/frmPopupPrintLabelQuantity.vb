' Shows a modal popup for printing quantity labels for one product, where the user picks
' packaging, price, label count and packed-on and best-before dates. On load it reads the
' product's expiry rows from the database once and keeps them. It then filters them by the fresh
' checkbox into a list that backs the packaging combo. Choosing a packaging fills the best-before
' offset, and the offset and packed-on date together set the best-before date. Editing best-before
' instead works the offset back out, and m_blnIgnoreBbdChanges stops these handlers from setting
' each other off in a loop. Product must be set before the form loads, because loading and
' printing both read it.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports Valtatia.Logging

Public Class frmPopupPrintLabelQuantity
    Private m_pProduct As Product
    Private m_decPricePerUnitIncTax As Decimal
    Private m_intCount As Integer
    ''' <summary>
    ''' Every expiry row for the product, loaded once in Load; stays Nothing until then, so
    ''' PopulatePackaging does nothing before load.
    ''' </summary>
    Private m_lstExpiries As List(Of ProductExpiry)
    ''' <summary>
    ''' The rows of m_lstExpiries whose Fresh flag matches cbFresh, rebuilt on every
    ''' PopulatePackaging call.
    ''' </summary>
    Private m_blPackaging As BindingList(Of ProductExpiry)
    ''' <summary>
    ''' While True, the packed-on, offset and best-before handlers skip their own recalculation, so
    ''' a value set in code does not bounce back into another control.
    ''' </summary>
    Private m_blnIgnoreBbdChanges As Boolean

    ''' <summary>
    ''' The setter reads m_pProduct straight away, so it needs a non-Nothing product; it also resets
    ''' the price to the product's own price.
    ''' </summary>
    Public Property Product() As Product
        Get
            Return m_pProduct
        End Get
        Set(value As Product)
            m_pProduct = value
            txtProductPlu.Text = m_pProduct.ProductCode
            txtProduct.Text = m_pProduct.Description
            m_decPricePerUnitIncTax = m_pProduct.PricePerUnitIncTax
            txtPrice.Text = m_decPricePerUnitIncTax.ToString("C")
        End Set
    End Property

    Private Property PricePerUnitIncTax As Decimal
        Get
            Return m_decPricePerUnitIncTax
        End Get
        Set(value As Decimal)
            ' The label text is only rewritten when the price actually changes.
            If Not Object.Equals(m_decPricePerUnitIncTax, value) Then
                m_decPricePerUnitIncTax = value
                txtPrice.Text = value.ToString("C")
            End If
        End Set
    End Property

    Private ReadOnly Property PricePerUnitExTax As Decimal
        Get
            ' Only taxable products have tax taken off, by dividing by 1.1; for example 11.00
            ' becomes 10.00.
            If m_pProduct.Taxable Then
                Return CDec(m_decPricePerUnitIncTax / 1.1)
            Else
                Return m_decPricePerUnitIncTax
            End If
        End Get
    End Property

    Private Property Count As Integer
        Get
            Return m_intCount
        End Get
        Set(value As Integer)
            If Not Object.Equals(m_intCount, value) Then
                m_intCount = value
                ' The integer goes into the text box through VB's implicit conversion to string.
                txtCount.Text = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' The order matters here: expiries must load before the packaging list is built, and selecting
    ''' a packaging may already have moved best-before. Packed-on is then set to today with the
    ''' guard on, and best-before is worked out again from the current offset.
    ''' </summary>
    Private Sub frmPopupPrintLabel_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            g_objDisplayManager.CheckFormBounds(Me)

            LoadExpiries()
            PopulatePackaging()
            ValidateEntries()

            m_blnIgnoreBbdChanges = True
            dtpPackedOn.Value = Date.Now.Date
            UpdateBBD()
            m_blnIgnoreBbdChanges = False

            ' m_intCount starts at 0, so setting 1 counts as a change and fills txtCount.
            Count = 1
        Catch ex As Exception
            HandleRecoverableError(ex)
            Me.Close()
        End Try
    End Sub

    Private Sub butChangePrice_Click(sender As Object, e As EventArgs) Handles butChangePrice.Click
        Using frmPopupMoneyAmount As New frmPopupMoneyAmount("Enter new price", Me.PricePerUnitIncTax)
            If frmPopupMoneyAmount.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                Me.PricePerUnitIncTax = frmPopupMoneyAmount.Value
            End If
        End Using
    End Sub

    Private Sub butCount_Click(sender As Object, e As EventArgs) Handles butCount.Click
        Using frmPopupQuantityAmount As New frmPopupQuantityAmount("Enter number of labels", Me.Count)
            If frmPopupQuantityAmount.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                Count = frmPopupQuantityAmount.Value
            End If
        End Using
    End Sub

    Private Sub cbFresh_CheckedChanged(sender As Object, e As EventArgs) Handles cbFresh.CheckedChanged
        PopulatePackaging()
    End Sub

    Private Sub cmbPackage_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbPackage.SelectedIndexChanged
        ValidateEntries()

        m_blnIgnoreBbdChanges = True

        ' With no packaging selected, the ?. gives Nothing and the offset is cleared, so
        ' UpdateBBD's parse fails and best-before keeps its value. The guard is on so that
        ' TextChanged does not run UpdateBBD a second time.
        txtBbdOffset.Text = If(TryCast(Me.cmbPackage.SelectedItem, ProductExpiry)?.BestBeforeOffset, String.Empty)
        UpdateBBD()

        m_blnIgnoreBbdChanges = False
    End Sub

    Private Sub dtpPackedOn_ValueChanged(sender As Object, e As EventArgs) Handles dtpPackedOn.ValueChanged
        ' The guard also stops dtpBestBefore_ValueChanged from working the offset back out when
        ' UpdateBBD moves best-before.
        If Not m_blnIgnoreBbdChanges Then
            m_blnIgnoreBbdChanges = True

            UpdateBBD()

            m_blnIgnoreBbdChanges = False
        End If
    End Sub

    Private Sub butChangeBbdOffset_Click(sender As Object, e As EventArgs) Handles butChangeBbdOffset.Click
        Dim intOldBbdOffset As Integer
        ' If the text does not parse, TryParse leaves 0, so the prompt starts at 0.
        Integer.TryParse(txtBbdOffset.Text, intOldBbdOffset)

        Using frmPopupQuantityAmount As New frmPopupQuantityAmount("Enter Best Before offset", intOldBbdOffset)
            If frmPopupQuantityAmount.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                ' The guard is off here, so the TextChanged handler moves best-before to match the
                ' new offset.
                txtBbdOffset.Text = frmPopupQuantityAmount.Value
            End If
        End Using
    End Sub

    Private Sub txtBbdOffset_TextChanged(sender As Object, e As EventArgs) Handles txtBbdOffset.TextChanged
        If Not m_blnIgnoreBbdChanges Then
            m_blnIgnoreBbdChanges = True

            UpdateBBD()

            m_blnIgnoreBbdChanges = False
        End If
    End Sub

    Private Sub dtpBestBefore_ValueChanged(sender As Object, e As EventArgs) Handles dtpBestBefore.ValueChanged
        If Not m_blnIgnoreBbdChanges Then
            m_blnIgnoreBbdChanges = True

            ' A date the user picks becomes the new offset, and the guard keeps the offset change
            ' from moving best-before again.
            UpdateOffset()

            m_blnIgnoreBbdChanges = False
        End If
    End Sub

    Private Sub butPrint_Click(sender As Object, e As EventArgs) Handles butPrint.Click
        Try
            BusinessLogic.PrintLabelQuantity(m_pProduct, PricePerUnitExTax, PricePerUnitIncTax,
                                             dtpPackedOn.Value.Date, dtpBestBefore.Value.Date, Count)

            ' The OK result is set only after printing succeeds; on an error the form stays open
            ' so the user can try again.
            Me.DialogResult = Windows.Forms.DialogResult.OK
        Catch ex As Exception
            Log.LogError("Error trying to print quantity label", ex)
            MessageBox.Show(Me, String.Format("There was an error trying to print this label.{0}{1}{2}: {3}", vbCrLf, vbCrLf, ex.GetType().Name, ex.Message),
                            "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


    Private Sub LoadExpiries()
        Using scConnection As New SqlConnection(g_strConnectionString)
            scConnection.Open()
            m_lstExpiries = ProductExpiry.Load(scConnection, m_pProduct.ProductCode)
            scConnection.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Picks a packaging in this order: the previous selection if its code is still in the filtered
    ''' list, then the product's own package unless Config.LabelPrintDefaultUseIW is set, then code
    ''' IW. For example, if the list holds IW and TR and the product's package is TR, TR is chosen
    ''' when the setting is off and IW when it is on.
    ''' </summary>
    Private Sub PopulatePackaging()
        If m_lstExpiries IsNot Nothing Then
            Dim peDefault As ProductExpiry = Nothing
            ' The current item is captured before the data source is replaced, because rebinding
            ' changes the selection.
            If Me.cmbPackage.SelectedItem IsNot Nothing Then
                peDefault = CType(Me.cmbPackage.SelectedItem, ProductExpiry)
            End If

            m_blPackaging = New BindingList(Of ProductExpiry)(
                (From peExp As ProductExpiry In m_lstExpiries
                 Where peExp.Fresh = cbFresh.Checked
                 Select peExp).ToList())

            cmbPackage.DisplayMember = "PackagingDescription"
            cmbPackage.DataSource = m_blPackaging

            If peDefault IsNot Nothing AndAlso Not m_blPackaging.Any(Function(pe) pe.PackagingCode = peDefault.PackagingCode) Then
                peDefault = Nothing
            End If

            If peDefault Is Nothing AndAlso (Not Config.LabelPrintDefaultUseIW) AndAlso (m_pProduct IsNot Nothing AndAlso m_pProduct.Package IsNot Nothing) Then
                For Each peExpiry As ProductExpiry In m_blPackaging
                    If (peExpiry.PackagingCode = m_pProduct.Package) Then
                        peDefault = peExpiry
                        Exit For
                    End If
                Next
            End If

            'Default to IW if nothing remains selected
            If peDefault Is Nothing Then
                For Each peExpiry As ProductExpiry In m_blPackaging
                    If (peExpiry.PackagingCode = "IW") Then
                        peDefault = peExpiry
                        Exit For
                    End If
                Next
            End If

            'Select the matching packaging option
            If peDefault IsNot Nothing Then
                For Each peExpiry As ProductExpiry In m_blPackaging
                    If (peExpiry.PackagingCode = peDefault.PackagingCode) Then
                        ' Setting SelectedItem raises SelectedIndexChanged, which fills in the
                        ' offset and best-before for the new packaging.
                        Me.cmbPackage.SelectedItem = peExpiry
                        Exit For
                    End If
                Next
            End If

            ValidateEntries()
        End If
    End Sub

    Private Sub ValidateEntries()
        ' Printing needs a packaging, because the offset and labels depend on it.
        butPrint.Enabled = (cmbPackage.SelectedItem IsNot Nothing)
    End Sub

    Private Sub UpdateBBD()
        Dim intBestBeforeDayOffset As Integer
        If Int32.TryParse(txtBbdOffset.Text, intBestBeforeDayOffset) Then
            ' The offset is added to the packed-on date with its time dropped; for example, packed
            ' on the 3rd with offset 5 gives the 8th. Negative offsets parse as well.
            dtpBestBefore.Value = dtpPackedOn.Value.Date + TimeSpan.FromDays(intBestBeforeDayOffset)
        End If
    End Sub

    Private Sub UpdateOffset()
        ' Both dates are at midnight, so TotalDays is a whole number of days, which may be
        ' negative; for example, the 10th to the 17th gives "7".
        txtBbdOffset.Text = (dtpBestBefore.Value.Date - dtpPackedOn.Value.Date).TotalDays
    End Sub

    ''' <summary>
    ''' One packaging option for a product, with its fresh flag and best-before offset in days.
    ''' </summary>
    Private Class ProductExpiry
        Public Property Fresh As Boolean
        Public Property PackagingCode As String
        Public Property PackagingDescription As String
        Public Property BestBeforeOffset As Integer

        ''' <summary>
        ''' Columns are read by position, so their order must match the SELECT in Load.
        ''' </summary>
        Private Sub New(drReader As SqlDataReader)
            Fresh = drReader(0)
            PackagingCode = drReader(1)
            PackagingDescription = drReader(2)
            BestBeforeOffset = drReader(3)
        End Sub

        Public Shared Function Load(scConnection As SqlConnection, strProductCode As String) As List(Of ProductExpiry)
            Dim lst As New List(Of ProductExpiry)
            ' The LEFT JOIN keeps expiry rows that have no Package entry, and ISNULL then shows
            ' the package code as the description.
            Dim strSQL As String = "SELECT pe.[fldProductFresh], pe.[fldPackageCode], ISNULL(p.[fldPackageDescription], pe.[fldPackageCode]), pe.[fldProductBestBeforeOffset]" & vbCrLf _
                & "FROM [ProductExpiry] pe" & vbCrLf _
                & "LEFT JOIN [Package] p ON p.[fldPackageCode] = pe.[fldPackageCode]" & vbCrLf _
                & "WHERE pe.[fldProductCode] = @ProductCode"
            Using scmmCommand As New SqlCommand(strSQL, scConnection)
                scmmCommand.Parameters.Add("@ProductCode", SqlDbType.VarChar).Value = strProductCode
                Using drReader As SqlDataReader = scmmCommand.ExecuteReader()
                    Try
                        While drReader.Read()
                            lst.Add(New ProductExpiry(drReader))
                        End While
                    Finally
                        drReader.Close()
                    End Try
                End Using
            End Using
            Return lst
        End Function
    End Class
End Class
