' Provides modal design-time editors for lists of product type or product category descriptions.
' Each UITypeEditor opens its dialog, hands it the current List(Of String), and returns the
' dialog's list after OK or the original value after any other result. On load each dialog reads
' every row from the database, binds the rows to a checked list box and ticks those whose
' description is in the list. OK rebuilds the list from the ticked rows. The type and category
' pairs work the same way over different tables.
Imports System.Windows.Forms.Design
Imports System.Drawing.Design

Public Class frmProductTypeFilterEditor
    Private m_lstFields As List(Of DbPcsProductType)

    Public Property TypeFilter As List(Of String) = New List(Of String)

    Private Sub frmProductTypeFilterEditor_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Using db As New SqlClient.SqlConnection(g_strConnectionString)
            db.Open()
            m_lstFields = DbPcsProductType.LoadAll(db, Nothing)
            db.Close()
        End Using

        clbTypes.DataSource = m_lstFields
        ' Check states are set after binding and by index, which relies on the list box showing
        ' rows in m_lstFields order.
        clbTypes.DisplayMember = "fldProductTypeDescription"

        For intCounter As Integer = 0 To m_lstFields.Count - 1
            ' Matching uses exact, case-sensitive string equality; a description shared by several
            ' rows ticks each of them.
            If TypeFilter.Contains(m_lstFields(intCounter).fldProductTypeDescription) Then
                clbTypes.SetItemChecked(intCounter, True)
            End If
        Next
    End Sub

    Private Sub butOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butOk.Click
        ' TypeFilter may be the very list the editor passed in, so this clears and refills the
        ' caller's list in place.
        TypeFilter.Clear()
        ' Only ticked rows survive, so ticking nothing leaves an empty list.
        For Each sctItem As DbPcsProductType In clbTypes.CheckedItems
            TypeFilter.Add(sctItem.fldProductTypeDescription)
        Next

        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub butCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub
End Class

Public Class frmProductCategoryFilterEditor
    Private m_lstFields As List(Of DbPcsProductCategory)

    Public Property TypeFilter As List(Of String) = New List(Of String)

    Private Sub frmProductCategoryFilterEditor_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Using db As New SqlClient.SqlConnection(g_strConnectionString)
            db.Open()
            m_lstFields = DbPcsProductCategory.LoadAll(db, Nothing)
            db.Close()
        End Using

        clbTypes.DataSource = m_lstFields
        clbTypes.DisplayMember = "fldProductCategoryDescription"

        For intCounter As Integer = 0 To m_lstFields.Count - 1
            If TypeFilter.Contains(m_lstFields(intCounter).fldProductCategoryDescription) Then
                clbTypes.SetItemChecked(intCounter, True)
            End If
        Next
    End Sub

    Private Sub butOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butOk.Click
        ' Same in-place rebuild as the type dialog's OK handler.
        TypeFilter.Clear()
        For Each sctItem As DbPcsProductCategory In clbTypes.CheckedItems
            TypeFilter.Add(sctItem.fldProductCategoryDescription)
        Next

        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub butCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub
End Class

Public Class ProductTypeFilterEditor
    Inherits UITypeEditor

    Public Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
        Return UITypeEditorEditStyle.Modal
    End Function

    Public Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object
        Using form As New frmProductTypeFilterEditor
            ' Any other value type, or Nothing, leaves the form's fresh empty list, so the dialog
            ' opens with nothing ticked.
            If Not value Is Nothing AndAlso TypeOf (value) Is List(Of String) Then form.TypeFilter = DirectCast(value, List(Of String))

            If form.ShowDialog <> DialogResult.OK Then
                ' Any result but OK returns the original value, which only OK would have changed.
                Return value
            Else
                Return form.TypeFilter
            End If
        End Using
    End Function
End Class

Public Class ProductCategoryFilterEditor
    Inherits UITypeEditor

    Public Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
        Return UITypeEditorEditStyle.Modal
    End Function

    Public Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object
        Using form As New frmProductCategoryFilterEditor
            ' Same hand-over as the type editor: a List(Of String) is shared with the form, and
            ' anything else starts empty.
            If Not value Is Nothing AndAlso TypeOf (value) Is List(Of String) Then form.TypeFilter = DirectCast(value, List(Of String))

            If form.ShowDialog <> DialogResult.OK Then
                Return value
            Else
                Return form.TypeFilter
            End If
        End Using
    End Function
End Class
