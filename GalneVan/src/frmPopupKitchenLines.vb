Imports System.ComponentModel

Public Class frmPopupKitchenLines

    ''' <summary>
    ''' Must be set before the form loads.
    ''' </summary>
    Public Property SaleLines As dsSaleEntry.dtSaleLinesDataTable
    Public ReadOnly Property SelectedLines As New List(Of dsSaleEntry.dtSaleLinesRow)


    ''' <summary>
    ''' Class used to display sale lines (without their child modifiers)
    ''' in the form.
    ''' </summary>
    Private Class Entry
        Implements INotifyPropertyChanged

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Private m_blnSelected As Boolean

        ''' <summary>
        ''' Field that determines if the sale should be added as
        ''' part of the kitchen message.
        ''' </summary>
        Public Property Selected As Boolean
            Get
                Return m_blnSelected
            End Get
            Set(value As Boolean)
                If Not Equals(m_blnSelected, value) Then
                    m_blnSelected = value
                    ' Entry implements INotifyPropertyChanged, so this event makes the BindingList
                    ' raise ListChanged. That refreshes the tick in the grid and re-runs
                    ' UpdateFormState; without it neither would update.
                    RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Selected"))
                End If
            End Set
        End Property

        Public ReadOnly Property Quantity As Integer
            Get
                Return Row.Quantity
            End Get
        End Property

        Public ReadOnly Property Description As String
            Get
                Return Row.Description
            End Get
        End Property

        Public ReadOnly Property State As String
            Get
                If Not Row.Printed Then
                    Return "Pending"
                End If

                Return "Sent"
            End Get
        End Property

        ''' <summary>
        ''' Hidden so the grid does not generate a column for the row.
        ''' </summary>
        <Browsable(False)>
        Public ReadOnly Property Row As dsSaleEntry.dtSaleLinesRow

        Public Sub New(drRow As dsSaleEntry.dtSaleLinesRow)
            Me.Row = drRow
            ' Unsent lines start ticked. This runs before the entry is added to the list, so no
            ' ListChanged is raised for it.
            Me.Selected = Not drRow.Printed
        End Sub

    End Class

    ''' <summary>
    ''' List containing all the lines that can be added to the kitchen
    ''' print out.
    ''' </summary>
    Private WithEvents m_blLines As New BindingList(Of Entry)

    Private Sub frmPopupKitchenLines_Load(sender As Object, e As EventArgs) Handles Me.Load
        modGlobals.g_objDisplayManager.CheckFormBounds(Me)

        ' Load data

        For Each sale As dsSaleEntry.dtSaleLinesRow In SaleLines
            ' Ignore modifiers
            If sale.IsParentIndexNull Then

                ' Add sale to the list of potential
                ' entries that could be added to the
                ' message
                m_blLines.Add(New Entry(sale))

            End If
        Next sale

        dgvLines.DataSource = m_blLines

        ' Run explicitly because an empty list raises no ListChanged. With no lines, Send stays
        ' disabled.
        UpdateFormState()
    End Sub

    Private Sub butSend_Click(sender As Object, e As EventArgs) Handles butSend.Click
        ' Rebuilt on each click so it holds only the lines ticked when Send is pressed, in list
        ' order.
        SelectedLines.Clear()

        ' Get the lines that were selected before
        ' sending
        For Each line As Entry In m_blLines
            If line.Selected Then
                SelectedLines.Add(line.Row)
            End If
        Next line

        DialogResult = DialogResult.OK
        Close()
    End Sub

    Private Sub m_blLines_ListChanged(sender As Object, e As ListChangedEventArgs) Handles m_blLines.ListChanged
        UpdateFormState()
    End Sub

    ''' <summary>
    ''' The grid is read-only, so ticks are toggled here by hand. BindingList does not sort, so the
    ''' grid row index matches the list index.
    ''' </summary>
    Private Sub dgvLines_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvLines.CellContentClick
        ' Ignore clicks on the column headers
        If e.RowIndex < 0 OrElse e.RowIndex >= m_blLines.Count Then
            Exit Sub
        End If

        Dim line = m_blLines(e.RowIndex)

        ' Toggle selection
        line.Selected = Not line.Selected
    End Sub

    Private Sub UpdateFormState()
        For Each line As Entry In m_blLines
            If line.Selected Then

                ' Enable send to enable sending
                butSend.Enabled = True
                Exit Sub

            End If
        Next line

        ' Disable send as there is nothing selected to enable 
        ' sending
        butSend.Enabled = False
    End Sub

End Class
