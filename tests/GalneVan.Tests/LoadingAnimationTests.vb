Imports System.Drawing
Imports System.Windows.Forms

''' <summary>The loading animation that the loyalty-app and Eber popups show while they wait.</summary>
Public Class LoadingAnimationTests
    ''' <summary>
    ''' Renders the control into a bitmap of its own size and returns it as PNG bytes, so two
    ''' renderings can be compared byte for byte: an unchanged picture gives equal arrays.
    ''' </summary>
    Private Shared Function Snapshot(ctl As Control) As Byte()
        Using bmp As New Bitmap(ctl.Width, ctl.Height)
            ctl.DrawToBitmap(bmp, New Rectangle(0, 0, ctl.Width, ctl.Height))
            Using ms As New IO.MemoryStream()
                bmp.Save(ms, Imaging.ImageFormat.Png)
                Return ms.ToArray()
            End Using
        End Using
    End Function

    <Fact>
    Public Sub AnimationMovesOnWhileShown()
        Using frm As New Form With {.ClientSize = New Size(120, 120)}
            Dim laTicker As New GalneVan.LoadingAnimation With {.Dock = DockStyle.Fill}
            frm.Controls.Add(laTicker)
            frm.Show()
            Application.DoEvents()
            Dim abytFirst As Byte() = Snapshot(laTicker)
            Dim swWait As Diagnostics.Stopwatch = Diagnostics.Stopwatch.StartNew()
            ' Waits three of the animation's intervals plus half a second, pumping messages all
            ' the while so the animation's ticks and repaints can run on this thread before the
            ' second snapshot is taken.
            Do While swWait.ElapsedMilliseconds < laTicker.Interval * 3 + 500
                Application.DoEvents()
                Threading.Thread.Sleep(10)
            Loop
            Assert.NotEqual(abytFirst, Snapshot(laTicker))
        End Using
    End Sub
End Class
