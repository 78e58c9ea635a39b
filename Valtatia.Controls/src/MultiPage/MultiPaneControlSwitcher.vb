' Shows one push-style radio button for each page of an attached MultiPaneControl, stacked
' vertically, and keeps buttons and pages in step in both directions. Assigning MultiPaneControl
' rebuilds the buttons, PageAdded and PageRemoved add or drop one, SelectedPageChanged checks the
' matching button, and checking a button sets SelectedPage. Each button's Tag holds its page by
' reference, and every lookup here uses that link. Page TextChanged and EnabledChanged handlers
' copy the text and availability onto the button, and ResizeControls lays out the visible buttons
' again whenever size, spacing or visibility changes.
Imports System.ComponentModel
Imports System.Linq

Namespace MultiPageContainer.MultiPage
Public Class MultiPaneControlSwitcher

    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below follow whichever control is assigned:
    ''' replacing the field detaches them from the old control and attaches them to the new one.
    ''' </summary>
    Private WithEvents m_mpcControl As MultiPaneControl
    ''' <summary>
    ''' True only while m_mpcControl_SelectedPageChanged sets Checked on every button, so
    ''' RadioButtons_CheckedChanged does not write SelectedPage back and re-enter the selection
    ''' change.
    ''' </summary>
    Private m_blnIgnoreEvents As Boolean
    ''' <summary>
    ''' Button height in pixels; together with m_intControlGap it sets the row pitch, e.g. 100 + 6 =
    ''' 106 pixels between successive button tops.
    ''' </summary>
    Private m_intControlHeight As Integer = 100
    Private m_intControlGap As Integer = 6

    <DefaultValue(100)> _
    Public Property ControlHeight As Integer
        Get
            Return m_intControlHeight
        End Get
        Set(value As Integer)
            m_intControlHeight = value
            ' The value is stored without checks and the layout is redone at once.
            ResizeControls()
        End Set
    End Property

    <DefaultValue(6)> _
    Public Property ControlGap As Integer
        Get
            Return m_intControlGap
        End Get
        Set(value As Integer)
            m_intControlGap = value
            ResizeControls()
        End Set
    End Property

    Public Property MultiPaneControl() As MultiPaneControl
        Get
            Return m_mpcControl
        End Get
        Set(value As MultiPaneControl)
            ' Reassigning the same instance is ignored, so buttons are rebuilt only when the
            ' control really changes.
            If m_mpcControl IsNot value Then

                m_mpcControl = value
                ' The buttons are copied to a list before Controls.Clear, so their handlers can
                ' still be detached and they can be disposed after removal; Clear removes every
                ' child, not only buttons, and does not dispose them.
                Dim rdoOldButtons As List(Of RadioButton) = Controls.OfType(Of RadioButton)().ToList()
                Controls.Clear()
                For Each rdoOldButton As RadioButton In rdoOldButtons
                    RemoveHandler rdoOldButton.CheckedChanged, AddressOf RadioButtons_CheckedChanged
                    Dim mppOldPage As MultiPanePage = TryCast(rdoOldButton.Tag, MultiPanePage)
                    If mppOldPage IsNot Nothing Then
                        RemoveHandler mppOldPage.TextChanged, AddressOf Page_TextChanged
                        RemoveHandler mppOldPage.EnabledChanged, AddressOf Page_EnabledChanged
                    End If
                    rdoOldButton.Dispose()
                Next

                If m_mpcControl IsNot Nothing Then
                    ' Every child of the attached control is taken to be a MultiPanePage; a child
                    ' of another type makes the cast in this loop throw.
                    For Each mppPage As MultiPanePage In m_mpcControl.Controls
                        CreatePageButton(mppPage)
                    Next
                End If

            End If
        End Set
    End Property

    Private Sub MultiPaneControlSwitcher_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ResizeControls()
    End Sub

    Private Sub m_mpcControl_PageAdded(sender As Object, e As MultiPanePageEventArgs) Handles m_mpcControl.PageAdded
        CreatePageButton(e.Page)
    End Sub

    Private Sub m_mpcControl_PageRemoved(sender As Object, e As MultiPanePageEventArgs) Handles m_mpcControl.PageRemoved
        RemovePageButton(e.Page)
    End Sub

    Private Sub m_mpcControl_SelectedPageChanged(sender As Object, e As EventArgs) Handles m_mpcControl.SelectedPageChanged
        Dim rdoPageButton As RadioButton
        ' The flag covers the whole loop because each Checked assignment raises CheckedChanged.
        m_blnIgnoreEvents = True
        For Each ctlControl As Control In Controls
            If TypeOf ctlControl Is RadioButton Then
                rdoPageButton = DirectCast(ctlControl, RadioButton)

                ' Tags are compared by reference, so only the button of the selected page ends up
                ' checked, and none is checked when SelectedPage is Nothing.
                If rdoPageButton.Tag Is m_mpcControl.SelectedPage Then
                    rdoPageButton.Checked = True
                Else
                    rdoPageButton.Checked = False
                End If
            End If
        Next
        m_blnIgnoreEvents = False
    End Sub

    Private Sub Page_TextChanged(sender As Object, e As EventArgs)
        Dim rdoPageButton As RadioButton

        For Each ctlControl As Control In Controls
            If TypeOf ctlControl Is RadioButton Then
                rdoPageButton = DirectCast(ctlControl, RadioButton)
                ' The sender is the page whose text changed; only its button, found by its Tag, is
                ' updated.
                If rdoPageButton.Tag Is sender Then
                    rdoPageButton.Text = (DirectCast(sender, MultiPanePage)).Text
                End If
            End If
        Next

    End Sub

    Private Sub Page_EnabledChanged(sender As Object, e As EventArgs)
        Dim rdoPageButton As RadioButton

        For Each ctlControl As Control In Controls
            If TypeOf ctlControl Is RadioButton Then
                rdoPageButton = DirectCast(ctlControl, RadioButton)
                If rdoPageButton.Tag Is sender Then
                    ' A disabled page's button is both disabled and hidden, and the relayout below
                    ' closes the gap it leaves, since hidden buttons take no row.
                    rdoPageButton.Enabled = (DirectCast(sender, MultiPanePage)).Enabled
                    rdoPageButton.Visible = (DirectCast(sender, MultiPanePage)).Enabled
                End If
            End If
        Next

        ResizeControls()

    End Sub

    Private Sub RadioButtons_CheckedChanged(sender As Object, e As EventArgs)
        Dim rdoPageButton As RadioButton
        ' Only a button turning checked selects a page; the button losing its check in the same
        ' click also raises CheckedChanged and is ignored here.
        If Not m_blnIgnoreEvents Then
            If TypeOf sender Is RadioButton Then
                rdoPageButton = DirectCast(sender, RadioButton)
                If rdoPageButton.Checked Then
                    ' Skips buttons without a page and does nothing while no control is attached.
                    If m_mpcControl IsNot Nothing AndAlso rdoPageButton.Tag IsNot Nothing Then
                        m_mpcControl.SelectedPage = DirectCast(rdoPageButton.Tag, MultiPanePage)
                    End If
                End If
            End If
        End If
    End Sub

    Protected Overrides Sub OnResize(e As EventArgs)
        MyBase.OnResize(e)
        ResizeControls()
    End Sub

    ''' <summary>
    ''' Visible buttons are placed top to bottom in Controls order, at full client width, at row
    ''' index times (height + gap); e.g. with height 100 and gap 6 the third visible button sits at
    ''' y = 2*100 + 2*6 = 212. Hidden buttons keep their old bounds and take no row.
    ''' </summary>
    Private Sub ResizeControls()
        Dim intTop As Integer
        For Each ctlControl As Control In Controls
            If ctlControl.Visible Then
                If TypeOf ctlControl Is RadioButton Then
                    Dim rdoPageButton As RadioButton = DirectCast(ctlControl, RadioButton)
                    rdoPageButton.Size = New Size(ClientSize.Width, m_intControlHeight)
                    rdoPageButton.Location = New Point(0, (intTop * m_intControlHeight) + (intTop * m_intControlGap))
                    intTop += 1
                End If
            End If
        Next
    End Sub

    Private Sub CreatePageButton(mppPage As MultiPanePage)
        'Create the RadioButton
        Dim rdoPageButton As New RadioButton
        rdoPageButton.Appearance = Appearance.Button

        rdoPageButton.Size = New Size(ClientSize.Width, m_intControlHeight)
        ' The first position counts every existing child, hidden buttons included; the next
        ' ResizeControls run recomputes positions from the visible buttons only.
        rdoPageButton.Location = New Point(0, Controls.Count * m_intControlHeight + Controls.Count * m_intControlGap)

        rdoPageButton.TabStop = True
        rdoPageButton.Text = mppPage.Text
        rdoPageButton.Enabled = mppPage.Enabled
        rdoPageButton.Visible = mppPage.Enabled
        rdoPageButton.TextAlign = ContentAlignment.MiddleCenter

        rdoPageButton.UseVisualStyleBackColor = True

        rdoPageButton.Tag = mppPage
        ' m_mpcControl must be set here, and both callers run only while a control is attached.
        ' Checked is set before the CheckedChanged handler is added, so this initial state does
        ' not write SelectedPage.
        If m_mpcControl.SelectedPage Is rdoPageButton.Tag Then
            rdoPageButton.Checked = True
        End If

        'Add Handlers
        AddHandler mppPage.TextChanged, AddressOf Page_TextChanged
        AddHandler mppPage.EnabledChanged, AddressOf Page_EnabledChanged
        ' These three subscriptions are undone by RemovePageButton or by assigning a new
        ' MultiPaneControl.
        AddHandler rdoPageButton.CheckedChanged, AddressOf RadioButtons_CheckedChanged

        'Add to the control.
        Controls.Add(rdoPageButton)

    End Sub

    ''' <summary>
    ''' Finds the button tagged with mppPage, detaches its handler and the page's handlers, then
    ''' removes and disposes it; removing a delegate that is not attached has no effect, so
    ''' repeating the page detaches on each pass changes nothing.
    ''' </summary>
    Private Sub RemovePageButton(mppPage As MultiPanePage)
        Dim rdoPageButton As RadioButton
        For Each ctlControl As Control In Controls
            If TypeOf ctlControl Is RadioButton Then
                rdoPageButton = DirectCast(ctlControl, RadioButton)

                RemoveHandler mppPage.EnabledChanged, AddressOf Page_EnabledChanged
                RemoveHandler mppPage.TextChanged, AddressOf Page_TextChanged

                If rdoPageButton.Tag Is mppPage Then
                    RemoveHandler rdoPageButton.CheckedChanged, AddressOf RadioButtons_CheckedChanged
                    RemoveHandler mppPage.TextChanged, AddressOf Page_TextChanged
                    Controls.Remove(rdoPageButton)
                    rdoPageButton.Dispose()
                    ' Each page has a single button, so the search stops at the first match, right
                    ' after the collection was changed.
                    Exit For
                End If

            End If
        Next
    End Sub
End Class
End Namespace
