''' <summary>
''' Lets the user edit a product's barcode, description, price including tax and two flags, then
''' save them. Setting Product copies its values into private properties whose setters also fill the
''' display boxes, while the two flags live only in their check boxes. Each button opens a popup
''' seeded with the current value and writes the result back only on OK. Save copies everything onto
''' the product, persists it and rebuilds the barcode list, so Product must be set before Save is
''' clicked.
''' </summary>
Public Class frmPopupEditProduct

    Private m_pProduct As Product

    Private m_strBarcode As String
    Private m_strDescription As String
    Private m_decPricePerUnitIncTax As Decimal

    ''' <summary>
    ''' Setting this is what fills the form; the getter returns the same object the form later edits
    ''' in place.
    ''' </summary>
    Public Property Product() As Product
        Get
            Return m_pProduct
        End Get
        Set(ByVal value As Product)
            m_pProduct = value

            txtPlu.Text = m_pProduct.ProductCode
            Me.Barcode = m_pProduct.Barcode
            Me.Description = m_pProduct.Description
            Me.PricePerUnitIncTax = CDec(m_pProduct.PricePerUnitIncTax.ToString("C"))
            Me.WeightBased = m_pProduct.WeightBased
            Me.IgnoreVariableMeasure = m_pProduct.IgnoreVariableMeasure

        End Set
    End Property

    Private Property Barcode() As String
        Get
            Return m_strBarcode
        End Get
        Set(ByVal value As String)
            ' A value equal to the stored one changes nothing, so the text box is only rewritten
            ' on a real change.
            If Not Object.Equals(m_strBarcode, value) Then
                m_strBarcode = value

                txtBarcode.Text = m_strBarcode
            End If
        End Set
    End Property

    Private Property Description() As String
        Get
            Return m_strDescription
        End Get
        Set(ByVal value As String)
            If Not Object.Equals(m_strDescription, value) Then
                m_strDescription = value

                txtDescription.Text = m_strDescription
            End If
        End Set
    End Property

    Private Property PricePerUnitIncTax() As Decimal
        Get
            Return m_decPricePerUnitIncTax
        End Get
        Set(ByVal value As Decimal)
            ' Object.Equals boxes both decimals and compares by value, so 1.50 and 1.5 count as
            ' equal and skip the update.
            If Not Object.Equals(m_decPricePerUnitIncTax, value) Then
                m_decPricePerUnitIncTax = value

                txtPrice.Text = value.ToString("C")
            End If
        End Set
    End Property

    ''' <summary>
    ''' No backing field: the check box is the state, so whatever the user toggles is what Save
    ''' reads.
    ''' </summary>
    Private Property WeightBased As Boolean
        Get
            Return cbWeightBased.Checked
        End Get
        Set(ByVal value As Boolean)
            cbWeightBased.Checked = value
        End Set
    End Property

    Private Property IgnoreVariableMeasure As Boolean
        Get
            Return cbIgnoreVariableMeasure.Checked
        End Get
        Set(ByVal value As Boolean)
            cbIgnoreVariableMeasure.Checked = value
        End Set
    End Property

    Private Sub frmPopupEditProduct_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        g_objDisplayManager.CheckFormBounds(Me)

    End Sub

    Private Sub butBarcode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butBarcode.Click

        Using frmPopup = New frmPopupEnterBarcode

            frmPopup.Value = Me.Barcode

            ' Any result other than OK, such as closing or cancelling, keeps the current barcode.
            If frmPopup.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                Me.Barcode = frmPopup.Value
            End If

        End Using

    End Sub

    Private Sub butDescription_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butDescription.Click

        Using frmPopup = New frmPopupTextEditor

            frmPopup.Value = Me.Description

            If frmPopup.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                Me.Description = frmPopup.Value
            End If

        End Using

    End Sub

    Private Sub butPrice_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butPrice.Click

        ' The popup gets a prompt and the current price as its starting amount.
        Using frmPopup = New frmPopupMoneyAmount("Enter new price", Me.PricePerUnitIncTax)

            If frmPopup.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                Me.PricePerUnitIncTax = frmPopup.Value
            End If

        End Using

    End Sub

    Private Sub butSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butSave.Click

        ' These assignments run before the Try, so if Save fails the product object still holds
        ' the edited values.
        m_pProduct.Barcode = Me.Barcode
        m_pProduct.Description = Me.Description
        m_pProduct.PricePerUnitIncTax = PricePerUnitIncTax
        m_pProduct.WeightBased = Me.WeightBased
        m_pProduct.IgnoreVariableMeasure = Me.IgnoreVariableMeasure

        Try

            m_pProduct.Save()
            ' Runs only after a successful Save, so the barcode list reflects the new barcode.
            Cache.RebuildBarcodeList()

            ' Setting DialogResult closes the modal form with OK; on failure the form stays open
            ' for another attempt.
            Me.DialogResult = Windows.Forms.DialogResult.OK

        Catch ex As Exception
            MessageBox.Show(Me, ("Failed to save product." & vbNewLine & vbNewLine) & ex.Message, "Edit Product", MessageBoxButtons.OK, MessageBoxIcon.Error)

            ' After a failed save the cache is cleared rather than rebuilt.
            Cache.ClearCache()

        End Try

    End Sub

End Class
