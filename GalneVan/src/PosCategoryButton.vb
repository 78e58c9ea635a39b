' Draws a selectable category tile for a point-of-sale screen and makes sibling tiles behave as a
' radio group. Assigning CategoryRow supplies the caption and the unselected colours. Checked
' chooses between those colours and the selected colours from Config, and it raises
' CheckedChanged. A left click unchecks every other PosCategoryButton in the same parent before
' checking this one, and each change repaints the tile through Invalidate.
Option Explicit On
Option Infer Off
Option Strict On

Imports System.ComponentModel
Imports System.Drawing.Drawing2D

<DefaultEvent("CheckedChanged")>
Public Class PosCategoryButton
    Inherits Control

    ''' <summary>
    ''' Raised on every assignment to Checked, even one that leaves the value unchanged. It carries
    ''' the new state and the category current at that moment.
    ''' </summary>
    Public Event CheckedChanged(ByVal sender As Object, ByVal e As CheckedChangedEventArgs)

    Private m_pcProductCategory As DbPcsProductCategory

    ''' <summary>
    ''' DbPcsProductCategory to display on this button
    ''' </summary>
    <Category("Data")>
    <Description("The DbPcsProductCategory object to display on this button.")>
    <DefaultValue(GetType(DbPcsProductCategory), Nothing)>
    Public Property CategoryRow() As DbPcsProductCategory
        Get
            Return m_pcProductCategory
        End Get
        Set(ByVal value As DbPcsProductCategory)
            ' Storing a new row only repaints, so Checked and its event are not touched.
            m_pcProductCategory = value
            Invalidate()
        End Set
    End Property

    Private m_blnChecked As Boolean = False

    ''' <summary>
    ''' True when this button is selected
    ''' </summary>
    <Category("Data")>
    <Description("True when this button is selected.")>
    <DefaultValue(False)>
    Public Property [Checked]() As Boolean
        Get
            Return m_blnChecked
        End Get
        Set(ByVal value As Boolean)
            m_blnChecked = value
            ' The event fires before the repaint is queued, so handlers run while the old
            ' appearance is still on screen.
            RaiseEvent CheckedChanged(Me, New CheckedChangedEventArgs(m_blnChecked, m_pcProductCategory))
            Invalidate()
        End Set
    End Property

    Public Sub New()
        DoubleBuffered = False
        ResizeRedraw = True
        SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        SetStyle(ControlStyles.UserPaint, True)
        SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
    End Sub

    Protected Overrides Sub OnMouseClick(e As MouseEventArgs)
        If (e.Button And MouseButtons.Left) <> 0 Then
            ' Siblings are cleared first, so listeners receive their False notifications before
            ' this button reports True. With no parent, only this button is checked.
            If Not Parent Is Nothing Then
                For Each c As Control In Parent.Controls
                    ' The c IsNot Me test keeps this button from being unchecked, and from raising
                    ' a False event, just before it is checked.
                    If (TypeOf c Is PosCategoryButton) AndAlso c IsNot Me Then
                        DirectCast(c, PosCategoryButton).Checked = False
                    End If
                Next
            End If
            Checked = True
        End If
    End Sub

    ''' <summary>
    ''' Overridden to suppress flicker
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        'do nothing
    End Sub

    ''' <summary>
    ''' On draw control
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        Dim colorBorder As Color = Color.Black
        ' Width and height are reduced by one because DrawRectangle covers width+1 by height+1
        ' pixels. For a 100x40 client the rectangle is 0,0,99,39, so the border lands on the last
        ' visible column and row.
        Dim rectFill As Rectangle = New Rectangle(0, 0, ClientSize.Width - 1, ClientSize.Height - 1)
        ' This local hides the control's own Text property, so the caption comes only from the
        ' category description, or is empty when there is no category.
        Dim Text As String
        If Me.m_pcProductCategory IsNot Nothing Then
            Text = Me.m_pcProductCategory.fldProductCategoryDescription
        Else
            Text = String.Empty
        End If
        Dim backColor As Color
        Dim foreColor As Color
        If m_blnChecked Then
            backColor = Config.PosButtonSelectedBackColor
            foreColor = Config.PosButtonSelectedForeColor
        Else
            backColor = NormalBackColor
            foreColor = NormalForeColor
        End If
        Using backBrush As New SolidBrush(backColor), foreBrush As New SolidBrush(foreColor), borderPen As New Pen(colorBorder)
            e.Graphics.FillRectangle(backBrush, rectFill)
            Using sf As New StringFormat
                sf.Alignment = StringAlignment.Center
                sf.LineAlignment = StringAlignment.Center
                ' Text is centred on both axes within the same rectangle as the fill, and text
                ' that does not fit is cut at a character boundary.
                sf.Trimming = StringTrimming.Character
                e.Graphics.DrawString(Text, Me.Font, foreBrush, rectFill, sf)
            End Using
            ' The border is drawn last so that neither the fill nor the text covers it.
            e.Graphics.DrawRectangle(borderPen, rectFill)
        End Using
    End Sub

    Private ReadOnly Property NormalForeColor() As Color
        Get
            If (Me.m_pcProductCategory IsNot Nothing) AndAlso (Not String.IsNullOrEmpty(Me.m_pcProductCategory.ProductCategoryForeColor)) Then
                ' The stored value is parsed as hexadecimal and OR-ed with &HFF000000 to force
                ' full opacity. For example, "1E90FF" parses to &H001E90FF and becomes &HFF1E90FF,
                ' an opaque colour with red 1E, green 90 and blue FF. A missing or empty value
                ' falls back to the system text colour.
                Return Color.FromArgb(Integer.Parse(Me.m_pcProductCategory.ProductCategoryForeColor, Globalization.NumberStyles.HexNumber) Or &HFF000000)
            Else
                Return Color.FromKnownColor(KnownColor.ControlText)
            End If
        End Get
    End Property

    Private ReadOnly Property NormalBackColor() As Color
        Get
            If (Me.m_pcProductCategory IsNot Nothing) AndAlso (Not String.IsNullOrEmpty(Me.m_pcProductCategory.ProductCategoryBackColor)) Then
                ' Uses the same parsing as NormalForeColor and falls back to the system control
                ' background when there is no category or colour.
                Return Color.FromArgb(Integer.Parse(Me.m_pcProductCategory.ProductCategoryBackColor, Globalization.NumberStyles.HexNumber) Or &HFF000000)
            Else
                Return Color.FromKnownColor(KnownColor.Control)
            End If
        End Get
    End Property

    ''' <summary>
    ''' A snapshot passed with CheckedChanged, holding the state and category as they were when the
    ''' event was raised.
    ''' </summary>
    Public Class CheckedChangedEventArgs
        Inherits EventArgs
        Private _Checked As Boolean
        Private _Category As DbPcsProductCategory

        Public ReadOnly Property Checked() As Boolean
            Get
                Return _Checked
            End Get
        End Property

        Public ReadOnly Property Category() As DbPcsProductCategory
            Get
                Return _Category
            End Get
        End Property

        Public Sub New(ByVal blnChecked As Boolean, ByVal pcCategory As DbPcsProductCategory)
            _Checked = blnChecked
            _Category = pcCategory
        End Sub
    End Class
End Class
