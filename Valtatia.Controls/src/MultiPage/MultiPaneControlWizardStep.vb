' Draws a vertical list of a MultiPaneControl's pages, one row per page, highlighting the selected
' page and shading disabled ones. All drawing goes into an off-screen bitmap in RefreshControl,
' and OnPaint only copies that bitmap to the screen. Each property setter, resize, font change and
' page event (add, remove, selection, Text or Enabled change) rebuilds the bitmap and then
' invalidates. Assigning MultiPaneControl moves the per-page TextChanged and EnabledChanged
' handlers from the old control's pages to the new one's. The second class is a design-time
' selector that lists the control's pages so one can be picked as the selected page.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging

Namespace MultiPageContainer.MultiPage
    ''' <summary>
    ''' Rows run top to bottom in the order of the bound control's Controls collection, and a
    ''' vertical line in BarColor closes the right edge.
    ''' </summary>
    Public Class MultiPaneControlWizardStep
        Inherits Control

#Region "Private Members"
        ''' <summary>
        ''' Declared WithEvents, so the Handles clauses below follow whichever control is assigned,
        ''' with no manual AddHandler for the control-level events.
        ''' </summary>
        Private WithEvents m_mpcControl As MultiPaneControl
        ''' <summary>
        ''' Sized exactly to the control; it stays Nothing while Width or Height is zero.
        ''' </summary>
        Private m_bBackBuffer As Bitmap
        ''' <summary>
        ''' Horizontal offset of each row's text; row backgrounds still start at x = 0, so this
        ''' space stays filled in selected and disabled rows.
        ''' </summary>
        Private m_intMarginLeft As Int32 = 32
        ''' <summary>
        ''' MarginTop plus Font.Height plus MarginBottom gives each row's height; with the defaults
        ''' and a 13-pixel font a row is 3 + 13 + 3 = 19 pixels.
        ''' </summary>
        Private m_intMarginTop As Int32 = 3
        Private m_intMarginBottom As Int32 = 3
        Private m_cSelectedForeColor As Color = Color.FromKnownColor(KnownColor.HighlightText)
        Private m_cSelectedBackColor As Color = Color.FromKnownColor(KnownColor.Highlight)
        Private m_cDisabledForeColor As Color = Color.FromKnownColor(KnownColor.ControlLight)
        Private m_cDisabledBackColor As Color = Color.FromKnownColor(KnownColor.Window)
        ''' <summary>
        ''' Colour of the right-hand border line, drawn only while a MultiPaneControl is assigned.
        ''' </summary>
        Private m_cBarColor As Color = Color.LightGray
#End Region

