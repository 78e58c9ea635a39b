' Lets a user pick a product barcode from a searchable grid in a modal dialog.
' ProductCodePropertyEditor.EditValue seeds frmProductSelector.ProductBarcode with the current
' string value, shows the form, and returns the form's ProductBarcode only when the dialog result
' is OK. On load, the form fills dgvSale from products matching the two search boxes, then selects
' the row whose ItemBarcode equals ProductBarcode. Later selection changes write back into
' ProductBarcode and decide whether OK is enabled.
Imports System.Drawing.Design
Imports System.ComponentModel

Public Class frmProductSelector

#Region " Members "


#End Region

#Region " Properties "

    Public Property ProductBarcode As String

#End Region

    Private Sub frmProductSelector_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Using objTrace As New TraceObject()
            g_objDisplayManager.CheckFormBounds(Me)
            PopulateProducts()
            SelectProduct()
        End Using
    End Sub

    Private Sub PopulateProducts()

        Using objTrace = New TraceObject()

            Try
                Using con As New SqlClient.SqlConnection(g_strConnectionString)
                    con.Open()

                    dgvSale.Rows.Clear()
                    ' The grid is rebuilt from the database on each call, filtered by both search
                    ' boxes; an error is only logged, leaving the grid as far as it got.
                    For Each Product In DbPcsProduct.LoadAllSearch(txtSearchBarcode.Text, txtSearchDesc.Text, con, Nothing)
                        dgvSale.Rows.Add(Product.fldProductEANBarcode, Product.fldProductDescription)
                    Next

                    con.Close()
                End Using
            Catch ex As Exception
                objTrace.Exception(ex)
            End Try

        End Using

    End Sub

    Private Sub SelectProduct()

        Using objTrace = New TraceObject()

            ' Select the row of the current product barcode
            Dim i As Integer
            For i = 0 To dgvSale.Rows.Count - 1
                If CStr(dgvSale.Rows(i).Cells("ItemBarcode").Value) = Me.ProductBarcode Then
                    dgvSale.Rows(i).Selected = True
                Else
                    dgvSale.Rows(i).Selected = False
                End If
            Next i

            ' OK is enabled only if a row matched, so a barcode outside the filtered list leaves
            ' OK disabled.
            butOK.Enabled = dgvSale.SelectedRows.Count > 0

        End Using

    End Sub

    Private Sub dgvSale_SelectionChanged(sender As Object, e As EventArgs) Handles dgvSale.SelectionChanged
        Using objTrace = New TraceObject()
            If dgvSale.SelectedRows.Count > 0 Then
                ' The first selected row's barcode replaces ProductBarcode, which is the value
                ' EditValue returns on OK.
                Me.ProductBarcode = CType(dgvSale.SelectedRows(0).Cells("ItemBarcode").Value, String)
                butOK.Enabled = True
            Else
                butOK.Enabled = False
            End If
        End Using
    End Sub

    Private Sub butSearch_Click(sender As Object, e As EventArgs) Handles butSearch.Click
        Using objTrace = New TraceObject()
            ' Searching rebuilds the rows but does not call SelectProduct.
            PopulateProducts()
        End Using
    End Sub
End Class
Public Class ProductCodePropertyEditor
    Inherits UITypeEditor

    Public Overrides Function GetEditStyle(context As ITypeDescriptorContext) As UITypeEditorEditStyle
        ' Modal style makes the property grid offer a button that calls EditValue.
        Return UITypeEditorEditStyle.Modal
    End Function

    Public Overrides Function EditValue(context As ITypeDescriptorContext, provider As IServiceProvider, value As Object) As Object
        Using objTrace As New TraceObject

            Using frmSel As New frmProductSelector
                ' Get selected product barcode
                If value IsNot Nothing AndAlso TypeOf value Is String Then
                    frmSel.ProductBarcode = CType(value, String)
                End If
                If frmSel.ShowDialog() = DialogResult.OK Then
                    ' Return the newly selected product barcode
                    Return frmSel.ProductBarcode
                Else
                    ' On any result other than OK the incoming value is returned unchanged, so the
                    ' property keeps its old value.
                    Return value
                End If
            End Using

        End Using
    End Function
End Class
