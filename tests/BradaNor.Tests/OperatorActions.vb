''' <summary>
''' Plays the operator: presses a button on an open dialog once it is enabled, from a timer that
''' runs inside the dialog's modal loop.
''' </summary>
Friend Module OperatorActions
    Friend Sub Press(strForm As String, strButton As String)
        Dim tmr As New Timer With {.Interval = 20}
        AddHandler tmr.Tick, Sub()
                                 If PressNow(strForm, strButton) Then tmr.Stop() : tmr.Dispose()
                             End Sub
        tmr.Start()
    End Sub

    Friend Function PressNow(strForm As String, strButton As String) As Boolean
        For Each frm As Form In Application.OpenForms
            If frm.Name = strForm AndAlso frm.Visible Then
                Dim but As Control = frm.Controls.Find(strButton, True).FirstOrDefault()
                If but IsNot Nothing AndAlso but.Enabled Then
                    CType(but, Button).PerformClick()
                    Return True
                End If
            End If
        Next
        Return False
    End Function
End Module