#Region "Public Properties"
        ''' <summary>
        ''' Every appearance setter below follows one order: store the value, rebuild the back
        ''' buffer, then invalidate so OnPaint copies the new image. Any Int32 is stored as given.
        ''' </summary>
        <DefaultValue(32)> _
        Public Property MarginLeft() As Int32
            Get
                Return Me.m_intMarginLeft
            End Get
            Set(ByVal value As Int32)
                Me.m_intMarginLeft = value
                Me.RefreshControl()
                Me.Invalidate()
            End Set
        End Property

        <DefaultValue(3)> _
        Public Property MarginTop() As Int32
            Get
                Return Me.m_intMarginTop
            End Get
            Set(ByVal value As Int32)
                Me.m_intMarginTop = value
                Me.RefreshControl()
                Me.Invalidate()
            End Set
        End Property

        <DefaultValue(3)> _
        Public Property MarginBottom() As Int32
            Get
                Return Me.m_intMarginBottom
            End Get
            Set(ByVal value As Int32)
                Me.m_intMarginBottom = value
                Me.RefreshControl()
                Me.Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' Text colour for rows that are enabled and not selected; those rows get no fill, so the
        ''' text sits on BackColor.
        ''' </summary>
        <DefaultValue(GetType(Color), "WindowText")> _
        Public Overrides Property ForeColor() As Color
            Get
                Return MyBase.ForeColor
            End Get
            Set(ByVal value As Color)
                MyBase.ForeColor = value
                Me.RefreshControl()
                Me.Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' Fills the whole buffer before any row is drawn, so it shows under plain rows and below
        ''' the last row.
        ''' </summary>
        <DefaultValue(GetType(Color), "Window")> _
        Public Overrides Property BackColor() As Color
            Get
                Return MyBase.BackColor
            End Get
            Set(ByVal value As Color)
                MyBase.BackColor = value
                Me.RefreshControl()
                Me.Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' Selection wins over the disabled state, so a selected page is drawn with these colours
        ''' even when it is disabled.
        ''' </summary>
        <DefaultValue(GetType(Color), "HighlightText")> _
        Public Property SelectedForeColor() As Color
            Get
                Return Me.m_cSelectedForeColor
            End Get
            Set(ByVal value As Color)
                Me.m_cSelectedForeColor = value
                Me.RefreshControl()
                Me.Invalidate()
            End Set
        End Property

        <DefaultValue(GetType(Color), "Highlight")> _
        Public Property SelectedBackColor() As Color
            Get
                Return Me.m_cSelectedBackColor
            End Get
            Set(ByVal value As Color)
                Me.m_cSelectedBackColor = value
                Me.RefreshControl()
                Me.Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' Applies only to rows that are disabled and not selected; these rows get a full-width
        ''' fill in DisabledBackColor.
        ''' </summary>
        <DefaultValue(GetType(Color), "ControlLight")> _
        Public Property DisabledForeColor() As Color
            Get
                Return Me.m_cDisabledForeColor
            End Get
            Set(ByVal value As Color)
                Me.m_cDisabledForeColor = value
                Me.RefreshControl()
                Me.Invalidate()
            End Set
        End Property

        <DefaultValue(GetType(Color), "Window")> _
        Public Property DisabledBackColor() As Color
            Get
                Return Me.m_cDisabledBackColor
            End Get
            Set(ByVal value As Color)
                Me.m_cDisabledBackColor = value
                Me.RefreshControl()
                Me.Invalidate()
            End Set
        End Property

        <DefaultValue(GetType(Color), "LightGray")> _
        Public Property BarColor() As Color
            Get
                Return Me.m_cBarColor
            End Get
            Set(ByVal value As Color)
                Me.m_cBarColor = value
                Me.RefreshControl()
                Me.Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' Rebinding rewires page handlers: the old control's pages lose theirs, and the new
        ''' control's pages get theirs through AttachPage.
        ''' </summary>
        <DefaultValue(GetType(MultiPaneControl), Nothing)> _
        Public Property MultiPaneControl() As MultiPaneControl
            Get
                Return Me.m_mpcControl
            End Get
            Set(ByVal value As MultiPaneControl)
                ' Assigning the same instance again does nothing, so pages never get duplicate
                ' handlers.
                If Me.m_mpcControl IsNot value Then
                    If Me.m_mpcControl IsNot Nothing Then
                        ' Removing a handler that was never added does nothing, so any child
                        ' control can safely pass through this loop.
                        For Each ctrlPage As Control In Me.m_mpcControl.Controls
                            RemoveHandler ctrlPage.TextChanged, AddressOf Me.Page_TextChanged
                            RemoveHandler ctrlPage.EnabledChanged, AddressOf Me.Page_EnabledChanged
                        Next
                    End If
                    ' Assigning the WithEvents field detaches the Handles methods from the old
                    ' control and attaches them to the new one.
                    Me.m_mpcControl = value
                    If value IsNot Nothing Then
                        ' Each child of the new control must be a MultiPanePage; For Each with a
                        ' typed loop variable throws InvalidCastException on any other control.
                        For Each page As MultiPanePage In value.Controls
                            Me.AttachPage(page)
                        Next
                    End If
                    Me.RefreshControl()
                    Me.Invalidate()
                End If
            End Set
        End Property
#End Region

