''' <summary>
''' Shows this timeout form on a separate foreground thread that runs its own message loop, so the
''' form does not depend on the caller's thread. ShowPopup starts that thread only when none is
''' recorded, so repeated calls do nothing while it exists. HidePopup marshals Close onto the popup
''' thread through Invoke, then waits up to 100 ms and aborts the thread. It then clears the field
''' so the next ShowPopup starts a new one, and any exception in either step is swallowed. The exit
''' button kills the whole process.
''' </summary>
Public Class frmReceiptPrinterRM5800Timeout
    Private Shared ms_frmTimeout As frmReceiptPrinterRM5800Timeout
    Private Shared ms_tPopupThread As Threading.Thread
    Private Shared ms_tOwningThread As Threading.Thread

    Private Sub butExit_Click(sender As Object, e As EventArgs) Handles butExit.Click
        Process.GetCurrentProcess().Kill()
    End Sub

    Public Shared Sub ShowPopup(wwWindow As IWin32Window)
        If ms_tPopupThread Is Nothing Then
            ms_tOwningThread = Threading.Thread.CurrentThread
            ms_tPopupThread = New Threading.Thread(New Threading.ThreadStart(AddressOf PopupThreadProc))
            ms_tPopupThread.IsBackground = False
            ms_tPopupThread.Name = "Receipt printer timeout UI event loop"
            ms_tPopupThread.Start()
        End If
    End Sub

    Public Shared Sub HidePopup()
        If ms_tPopupThread IsNot Nothing Then
            ' Close if open
            Try
                ms_frmTimeout?.Invoke(Sub()
                                          ms_frmTimeout?.Close()
                                      End Sub)
            Catch
                ' Do nothing
            End Try

            ' Terminate the thread
            Try
                ms_tPopupThread.Join(100)
                ms_tPopupThread.Abort()
                ms_tPopupThread = Nothing
            Catch
                ' Do nothing
            End Try
        End If
    End Sub

    Private Shared Sub PopupThreadProc()
        Using frmForm As New frmReceiptPrinterRM5800Timeout
            ms_frmTimeout = frmForm
            Windows.Forms.Application.Run(frmForm)
        End Using
    End Sub

End Class
