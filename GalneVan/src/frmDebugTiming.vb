''' <summary>
''' Sums named durations into a list view and keeps a grand total in a label. AddTime can be called
''' from any thread: off the UI thread it queues the work with BeginInvoke and returns without
''' waiting. Repeated names add to one row, whose Tag holds the running TimeSpan. The reset button
''' clears the rows and sets the total back to zero.
''' </summary>
Public Class frmDebugTiming
    Public Sub AddTime(ByVal strName As String, ByVal tsTime As TimeSpan)
        If Me.InvokeRequired Then
            Me.BeginInvoke(New AddTimeInternalDelegate(AddressOf AddTimeInternal), _
                        strName, tsTime)
        Else
            AddTimeInternal(strName, tsTime)
        End If
    End Sub
    Private Sub AddTimeInternal(ByVal strName As String, ByVal tsTime As TimeSpan)
        m_tsTotal += tsTime
        Me.lblTotal.Text = "Total: " & m_tsTotal.ToString

        Dim newItem As ListViewItem
        For Each newItem In Me.lvTiming.Items
            If newItem.Text = strName Then
                ' Tag holds the running sum and the column text is redrawn from it. For example,
                ' 00:00:01 plus 00:00:02 shows 00:00:03.
                newItem.Tag = DirectCast(newItem.Tag, TimeSpan) + tsTime
                newItem.SubItems(1).Text = newItem.Tag.ToString
                Exit Sub
            End If
        Next
        newItem = New ListViewItem(New String() {strName, tsTime.ToString})
        newItem.Tag = tsTime
        lvTiming.Items.Add(newItem)
    End Sub
    Private Delegate Sub AddTimeInternalDelegate(ByVal strName As String, ByVal tsTime As TimeSpan)
    Private m_tsTotal As TimeSpan

    Private Sub butReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butReset.Click
        Me.lvTiming.Items.Clear()
        m_tsTotal = TimeSpan.Zero
        Me.lblTotal.Text = "Total: " & m_tsTotal.ToString
    End Sub
End Class