#Region "Constructor"
        ' Initializes a new instance of the MultiPaneControlWizardStep class.
        Public Sub New()
            MyBase.New()
            ' Sets the base colours directly, skipping the overridden setters and their rebuild,
            ' because one rebuild follows at the end.
            MyBase.ForeColor = Color.Black
            MyBase.BackColor = Color.White
            ' ResizeRedraw makes the whole client area repaint on resize, not just the newly
            ' exposed strip.
            Me.SetStyle(ControlStyles.ResizeRedraw, True)
            ' If the control has no size yet, no bitmap is made here, and OnPaint tries again
            ' later.
            Me.RefreshControl()
            Me.Invalidate()
        End Sub
#End Region

#Region "Protected Methods"
        ''' <summary>
        ''' A newly added page gets the same Text and Enabled listeners as the pages that were
        ''' present at binding time.
        ''' </summary>
        Private Sub m_mpcControl_PageAdded(ByVal sender As Object, ByVal e As MultiPanePageEventArgs) _
            Handles m_mpcControl.PageAdded
            Me.AttachPage(e.Page)
            Me.RefreshControl()
            Me.Invalidate()
        End Sub

        ''' <summary>
        ''' Unhooks the removed page so its later Text or Enabled changes no longer redraw this
        ''' control.
        ''' </summary>
        Private Sub m_mpcControl_PageRemoved(ByVal sender As Object, ByVal e As MultiPanePageEventArgs) _
            Handles m_mpcControl.PageRemoved
            RemoveHandler e.Page.TextChanged, AddressOf Page_TextChanged
            RemoveHandler e.Page.EnabledChanged, AddressOf Page_EnabledChanged
            Me.RefreshControl()
            Me.Invalidate()
        End Sub

        ''' <summary>
        ''' Only the highlight moves, but the whole buffer is redrawn because row colours depend on
        ''' which page is selected.
        ''' </summary>
        Private Sub m_mpcControl_SelectedPageChanged(ByVal sender As Object, ByVal e As EventArgs) _
            Handles m_mpcControl.SelectedPageChanged
            Me.RefreshControl()
            Me.Invalidate()
        End Sub

        ''' <summary>
        ''' A page's row shows its Text and Enabled state, so either change redraws.
        ''' </summary>
        Private Sub AttachPage(ByVal page As MultiPanePage)
            AddHandler page.TextChanged, AddressOf Page_TextChanged
            AddHandler page.EnabledChanged, AddressOf Page_EnabledChanged
        End Sub

        ''' <summary>
        ''' Both page handlers ignore which page fired and redraw every row.
        ''' </summary>
        Private Sub Page_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
            Me.RefreshControl()
            Me.Invalidate()
        End Sub

        Private Sub Page_EnabledChanged(ByVal sender As Object, ByVal e As EventArgs)
            Me.RefreshControl()
            Me.Invalidate()
        End Sub

        ''' <summary>
        ''' The base handler runs first; RefreshControl then sees the new size and replaces the
        ''' buffer.
        ''' </summary>
        Protected Overrides Sub OnResize(ByVal e As EventArgs)
            MyBase.OnResize(e)
            Me.RefreshControl()
            Me.Invalidate()
        End Sub

        ''' <summary>
        ''' Row height comes from Font.Height, so a font change moves every row.
        ''' </summary>
        Protected Overrides Sub OnFontChanged(ByVal e As EventArgs)
            MyBase.OnFontChanged(e)
            Me.RefreshControl()
            Me.Invalidate()
        End Sub

        ''' <summary>
        ''' The bitmap is disposed only on an explicit Dispose; it holds a GDI+ resource that the
        ''' garbage collector would release only later.
        ''' </summary>
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing AndAlso Me.m_bBackBuffer IsNot Nothing Then
                Me.m_bBackBuffer.Dispose()
                Me.m_bBackBuffer = Nothing
            End If
            MyBase.Dispose(disposing)
        End Sub

        ''' <summary>
        ''' The back buffer covers the whole client area, so erasing first would add nothing but
        ''' flicker.
        ''' </summary>
        Protected Overrides Sub OnPaintBackground( _
            ByVal pevent As PaintEventArgs)
            ' Block background painting
        End Sub

        ''' <summary>
        ''' Draws nothing while the control has zero width or height, because no buffer exists then.
        ''' </summary>
        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            ' Builds the buffer lazily for the case where it could not be made earlier because the
            ' size was zero.
            If Me.m_bBackBuffer Is Nothing Then Me.RefreshControl()
            If Me.m_bBackBuffer IsNot Nothing Then
                ' Drawn unscaled at the origin because the buffer matches the control's size pixel
                ' for pixel.
                e.Graphics.DrawImageUnscaled(Me.m_bBackBuffer, 0, 0)
            End If
        End Sub

        ''' <summary>
        ''' Recreates the bitmap only when the size has changed, then redraws the whole image: clear
        ''' to BackColor, then draw one row per page in the bound control, then draw the border.
        ''' </summary>
        Private Sub RefreshControl()
            ' (Re)Create back buffer if neccessary
            Dim intTextRowHeight As Int32 = Me.Font.Height
            Dim intBarRowHeight As Int32 = Me.m_intMarginTop + intTextRowHeight + Me.m_intMarginBottom
            ' Leaves two columns for the border, clamped so it never goes negative; a 150-pixel
            ' control gives 148 pixels of row width.
            Dim intContentWidth As Int32 = Math.Max(Me.Width - 2, 0)
            ' When the size is unchanged, the old bitmap is reused and simply painted over.
            If Me.m_bBackBuffer Is Nothing OrElse _
                Me.m_bBackBuffer.Width <> Me.Width OrElse _
                Me.m_bBackBuffer.Height <> Me.Height Then
                If Me.m_bBackBuffer IsNot Nothing Then
                    Me.m_bBackBuffer.Dispose()
                    Me.m_bBackBuffer = Nothing
                End If
                ' A Bitmap cannot have a zero dimension, so a collapsed control keeps no buffer.
                If Me.Width > 0 AndAlso Me.Height > 0 Then
                    ' A 32bpp RGB format with no alpha channel suits an opaque image that always
                    ' starts with a full clear.
                    Me.m_bBackBuffer = New Bitmap( _
                        Me.Width, Me.Height, PixelFormat.Format32bppRgb)
                End If
            End If
            If Me.m_bBackBuffer IsNot Nothing Then
                Using g As Graphics = Graphics.FromImage(Me.m_bBackBuffer)
                    ' Clearing first erases rows left from a page that was removed or from a
                    ' longer list.
                    g.Clear(Me.BackColor)
                    ' With no control bound, the buffer stays a plain BackColor rectangle with no
                    ' border.
                    If Me.m_mpcControl IsNot Nothing Then
                        ' Each brush and pen lives only for this one refresh and is disposed by
                        ' its Using block.
                        Using sbSelectedBack As SolidBrush = _
                            New SolidBrush(Me.m_cSelectedBackColor)
                            Using sbSelectedText As SolidBrush = _
                                New SolidBrush(Me.m_cSelectedForeColor)
                                Using sbDisabledBack As SolidBrush = _
                                    New SolidBrush(Me.m_cDisabledBackColor)
                                    Using sbDisabledText As SolidBrush = _
                                        New SolidBrush(Me.m_cDisabledForeColor)
                                        Using sbNormalText As SolidBrush = _
                                            New SolidBrush(Me.ForeColor)
                                            Using p As Pen = New Pen(Me.m_cBarColor)
                                                ' Titles stay on one line, and any text wider than
                                                ' the row is cut off with an ellipsis inside the
                                                ' text rectangle.
                                                Using sf As StringFormat = _
                                                    New StringFormat(StringFormatFlags.NoWrap)
                                                    sf.Alignment = StringAlignment.Near
                                                    ' Centres the text vertically within its
                                                    ' Font.Height-tall rectangle.
                                                    sf.LineAlignment = StringAlignment.Center
                                                    sf.Trimming = _
                                                        StringTrimming.EllipsisCharacter

                                                    ' Top edge of the current row in buffer pixels.
                                                    Dim intY As Int32 = 0
                                                    For Each page As MultiPanePage In _
                                                        Me.m_mpcControl.Controls
                                                        ' Compared by reference, so only the exact page
                                                        ' instance held in SelectedPage is highlighted.
                                                        Dim blnSelected As Boolean = _
                                                            Me.m_mpcControl.SelectedPage Is page
                                                        Dim blnEnabled As Boolean = page.Enabled
                                                        Dim strText As String = page.Text

                                                        ' With Width 150, default margins and a 13-pixel
                                                        ' font, the first text rectangle is (32, 3, 116,
                                                        ' 13), and the second row begins at y = 19 with its
                                                        ' text at y = 22.
                                                        Dim rect As New Rectangle( _
                                                            Me.m_intMarginLeft, intY + Me.m_intMarginTop, _
                                                            intContentWidth - Me.m_intMarginLeft, intTextRowHeight)

                                                        ' Draw row background and text
                                                        If blnSelected Then
                                                            ' The selected fill spans the full row, margins
                                                            ' included, from x = 0 to the content width.
                                                            g.FillRectangle(sbSelectedBack, 0, intY, intContentWidth, intBarRowHeight)
                                                            g.DrawString(strText, Me.Font, sbSelectedText, rect, sf)
                                                        Else
                                                            ' Enabled, unselected rows get no fill, so BackColor
                                                            ' from the clear shows through.
                                                            If blnEnabled Then
                                                                g.DrawString(strText, Me.Font, sbNormalText, rect, sf)
                                                            Else
                                                                ' Rows below the control's height are still drawn,
                                                                ' but the bitmap clips them away.
                                                                g.FillRectangle(sbDisabledBack, 0, intY, intContentWidth, intBarRowHeight)
                                                                g.DrawString(strText, Me.Font, sbDisabledText, rect, sf)
                                                            End If
                                                        End If

                                                        ' Increment Y-position
                                                        intY += intBarRowHeight
                                                    Next

                                                    ' Draw right border (line)
                                                    g.DrawLine(p, Me.Width - 1, 0, Me.Width - 1, Me.Height)
                                                End Using
                                            End Using
                                        End Using
                                    End Using
                                End Using
                            End Using
                        End Using
                    End If
                End Using
            End If
        End Sub
