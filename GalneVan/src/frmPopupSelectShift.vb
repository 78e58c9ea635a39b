' A popup form lets the user pick a sales shift for a chosen date and exposes the picked shift's
' ID through ShiftID. On load, the date picker is set to today and that date's shifts are bound to
' the grid. Changing the date, directly or through the previous and next buttons, clears the ID
' and reloads the grid. Selecting a grid row records its shift ID, and UpdateFormState enables OK
' only while something is selected.
Imports System.ComponentModel

Public Class frmPopupSelectShift
    ''' <summary>
    ''' Gets the shift ID that was selected
    ''' </summary>
    Private m_lngShiftID As Long = -1
    ''' <summary>
    ''' Stays -1 until a row is selected.
    ''' </summary>
    Public ReadOnly Property ShiftID As Long
        Get
            Return m_lngShiftID
        End Get
    End Property


    ''' <summary>
    ''' Initializes the form
    ''' </summary>
   Private Sub frmPopupSelectShift_Load(sender As Object, e As EventArgs) Handles Me.Load
      Call g_objDisplayManager.CheckFormBounds(Me)

      ' Suppresses the ValueChanged handler so setting the date here does not trigger a second
      ' shift load before the explicit one below.
      m_blnIgnoreEvents = True
      Me.dtpDate.Value = Today()
      m_blnIgnoreEvents = False

      Call PopulateShifts()
      Call UpdateFormState()
   End Sub


   Private Sub butPrev_Click(sender As Object, e As EventArgs) Handles butPrev.Click
      ' Setting Value raises ValueChanged, which resets the ID and reloads the grid.
      dtpDate.Value = dtpDate.Value.AddDays(-1)
   End Sub

   Private Sub butNext_Click(sender As Object, e As EventArgs) Handles butNext.Click
      dtpDate.Value = dtpDate.Value.AddDays(+1)
   End Sub

   Private Sub dtpDate_ValueChanged(sender As Object, e As EventArgs) Handles dtpDate.ValueChanged
      If Not m_blnIgnoreEvents Then
         ' Cleared before reloading so ShiftID never refers to a shift from the previously shown
         ' date.
         Me.m_lngShiftID = -1
         Call PopulateShifts()
         Call UpdateFormState()
      End If
   End Sub

   Private Sub dgvSales_RowStateChanged(sender As Object, e As DataGridViewRowStateChangedEventArgs) Handles dgvSales.RowStateChanged
      Using objTrace As New TraceObject()
         ' Only selection changes matter; when a row is deselected the ID keeps its last value but
         ' the OK button is still refreshed.
         If (e.StateChanged And DataGridViewElementStates.Selected) <> 0 Then
            If e.Row.Selected Then
               Me.m_lngShiftID = CType(e.Row.DataBoundItem, DbPcsSalesShift).fldSalesShiftID
            End If

            Call UpdateFormState()
         End If
      End Using
   End Sub


   ''' <summary>
   ''' Stores all shifts
   ''' </summary>
   Private m_blShifts As BindingList(Of DbPcsSalesShift)


   ''' <summary>
   ''' Populates the list of shifts
   ''' </summary>
   Private Sub PopulateShifts()
      Using objConnection As New SqlClient.SqlConnection(g_strConnectionString)
         objConnection.Open()

         Me.m_blShifts = New BindingList(Of DbPcsSalesShift)(DbPcsSalesShift.LoadByDateAndClosed(Me.dtpDate.Value, objConnection, Nothing))

         objConnection.Close()
      End Using

      ' Shows only the columns defined on the grid instead of one per DbPcsSalesShift property.
      dgvSales.AutoGenerateColumns = False
      dgvSales.DataSource = Me.m_blShifts
   End Sub


   Private m_blnIgnoreEvents As Boolean


   ''' <summary>
   ''' Updates the form's state depending on user interaction
   ''' </summary>
   Private Sub UpdateFormState()
      Using objTrace As New TraceObject()

         butOK.Enabled = (dgvSales.SelectedRows.Count > 0 Or dgvSales.SelectedCells.Count > 0)

      End Using
   End Sub

End Class
