' Draws a scrolling, bordered list of stock queries, one fixed-height row per query in the
' collection exposed through Queries. Changes to the collection resize the scroll range and
' repaint everything, while a change inside one query repaints only its row. OnPaint and the
' partial repaint both take row bounds from GetItemRectangle, so the rows drawn and the areas
' invalidated always agree. Each row shows the site name on the left and the search state or stock
' figure on the right.
Option Explicit On

Imports System.Windows.Forms
Imports System.Drawing
Imports System.Collections.Specialized

Public Class StockQueryListBox
    Inherits ScrollableControl

    ''' <summary>
    ''' Declared WithEvents so the two handlers below run whenever callers add, remove or change
    ''' queries through Queries.
    ''' </summary>
    Private WithEvents m_ppqcQueries As New PcsProductQueryCollection

    ''' <summary>
    ''' Full row pitch in pixels, margin included; with 2 pixels of margin on each side a drawn row
    ''' is 32 tall, and row 3 starts at y = 3 * 36 + 2 = 110.
    ''' </summary>
    Private m_intItemHeightTotal As Integer = 36
    Private m_intItemMargin As Integer = 2

    Public Sub New()
        DoubleBuffered = False
        ResizeRedraw = True

        ' There is no scroll range until the collection first changes; CollectionChanged then sets
        ' it from the row count.
        AutoScrollMinSize = New Size(0, 0)
    End Sub

    Private Sub m_ppqcQueries_CollectionChanged(sender As Object, e As Specialized.NotifyCollectionChangedEventArgs) Handles m_ppqcQueries.CollectionChanged
        ' Scroll height is rows times pitch, e.g. 10 queries give 360 pixels.
        AutoScrollMinSize = New Size(0, (m_ppqcQueries.Count * m_intItemHeightTotal))
        Invalidate()
    End Sub

    Private Sub m_ppqcQueries_ContainedItemChanged(sender As Object, e As ContainedItemChangedEventArgs) Handles m_ppqcQueries.ContainedItemChanged
        Dim intIndex As Integer = m_ppqcQueries.IndexOf(DirectCast(e.Item, PcsProductQuery))
        Dim rItem As Rectangle = GetItemRectangle(intIndex)
        ' Row bounds are in content coordinates and AutoScrollPosition.Y is zero or negative, so
        ' row 3 at y = 110 scrolled down by 50 is invalidated at y = 60.
        rItem.Offset(0, AutoScrollPosition.Y)
        Invalidate(rItem)
    End Sub

    Public ReadOnly Property Queries As PcsProductQueryCollection
        Get
            Return m_ppqcQueries
        End Get
    End Property

    Private Function GetItemRectangle(intIndex As Integer)
        ' While the vertical scroll bar shows, rows are narrowed by its width so right-aligned
        ' results stay visible.
        If VerticalScroll.Visible Then
            Return New Rectangle(m_intItemMargin,
                                 intIndex * m_intItemHeightTotal + m_intItemMargin,
                                 Me.Size.Width - SystemInformation.VerticalScrollBarWidth - m_intItemMargin * 2,
                                 m_intItemHeightTotal - (m_intItemMargin * 2))
        Else
            Return New Rectangle(m_intItemMargin,
                                 intIndex * m_intItemHeightTotal + m_intItemMargin,
                                 Me.Size.Width - m_intItemMargin * 2,
                                 m_intItemHeightTotal - (m_intItemMargin * 2))
        End If
    End Function

    Protected Overrides Sub OnPaintBackground(e As PaintEventArgs)
        ' leave blank to avoid background paint (reduces flicker)
    End Sub

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        ' Background painting is suppressed, so the surface is cleared here; the transform then
        ' lets rows be drawn at their unscrolled positions.
        e.Graphics.Clear(Color.White)
        e.Graphics.TranslateTransform(0, AutoScrollPosition.Y)

        For i As Integer = 0 To m_ppqcQueries.Count - 1
            DrawItem(e.Graphics, i, GetItemRectangle(i), m_ppqcQueries(i))
        Next
    End Sub

    Private Sub DrawItem(gGraphics As Graphics, intIndex As Integer, rBounds As Rectangle, ppqQuery As PcsProductQuery)
        Dim tffLabelTextFlags As TextFormatFlags = TextFormatFlags.VerticalCenter
        Dim tffResultTextFlags As TextFormatFlags = TextFormatFlags.VerticalCenter Or TextFormatFlags.Right

        ' Odd rows get a light gray fill and even rows white, giving alternating stripes.
        If (intIndex And 1) = 1 Then
            Using brsFill As New SolidBrush(Color.FromArgb(240, 240, 240))
                gGraphics.FillRectangle(brsFill, rBounds)
            End Using
        Else
            Using brsFill As New SolidBrush(Color.FromArgb(255, 255, 255))
                gGraphics.FillRectangle(brsFill, rBounds)
            End Using
        End If

        If DesignMode Then
            TextRenderer.DrawText(gGraphics, "StockQueryListBox", Me.Font, rBounds, Color.White, tffLabelTextFlags)
            Return
        End If

        ' Falls back to "This Store" when the query has no site or the site has no name.
        If (ppqQuery.Site IsNot Nothing) AndAlso (ppqQuery.Site.Name IsNot Nothing) Then
            TextRenderer.DrawText(gGraphics, ppqQuery.Site.Name, Me.Font, rBounds, Me.ForeColor, tffLabelTextFlags)
        Else
            TextRenderer.DrawText(gGraphics, "This Store", Me.Font, rBounds, Me.ForeColor, tffLabelTextFlags)
        End If

        Select Case ppqQuery.SearchState
            Case SearchStateEnum.NotStarted
                TextRenderer.DrawText(gGraphics, "Not Started", Me.Font, rBounds, Color.LightGray, tffResultTextFlags)
            Case SearchStateEnum.Searching
                TextRenderer.DrawText(gGraphics, "Searching...", Me.Font, rBounds, Color.Gray, tffResultTextFlags)
            Case SearchStateEnum.Complete
                ' Zero or negative stock shows "Out of stock" in dark red; otherwise 1234.5
                ' formats as "1,234.5 Kg", or as "Ea" for counted stock.
                If ppqQuery.SearchResult.WeightBased Then
                    If ppqQuery.SearchResult.Weight <= 0 Then
                        TextRenderer.DrawText(gGraphics, "Out of stock", Me.Font, rBounds, Color.DarkRed, tffResultTextFlags)
                    Else
                        TextRenderer.DrawText(gGraphics, ppqQuery.SearchResult.Weight.ToString("#,##0.###") & " Kg", Me.Font, rBounds, Me.ForeColor, tffResultTextFlags)
                    End If
                Else
                    If ppqQuery.SearchResult.Quantity <= 0 Then
                        TextRenderer.DrawText(gGraphics, "Out of stock", Me.Font, rBounds, Color.DarkRed, tffResultTextFlags)
                    Else
                        TextRenderer.DrawText(gGraphics, ppqQuery.SearchResult.Quantity.ToString("#,##0.###") & " Ea", Me.Font, rBounds, Me.ForeColor, tffResultTextFlags)
                    End If
                End If
            Case SearchStateEnum.Errored
                TextRenderer.DrawText(gGraphics, "Error", Me.Font, rBounds, Color.Red, tffResultTextFlags)
        End Select
    End Sub

    Const WS_EX_CONTROLPARENT As Integer = &H10000
    Const WS_EX_CLIENTEDGE As Integer = &H200
    Const WS_BORDER As Integer = &H800000

    Protected Overrides ReadOnly Property CreateParams() As CreateParams
        Get
            Dim cpToReturn As CreateParams = MyBase.CreateParams
            ' WS_EX_CONTROLPARENT lets dialog navigation reach child controls, the mask clears the
            ' &H200 client-edge bit, and WS_BORDER adds a single-line border.
            cpToReturn.ExStyle = cpToReturn.ExStyle Or WS_EX_CONTROLPARENT
            cpToReturn.ExStyle = cpToReturn.ExStyle And &HFFFFFDFF
            cpToReturn.Style = cpToReturn.Style Or WS_BORDER
            Return cpToReturn
        End Get
    End Property
End Class
