Imports Valtatia.Controls.MultiPageContainer.MultiPage

Public Class MultiPaneTests

    Private Shared Function NewPage(strText As String) As MultiPanePage
        Return New MultiPanePage() With {.Text = strText}
    End Function

    <Fact>
    Public Sub ContainerRaisesPageEventsAndKeepsOnePageShown()
        Using mpc As New MultiPaneControl()
            Dim lstEvents As New List(Of String)
            AddHandler mpc.PageAdded, Sub(s, e) lstEvents.Add("+" & e.Page.Text)
            AddHandler mpc.PageRemoved, Sub(s, e) lstEvents.Add("-" & e.Page.Text)
            ' SelectedPage is read inside the handler, so each "=" entry records the page selected
            ' after the change, or an empty name once no page is left.
            AddHandler mpc.SelectedPageChanged, Sub(s, e) lstEvents.Add("=" & If(mpc.SelectedPage Is Nothing, "", mpc.SelectedPage.Text))
            AddHandler mpc.PageTextChanged, Sub(s, e) lstEvents.Add("T")
            Dim mppA = NewPage("A"), mppB = NewPage("B"), mppC = NewPage("C")
            ' The first page added becomes selected at once, which gives "=A" right after "+A";
            ' the pages added later do not change the selection.
            mpc.Controls.Add(mppA)
            mpc.Controls.Add(mppB)
            mpc.Controls.Add(mppC)
            mpc.SelectedPage = mppB
            ' Only the selected page is visible, and each added page is docked to fill the
            ' container.
            Assert.Equal({False, True, False}, {mppA.Visible, mppB.Visible, mppC.Visible})
            Assert.Equal(DockStyle.Fill, mppC.Dock)
            mppC.Text = "C2"
            ' Removing the selected page moves the selection to another page: removing B selects
            ' A, removing A selects C, and removing the last page leaves none selected.
            mpc.Controls.Remove(mppB)
            mpc.Controls.Remove(mppA)
            mpc.Controls.Remove(mppC)
            ' C has left the container, so this rename adds no event; the expected list ends with
            ' the empty selection.
            mppC.Text = "C3"
            ' Order matters here: PageRemoved comes before the SelectedPageChanged that it causes.
            Assert.Equal({"+A", "=A", "+B", "+C", "=B", "T", "-B", "=A", "-A", "=C2", "-C2", "="}, lstEvents)
            ' Only MultiPanePage children are accepted.
            Assert.Throws(Of ArgumentException)(Sub() mpc.Controls.Add(New Panel()))
        End Using
    End Sub

    <Fact>
    Public Sub SwitcherAndTitleFollowTheSelectedPage()
        ' Built as GalneVan's config screen builds it: pages first, then the selection, then the
        ' title and switcher linked to the container.
        Using frm As New Form() With {.ClientSize = New Size(400, 300)}
            Dim mpc As New MultiPaneControl() With {.BackColor = Color.Transparent, .Dock = DockStyle.Fill}
            Dim mppApplication = NewPage("Application"), mppDevices = NewPage("Devices"), mppOptions = NewPage("Options")
            mpc.Controls.Add(mppApplication)
            mpc.Controls.Add(mppDevices)
            mpc.Controls.Add(mppOptions)
            mpc.SelectedPage = mppApplication
            Dim mpcTitle As New MultiPaneControlTitle() With {.Dock = DockStyle.Top, .Height = 30, .MultiPaneControl = mpc}
            Dim mpcsSwitcher As New MultiPaneControlSwitcher() With {.Dock = DockStyle.Left, .Width = 100, .ControlHeight = 40, .MultiPaneControl = mpc}
            ' The control added first is docked last, so mpc fills whatever space the title at the
            ' top and the switcher at the left leave.
            frm.Controls.AddRange(New Control() {mpc, mpcTitle, mpcsSwitcher})
            frm.Show()
            ' DoEvents lets the shown form finish its pending layout and painting before the
            ' buttons are read.
            Application.DoEvents()

            ' The switcher makes one radio button per page, in page order, and checks the one for
            ' the selected page.
            Dim lstButtons = mpcsSwitcher.Controls.OfType(Of RadioButton)().ToList()
            Assert.Equal({"Application", "Devices", "Options"}, lstButtons.Select(Function(b) b.Text))
            Assert.True(lstButtons(0).Checked)
            Dim bmpApplication As Bitmap = Render(mpcTitle)

            ' Checking a button selects its page, and selecting a page in code checks its button
            ' and clears the others, so the link works both ways.
            lstButtons(1).Checked = True
            Assert.Same(mppDevices, mpc.SelectedPage)
            Assert.True(mppDevices.Visible)
            Assert.False(mppApplication.Visible)
            Assert.False(SameImage(bmpApplication, Render(mpcTitle)))

            mpc.SelectedPage = mppApplication
            Assert.True(lstButtons(0).Checked)
            Assert.False(lstButtons(1).Checked)
            ' The title bitmap depends only on the selected page, so going back to Application
            ' gives identical pixels.
            Assert.True(SameImage(bmpApplication, Render(mpcTitle)))

            ' A renamed page renames its button and, when selected, the title.
            mppApplication.Text = "General"
            Assert.Equal("General", lstButtons(0).Text)
            Assert.False(SameImage(bmpApplication, Render(mpcTitle)))

            ' A disabled page's button is hidden and the buttons below move up.
            mppDevices.Enabled = False
            Assert.False(lstButtons(1).Visible)
            ' The hidden Devices button takes no room, so Options moves to the slot Devices held:
            ' one ControlHeight of 40 plus 6 dots, 46 in all.
            Assert.Equal(40 + 6, lstButtons(2).Top)
            frm.Close()
        End Using
    End Sub

    <Fact>
    Public Sub WizardStepHighlightsEachStepInTurn()
        Using mpc As New MultiPaneControl()
            Dim mppPages = {NewPage("Welcome"), NewPage("Details"), NewPage("Finish")}
            mpc.Controls.AddRange(mppPages)
            ' The wizard step is never placed on a form; Render draws it on its own through
            ' DrawToBitmap.
            Using wiz As New MultiPaneControlWizardStep() With {.Size = New Size(150, 100), .MultiPaneControl = mpc}
                Dim lstSteps As New List(Of Bitmap)
                For Each mppPage In mppPages
                    mpc.SelectedPage = mppPage
                    lstSteps.Add(Render(wiz))
                Next
                Assert.False(SameImage(lstSteps(0), lstSteps(1)))
                Assert.False(SameImage(lstSteps(1), lstSteps(2)))
                mpc.SelectedPage = mppPages(0)
                ' The drawing depends only on the selected page, so going back to the first step
                ' reproduces the first bitmap pixel for pixel.
                Assert.True(SameImage(lstSteps(0), Render(wiz)))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub WizardStepRedrawsWhenAPageIsRenamedOrDisabled()
        Using mpc As New MultiPaneControl()
            Dim mppPages = {NewPage("Welcome"), NewPage("Details")}
            mpc.Controls.Add(mppPages(0))
            Using wiz As New MultiPaneControlWizardStep() With {.Size = New Size(150, 100), .MultiPaneControl = mpc}
                ' This page is added after the wizard step is linked, so the rename below checks
                ' that a page added later is still followed.
                mpc.Controls.Add(mppPages(1))
                Dim bmpBefore As Bitmap = Render(wiz)
                mppPages(1).Text = "Your details"
                Dim bmpRenamed As Bitmap = Render(wiz)
                Assert.False(SameImage(bmpBefore, bmpRenamed))
                mppPages(0).Text = "Hello"
                Dim bmpRenamedFirst As Bitmap = Render(wiz)
                Assert.False(SameImage(bmpRenamed, bmpRenamedFirst))
                mppPages(1).Enabled = False
                ' Disabling a page must also change the drawing.
                Assert.False(SameImage(bmpRenamedFirst, Render(wiz)))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub WizardStepRedrawsWhenItsFontChanges()
        Using mpc As New MultiPaneControl()
            mpc.Controls.AddRange({NewPage("Welcome"), NewPage("Details")})
            Using wiz As New MultiPaneControlWizardStep() With {.Size = New Size(150, 100), .MultiPaneControl = mpc}
                Dim bmpBefore As Bitmap = Render(wiz)
                wiz.Font = New Font(wiz.Font.FontFamily, wiz.Font.Size * 2)
                ' A larger font alone, with no change to any page, must change the drawing.
                Assert.False(SameImage(bmpBefore, Render(wiz)))
            End Using
        End Using
    End Sub
End Class
