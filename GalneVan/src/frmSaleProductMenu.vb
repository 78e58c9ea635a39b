' Presents a touch menu for choosing a product: it loads the product menu rows into a table and
' lays the rows for the open level and page onto a 6-column grid of 30 animated buttons.
' PopulateMenu is the one redraw path. Each navigation handler first updates m_intCurrentPage and
' the two stacks, then calls PopulateMenu with a point near the pressed control, so the buttons
' flip in order of their distance from it. Pressing an entry with children goes down a level.
' Pressing an entry with no children stores its product code in SelectedProduct and closes with
' OK, while Cancel clears it and closes with Cancel. m_stParents and m_stParentPages are always
' pushed, popped and cleared together, so Back returns to the page the user left.
Option Explicit On

Imports System.IO

Public Class frmSaleProductMenu

    Private Const ANIMATE_SPEED As Integer = 0
    ''' <summary>
    ''' Delay added for each 128 pixels of distance from the flip point, so a button centred 256
    ''' pixels away starts with a delay of 40.
    ''' </summary>
    Private Const ANIMATE_DELAY_PER_BUTTON_WIDTH As Integer = 20

    ''' <summary>
    ''' Buttons in grid order: index i sits in column i Mod 6 and row Int(i / 6), so abButton8
    ''' (index 7) is column 1, row 1. Both PopulateMenu and MenuButton_Click depend on this mapping.
    ''' </summary>
    Private m_aabButtons As AnimateButton()
    ''' <summary>
    ''' Page number within the open level; pages are numbered separately under each parent, so this
    ''' value only has meaning together with the top of m_stParents.
    ''' </summary>
    Private m_intCurrentPage As Integer
    Private m_dtProductsMenu As DataTable
    ''' <summary>
    ''' Guid of each entered parent, with the top as the level on screen; when empty, the root rows
    ''' (those with a null ProductMenuParentGuid) are shown.
    ''' </summary>
    Private m_stParents As New Stack(Of Guid)
    ''' <summary>
    ''' Page of the enclosing level at the time each parent was entered, kept in step with
    ''' m_stParents so Back can restore it.
    ''' </summary>
    Private m_stParentPages As New Stack(Of Integer)


    ''' <summary>
    ''' Product code of the chosen entry once the form has closed with OK; Nothing after Cancel.
    ''' </summary>
    Public ReadOnly Property SelectedProduct As String
        Get
            Return m_strSelectedProduct
        End Get
    End Property
    Private m_strSelectedProduct As String
    ''' <summary>
    ''' The button array must be built before PopulateMenu runs, because both the flip schedule and
    ''' the cell loop index into it; the menu opens at page 0 of the root level.
    ''' </summary>
    Private Sub frmSaleProductMenu_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Using New modPerformance.TraceObject
            'Form Controls.
            m_aabButtons = New AnimateButton() {abButton1, abButton2, abButton3, abButton4, abButton5, abButton6, abButton7, abButton8, abButton9, _
                                                abButton10, abButton11, abButton12, abButton13, abButton14, abButton15, abButton16, abButton17, abButton18, abButton19, abButton20, _
                                                abButton21, abButton22, abButton23, abButton24, abButton25, abButton26, abButton27, abButton28, abButton29, abButton30}

            'Set Data Table.
            m_dtProductsMenu = clsDbPosProductMenu.GetDataTable()

            'Populate the menu Animated from the centre.
            PopulateMenu(New Point(512, 384))
        End Using
    End Sub

    ''' <summary>
    ''' Sets the menu item.
    ''' </summary>
    Private Sub PopulateMenu(ByVal pEpicenter As Point)
        Using New modPerformance.TraceObject
            'Create the order of animation.
            Dim oDrProduct As DataRow
            Dim slXPos As Integer
            Dim slYPos As Integer
            ' Entry i is the start delay for button i, so the loop covers exactly one pass over
            ' the 30 buttons.
            Dim alAnimationSchedule As List(Of Integer) = CreateCircularFlipSchedule(pEpicenter)
            For i = 0 To alAnimationSchedule.Count - 1
                ' Grid cell for this button; for example, i = 13 gives column 1 and row Int(2.17)
                ' = 2.
                slXPos = i Mod 6
                slYPos = CInt(Int(i / 6))

                'This actually gets the item.
                Dim adtProductsMenu As EnumerableRowCollection(Of DataRow)
                ' Chooses between the child-level query for the top parent and the root query; in
                ' the child query, AndAlso keeps the Guid cast away from null parent cells.
                If m_stParents.Count > 0 Then
                    adtProductsMenu = From row In m_dtProductsMenu _
                                      Where (Not row.IsNull("ProductMenuParentGuid")) AndAlso CType(row("ProductMenuParentGuid"), Guid) = m_stParents.Peek _
                                            And row("ProductMenuPage") = m_intCurrentPage _
                                            And row("ProductMenuXPos") = slXPos _
                                            And row("ProductMenuYPos") = slYPos _
                                      Select row
                Else
                    adtProductsMenu = From row In m_dtProductsMenu _
                                      Where (row.IsNull("ProductMenuParentGuid")) _
                                            And row("ProductMenuPage") = m_intCurrentPage _
                                            And row("ProductMenuXPos") = slXPos _
                                            And row("ProductMenuYPos") = slYPos _
                                      Select row
                End If
                ' When several rows share this page and cell, the loop shows the one at index 0.
                If adtProductsMenu.Count > 0 Then
                    'Even if there are multiple populations only provide the "first".
                    oDrProduct = adtProductsMenu(0)
                    ' All four branches pass the same text and size and differ only in image and
                    ' colour: red marks an entry with children, black marks one without. Width and
                    ' height are in grid units of 128 pixels, so a width of 2 gives 256.
                    If oDrProduct.IsNull("ProductMenuImage") Then
                        If DoesItemHaveChildren(CType(oDrProduct("ProductMenuGuid"), Guid)) Then
                            m_aabButtons(i).Animate(Nothing, True, CStr(oDrProduct("ProductMenuText")), New Size(CInt(oDrProduct("ProductMenuWidth") * 128), CInt(oDrProduct("ProductMenuheight") * 128)), Color.Red, ANIMATE_SPEED, alAnimationSchedule(i))
                        Else
                            m_aabButtons(i).Animate(Nothing, True, CStr(oDrProduct("ProductMenuText")), New Size(CInt(oDrProduct("ProductMenuWidth") * 128), CInt(oDrProduct("ProductMenuheight") * 128)), Color.Black, ANIMATE_SPEED, alAnimationSchedule(i))
                        End If
                    Else
                        If DoesItemHaveChildren(CType(oDrProduct("ProductMenuGuid"), Guid)) Then
                            m_aabButtons(i).Animate(GetImageFromByteArray(CType(oDrProduct("ProductMenuImage"), Byte())), True, CStr(oDrProduct("ProductMenuText")), New Size(CInt(oDrProduct("ProductMenuWidth") * 128), CInt(oDrProduct("ProductMenuheight") * 128)), Color.Red, ANIMATE_SPEED, alAnimationSchedule(i))
                        Else
                            m_aabButtons(i).Animate(GetImageFromByteArray(CType(oDrProduct("ProductMenuImage"), Byte())), True, CStr(oDrProduct("ProductMenuText")), New Size(CInt(oDrProduct("ProductMenuWidth") * 128), CInt(oDrProduct("ProductMenuheight") * 128)), Color.Black, ANIMATE_SPEED, alAnimationSchedule(i))
                        End If
                    End If
                Else
                    ' A cell with no row is animated as an empty one-cell button with blank text,
                    ' which replaces anything shown there before.
                    m_aabButtons(i).Animate(Nothing, False, "", New Size(128, 128), Color.Black, ANIMATE_SPEED, alAnimationSchedule(i))
                End If
            Next

            ' Next and End appear only when a higher page exists at this level, and Prev and Home
            ' only when a lower one exists; Back appears only inside a level, and Beginning is
            ' always shown.
            abNext.Visible = (GetMaxPage() > m_intCurrentPage)
            abEnd.Visible = (GetMaxPage() > m_intCurrentPage)
            abPrev.Visible = (GetMinPage() < m_intCurrentPage)
            abHome.Visible = (GetMinPage() < m_intCurrentPage)
            abBack.Visible = (m_stParents.Count > 0)
            abBeginning.Visible = True
        End Using
    End Sub

    ''' <summary>
    ''' Gets a image from byte array.
    ''' </summary>
    ''' <param name="abytImage">The byte array that represents the image.</param>
    ''' <returns>Image from byte array.</returns>
    Private Function GetImageFromByteArray(ByVal abytImage() As Byte) As Image
        Using New modPerformance.TraceObject
            ' The Bitmap is copied from a stream-backed bitmap while the stream is open, so the
            ' copy stays valid after the using block disposes the stream.
            Using mStream As New MemoryStream(abytImage)
                Using bmpSource As New Bitmap(mStream)
                    Return New Bitmap(bmpSource)
                End Using
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Gets the product menu row by position.
    ''' </summary>
    ''' <param name="intPage">The page.</param>
    ''' <param name="intXPos">X pos.</param>
    ''' <param name="intYPos">Y pos.</param>
    ''' <returns>DataRow.</returns>
    Private Function GetProductMenuRowByPosition(ByVal intPage As Integer, ByVal intXPos As Integer, ByVal intYPos As Integer) As DataRow
        Using New modPerformance.TraceObject
            Dim oDr As DataRow = Nothing
            ' Matches on page and position at the open level only; with several
            ' matches the last one in table order is kept, and Nothing is returned when none
            ' match.
            For Each oRow In From row In m_dtProductsMenu _
                            Where ((m_stParents.Count = 0 AndAlso row.IsNull("ProductMenuParentGuid")) _
                                   OrElse (m_stParents.Count > 0 AndAlso (Not row.IsNull("ProductMenuParentGuid")) AndAlso CType(row("ProductMenuParentGuid"), Guid) = m_stParents.Peek)) _
                                  And row("ProductMenuPage") = intPage _
                                  And row("ProductMenuXPos") = intXPos _
                                  And row("ProductMenuYPos") = intYPos _
                            Select row
                oDr = oRow
            Next
            Return oDr
        End Using

    End Function

    ''' <summary>
    ''' Determines whether page exists.
    ''' </summary>
    ''' <param name="intPage">The Page to check.</param>
    ''' <returns><c>true</c> if the page exists; otherwise, <c>false</c>.</returns>
    Private Function DoesPageExist(ByVal intPage As Integer) As Boolean
        ' Uses the same level filter as PopulateMenu but ignores position, so it is true when any
        ' row at the open level lies on the given page.
        Using New modPerformance.TraceObject
            If m_stParents.Count > 0 Then
                Return (From row In m_dtProductsMenu _
                        Where (Not row.IsNull("ProductMenuParentGuid")) AndAlso CType(row("ProductMenuParentGuid"), Guid) = m_stParents.Peek _
                              And row("ProductMenuPage") = intPage _
                        Select row).Count > 0
            Else
                Return (From row In m_dtProductsMenu _
                        Where (row.IsNull("ProductMenuParentGuid")) _
                              And row("ProductMenuPage") = intPage _
                        Select row).Count > 0
            End If
        End Using
    End Function

    ''' <summary>
    ''' Gets the max page in the data tabe.
    ''' </summary>
    ''' <returns>Maximum Page.</returns>
    Private Function GetMaxPage() As Integer
        ' Highest page number at the open level. At a child level at least one row exists, because
        ' a level is only entered after DoesItemHaveChildren has found one.
        Using New modPerformance.TraceObject
            If m_stParents.Count > 0 Then
                Return (From row In m_dtProductsMenu _
                        Where (Not row.IsNull("ProductMenuParentGuid")) AndAlso CType(row("ProductMenuParentGuid"), Guid) = m_stParents.Peek _
                        Select CInt(row("ProductMenuPage"))).Max()
            Else
                Return CInt((From row In m_dtProductsMenu _
                             Where (row.IsNull("ProductMenuParentGuid")) _
                             Select row("ProductMenuPage")).Max())
            End If
        End Using
    End Function

    ''' <summary>
    ''' Gets the minimum page in the data tabe.
    ''' </summary>
    ''' <returns>Minimum Page.</returns>
    Private Function GetMinPage() As Integer
        ' Lowest page number at the open level; pages need not start at 0, which is why descending
        ' and Home both use this value rather than 0.
        Using New modPerformance.TraceObject
            If m_stParents.Count > 0 Then
                Return (From row In m_dtProductsMenu _
                        Where (Not row.IsNull("ProductMenuParentGuid")) AndAlso CType(row("ProductMenuParentGuid"), Guid) = m_stParents.Peek _
                        Select CInt(row("ProductMenuPage"))).Min()
            Else
                Return (From row In m_dtProductsMenu _
                        Where (row.IsNull("ProductMenuParentGuid")) _
                        Select CInt(row("ProductMenuPage"))).Min()
            End If
        End Using
    End Function

    ''' <summary>
    ''' Determines whether item has children.
    ''' </summary>
    ''' <param name="guidEntry">The unique idenitifier.</param>
    ''' <returns><c>true</c> if  unique idenitifier has children; otherwise, <c>false</c>.</returns>
    Private Function DoesItemHaveChildren(ByVal guidEntry As Guid) As Boolean
        ' Searches the whole table regardless of page or position, so a child on any page makes
        ' the entry a parent.
        Using New modPerformance.TraceObject
            Return (From row In m_dtProductsMenu _
                    Where (Not row.IsNull("ProductMenuParentGuid")) AndAlso CType(row("ProductMenuParentGuid"), Guid) = guidEntry _
                    Select row).Count > 0
        End Using
    End Function

    ''' <summary>
    ''' Creates the order of animation, flipping from the epicenter.
    ''' </summary>
    ''' <param name="pEpicenter">THe epicenter of the flipping animation.</param>
    ''' <returns>Animation order where the flip will occur.</returns>
    Private Function CreateCircularFlipSchedule(ByVal pEpicenter As Point) As List(Of Integer)
        Using New modPerformance.TraceObject
            Dim alSchedule As New List(Of Integer)
            '30 buttons.
            For i = 0 To m_aabButtons.Count - 1
                ' Horizontal and vertical distance from the button's centre to the flip point; a
                ' 128-pixel button at (0,0) with a point of (512,384) gives 448 and 320.
                Dim slX As Integer = CInt(Math.Abs((m_aabButtons(i).Location.X + (m_aabButtons(i).Size.Width / 2)) - pEpicenter.X))
                Dim slY As Integer = CInt(Math.Abs((m_aabButtons(i).Location.Y + (m_aabButtons(i).Size.Height / 2)) - pEpicenter.Y))
                Dim slOffset As Single = CSng(Math.Sqrt((slX * slX) + (slY * slY)))
                ' Continuing the example, sqrt(448² + 320²) ≈ 550.6, and 550.6 / 128 × 20 ≈ 86 is
                ' the start delay for that button.
                alSchedule.Add(CInt((slOffset / 128) * ANIMATE_DELAY_PER_BUTTON_WIDTH))
            Next
            Return alSchedule
        End Using
    End Function

    Private Sub MenuButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
              abButton1.Click, abButton2.Click, abButton3.Click, abButton4.Click, abButton5.Click, abButton6.Click, _
              abButton7.Click, abButton8.Click, abButton9.Click, abButton10.Click, abButton11.Click, abButton12.Click, _
              abButton13.Click, abButton14.Click, abButton15.Click, abButton16.Click, abButton17.Click, abButton18.Click, _
              abButton19.Click, abButton20.Click, abButton21.Click, abButton22.Click, abButton23.Click, abButton24.Click, _
              abButton25.Click, abButton26.Click, abButton27.Click, abButton28.Click, abButton29.Click, abButton30.Click
        Using New modPerformance.TraceObject
            'Grid position of the pressed button.
            Dim slXPos As Integer = Array.IndexOf(m_aabButtons, sender) Mod 6
            Dim slYPos As Integer = CInt(Int(Array.IndexOf(m_aabButtons, sender) / 6))

            ' Looks the cell up at the current page and the current top parent, so the row matches
            ' what is on screen.
            Dim oDtProduct As DataRow = GetProductMenuRowByPosition(m_intCurrentPage, slXPos, slYPos)
            'Check for a member.
            If oDtProduct IsNot Nothing Then
                If DoesItemHaveChildren(CType(oDtProduct("ProductMenuGuid"), Guid)) Then
                    'Do Subitem creation.
                    m_stParents.Push(CType(oDtProduct("ProductMenuGuid"), Guid))
                    m_stParentPages.Push(m_intCurrentPage)
                    m_intCurrentPage = GetMinPage()
                    Dim abOldButton As AnimateButton = DirectCast(sender, AnimateButton)
                    ' The new level flips outward from the bottom centre of the pressed button.
                    PopulateMenu(New Point(CInt(abOldButton.Location.X + (abOldButton.Size.Width / 2)), abOldButton.Location.Y + abOldButton.Size.Height))
                    abOldButton = Nothing
                    Exit Sub
                Else
                    'Selected item does not have children.
                    m_strSelectedProduct = CStr(oDtProduct("ProductMenuProductCode"))
                    DialogResult = Windows.Forms.DialogResult.OK
                    Close()
                End If
            End If

        End Using
    End Sub

    Private Sub abNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles abNext.Click
        Using New modPerformance.TraceObject
            ' Moves up one page number; Next is only visible while a higher page exists at this
            ' level.
            m_intCurrentPage += 1
            PopulateMenu(New Point(CInt(abNext.Location.X + (abNext.Size.Width / 2)), abNext.Location.Y + abNext.Size.Height))
        End Using
    End Sub


    Private Sub abPrev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles abPrev.Click
        Using New modPerformance.TraceObject
            m_intCurrentPage -= 1
            PopulateMenu(New Point(CInt(abPrev.Location.X + (abPrev.Size.Width / 2)), abPrev.Location.Y + abPrev.Size.Height))
        End Using
    End Sub

    Private Sub abBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles abBack.Click
        Using New modPerformance.TraceObject
            ' Restores the page of the enclosing level and leaves the current parent; the button
            ' is only visible when both stacks hold an entry.
            m_intCurrentPage = m_stParentPages.Pop
            m_stParents.Pop()
            PopulateMenu(New Point(CInt(abBack.Location.X + (abBack.Size.Width / 2)), abBack.Location.Y + abBack.Size.Height))
        End Using
    End Sub

    Private Sub abBeginning_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles abBeginning.Click
        Using New modPerformance.TraceObject
            ' Returns to page 0 of the root level and empties both stacks, unlike Home, which
            ' stays inside the current level.
            m_intCurrentPage = 0
            m_stParentPages.Clear()
            m_stParents.Clear()

            PopulateMenu(New Point(CInt(abBeginning.Location.X + (abBeginning.Size.Width / 2)), abBeginning.Location.Y + abBeginning.Size.Height))
        End Using
    End Sub

    Private Sub abHome_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles abHome.Click
        Using New modPerformance.TraceObject
            ' Goes to the lowest page of the level now open, keeping the stacks unchanged.
            m_intCurrentPage = GetMinPage()
            PopulateMenu(New Point(CInt(abHome.Location.X + (abHome.Size.Width / 2)), abHome.Location.Y + abHome.Size.Height))
        End Using
    End Sub

    Private Sub abEnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles abEnd.Click
        Using New modPerformance.TraceObject
            ' Goes to the highest page of the level now open.
            m_intCurrentPage = GetMaxPage()
            PopulateMenu(New Point(CInt(abEnd.Location.X + (abEnd.Size.Width / 2)), abEnd.Location.Y + abEnd.Size.Height))
        End Using
    End Sub

    Private Sub abCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles abCancel.Click
        Using New modPerformance.TraceObject
            ' Clears any earlier selection, so a caller reading SelectedProduct after Cancel gets
            ' Nothing.
            m_strSelectedProduct = Nothing
            DialogResult = Windows.Forms.DialogResult.Cancel
            Close()
        End Using
    End Sub
End Class
