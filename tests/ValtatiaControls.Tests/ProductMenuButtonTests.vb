''' <summary>
''' Drives GalneVan.ProductMenuButton directly. UpdateProperties followed by a rendered bitmap
''' checks what the button draws. TestButton calls the protected mouse and drag handlers itself, so
''' drag start and drop are tested without a real mouse. Each drop wraps the button's private nested
''' DropData type, found by reflection, so that it carries the source button as well as the data.
''' </summary>
Public Class ProductMenuButtonTests

    ''' <summary>
    ''' Reaches the mouse and drag handlers that the window system would call.
    ''' </summary>
    Private Class TestButton : Inherits GalneVan.ProductMenuButton
        Public Sub Mouse(strWhat As String, x As Integer, y As Integer)
            ' The args are the left button, one click and no wheel; tests call down, move and up
            ' in the order a real press produces them.
            Dim e As New MouseEventArgs(MouseButtons.Left, 1, x, y, 0)
            Select Case strWhat
                Case "down" : OnMouseDown(e)
                Case "move" : OnMouseMove(e)
                Case "up" : OnMouseUp(e)
            End Select
        End Sub

        ''' <summary>
        ''' Drops onto this button what a drag from pmbSource carries (its DropData).
        ''' </summary>
        Public Function DropFrom(pmbSource As GalneVan.ProductMenuButton, objData As Object) As DragEventArgs
            ' The nested type is non-public, so it is looked up by name with
            ' BindingFlags.NonPublic; renaming it breaks this helper.
            Dim tDropData As Type = GetType(GalneVan.ProductMenuButton).GetNestedType("DropData", Reflection.BindingFlags.NonPublic)
            Dim doData As New DataObject(Activator.CreateInstance(tDropData, pmbSource, objData))
            ' Move is the allowed effect and None the starting one; the test reads back whatever
            ' Effect the two handlers leave.
            Dim e As New DragEventArgs(doData, 0, 0, 0, DragDropEffects.Move, DragDropEffects.None)
            OnDragOver(e)
            OnDragDrop(e)
            Return e
        End Function
    End Class

    <Fact>
    Public Sub UpdatePropertiesShowsTheProduct()
        Using pmb As New GalneVan.ProductMenuButton() With {.Size = New Size(64, 64)}
            Using bmpProduct As New Bitmap(8, 8)
                Using g As Graphics = Graphics.FromImage(bmpProduct)
                    g.Clear(Color.Lime)
                End Using
                ' The 10-argument form that GalneVan's product menu calls, which keeps the size.
                pmb.UpdateProperties(bmpProduct, True, "Flat White", Color.Red, New Font(FontFamily.GenericSansSerif, 14),
                                     ContentAlignment.BottomCenter, Color.Black, Color.White, 1.5D, Color.White)
                Assert.Equal("Flat White", pmb.Text)
                Assert.Equal(New Size(64, 64), pmb.Size)
                Dim bmp As Bitmap = Render(pmb)
                ' The pixel at (32,10) comes from the lime image, and the one at (0,32) from the
                ' Color.Red argument.
                Assert.Equal(Color.Lime.ToArgb(), bmp.GetPixel(32, 10).ToArgb())
                Assert.Equal(Color.Red.ToArgb(), bmp.GetPixel(0, 32).ToArgb())

                ' An empty slot is hidden and draws nothing.
                pmb.UpdateProperties(Nothing, False, "", Color.Black, pmb.Font, ContentAlignment.MiddleCenter, Color.Black, Color.White, 1.5D, Color.White)
                Assert.False(pmb.Visible)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub DragStartsPastTheThresholdAndDropsReachOtherButtons()
        Using pmbSource As New TestButton() With {.EnableDrag = True}, pmbTarget As New TestButton() With {.EnableDrag = True}
            Dim intStarts As Integer
            AddHandler pmbSource.DragStart, Sub(s, e)
                                                intStarts += 1
                                                ' Cancelling keeps a real drag-and-drop loop from
                                                ' starting, so the test sees only the count.
                                                e.Cancel = True
                                            End Sub
            pmbSource.Mouse("down", 10, 10)
            ' Moving 5 dots on each axis from the press stays under the start threshold.
            pmbSource.Mouse("move", 15, 15)
            Assert.Equal(0, intStarts)
            ' Moving 6 dots along x passes the threshold.
            pmbSource.Mouse("move", 16, 10)
            Assert.Equal(1, intStarts)
            ' One press starts one drag at most.
            pmbSource.Mouse("move", 30, 30)
            Assert.Equal(1, intStarts)
            pmbSource.Mouse("up", 30, 30)

            Dim lstDropped As New List(Of Object)
            AddHandler pmbTarget.DataDropped, Sub(s, e) lstDropped.Add(e.Data)
            Assert.Equal(DragDropEffects.Move, pmbTarget.DropFrom(pmbSource, "PLU 42").Effect)
            ' A drop from the button onto itself is refused with None and raises no DataDropped,
            ' so only "PLU 42" is recorded.
            Assert.Equal(DragDropEffects.None, pmbTarget.DropFrom(pmbTarget, "PLU 7").Effect)
            Assert.Equal({"PLU 42"}, lstDropped)
        End Using
    End Sub
End Class
