' Repeatedly exercises the receipt printer and cash drawer. The button starts a background worker
' with up to 100 completed sale IDs, and the worker loops kicking the drawer and printing a random
' sale's receipt until cancelled. Progress and errors are logged to the list box on the UI thread.
Option Strict On
Option Explicit On
Option Infer Off
Imports System.ComponentModel
Imports Valtatia.Logging
Imports GalneVan.PosHardware

Public Class frmPrintExercise

    Private Sub butStartStop_Click(sender As Object, e As EventArgs) Handles butStartStop.Click
        ' While running, a press only requests cancellation; the loop stops at its next check.
        If bwTest.IsBusy Then
            bwTest.CancelAsync()
            butStartStop.Text = "&Start"
        Else
            butStartStop.Text = "&Stop"
            ' Sales are loaded on the UI thread before the worker starts, so the worker only reads
            ' an ID list.
            bwTest.RunWorkerAsync(GetSales())
        End If
    End Sub

    Private Sub bwTest_DoWork(sender As Object, e As DoWorkEventArgs) Handles bwTest.DoWork
        Dim ids As List(Of Long) = DirectCast(e.Argument, List(Of Long))
        Dim rng As New Random()
        While Not bwTest.CancellationPending
            Dim idsIndex As Integer = rng.Next(ids.Count)
            ' Cancellation is checked between each hardware step so a stop takes effect quickly.
            If bwTest.CancellationPending Then Exit While
            KickCashDrawer()
            If bwTest.CancellationPending Then Exit While
            BusinessLogic.PrintReceipt(ids(idsIndex), Me, False, Nothing, Nothing)
            bwTest.ReportProgress(0, $"Printed receipt for SaleID {ids(idsIndex)}")
        End While
    End Sub

    Private Sub bwTest_ProgressChanged(sender As Object, e As ProgressChangedEventArgs) Handles bwTest.ProgressChanged
        lstLog.Items.Add(e.UserState)
        ' Selecting the last item scrolls the log to the newest entry.
        lstLog.SelectedIndex = lstLog.Items.Count - 1
    End Sub

    Private Sub bwTest_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles bwTest.RunWorkerCompleted
        ' An exception thrown inside DoWork arrives here and ends the loop.
        If e.Error IsNot Nothing Then
            lstLog.Items.Add($"ERROR: {e.Error.GetType().Name}: {e.Error.Message}")
            lstLog.SelectedIndex = lstLog.Items.Count - 1
        End If
        butStartStop.Text = "&Start"
    End Sub

    Private Function GetSales() As List(Of Long)
        Dim sales As List(Of DbPcsSale)
        Using connection As New SqlClient.SqlConnection(g_strConnectionString)
            connection.Open()
            sales = DbPcsSale.LoadAll(connection, Nothing)
            connection.Close()
        End Using
        ' A sale whose completion flag is null counts as incomplete and is dropped.
        sales.RemoveAll(Function(s As DbPcsSale) Not s.fldSaleComplete.GetValueOrDefault)
        ' The negated comparison sorts by descending SaleID, so IDs 1 to 250 keep 250 down to 151
        ' after Take(100).
        sales.Sort(Function(l As DbPcsSale, r As DbPcsSale) (-l.fldSaleID.CompareTo(r.fldSaleID)))
        Return (From s As DbPcsSale In sales Select s.fldSaleID).Take(100).ToList
    End Function

End Class