#End Region

    End Class

    ''' <summary>
    ''' The drop-down in the designer lists the control's pages by name, with the current selection
    ''' highlighted.
    ''' </summary>
    Public Class MultiPaneControlSelectedPageEditor
        Inherits System.ComponentModel.Design.ObjectSelectorEditor

        ''' <summary>
        ''' Adds one node for each child page after the base editor has filled its default entries.
        ''' </summary>
        Protected Overrides Sub FillTreeWithData( _
            ByVal theSel As System.ComponentModel.Design.ObjectSelectorEditor.Selector, _
            ByVal theCtx As System.ComponentModel.ITypeDescriptorContext, _
            ByVal theProvider As System.IServiceProvider)

            ' The base fills the tree first, so the page nodes are added after its entries.
            MyBase.FillTreeWithData(theSel, theCtx, theProvider)

            ' add objects contained in MultiPaneControl.Controls collection:
            Dim ctrl As MultiPaneControl = CType(theCtx.Instance, MultiPaneControl)
            ' theCtx.Instance must be a MultiPaneControl; CType throws when it is any other type.
            Dim objChildControlNode As SelectorNode
            ' Children that are not MultiPanePage are skipped, so only pages can be chosen.
            For Each ctrlChild As Control In ctrl.Controls
                If TypeOf ctrlChild Is MultiPanePage Then
                    Dim page As MultiPanePage = CType(ctrlChild, MultiPanePage)
                    ' add contained items (only unique values !):
                    objChildControlNode = New SelectorNode(page.Name, page)
                    ' Each node shows the page's Name and carries the page itself as its value.
                    ' The node for the current SelectedPage becomes selected, so the list opens on
                    ' the present value.
                    theSel.Nodes.Add(objChildControlNode)
                    ' synchronize current selection:
                    If page Is ctrl.SelectedPage Then theSel.SelectedNode = objChildControlNode
                End If
            Next

        End Sub

    End Class
End Namespace
