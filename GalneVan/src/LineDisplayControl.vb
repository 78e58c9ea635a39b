''' <summary>
''' Draws a fixed grid of character cells and lets callers set each cell's character through the
''' default indexer. Characters are held in a two-dimensional array indexed row first, which the
''' constructor and the DisplayWidth and DisplayHeight setters reallocate and fill with spaces, so
''' changing either dimension erases the current text. Each paint fills the client area with
''' BackColor, then draws every character centered in its cell and outlines the cell in GridColor.
''' The grid's pixel size comes only from the cell counts and cell sizes, never from the control's
''' own size.
''' </summary>
Public Class LineDisplayControl
    Inherits Control

    ''' <summary>
    ''' Indexed (row, column), and its bounds always match DisplayHeight by DisplayWidth once the
    ''' constructor or either dimension setter has run.
    ''' </summary>
    Private m_achrChars(,) As Char
    Private m_intDisplayWidth As Integer = 40
    <ComponentModel.DefaultValue(40)> _
    Public Property DisplayWidth() As Integer
        Get
            Return Me.m_intDisplayWidth
        End Get
        Set(ByVal Value As Integer)
            Me.m_intDisplayWidth = Value
            ' ReDim without Preserve discards every existing character and starts with null chars,
            ' which the loop below replaces with spaces; this setter does not invalidate, so the
            ' blanked grid only shows at the next repaint.
            ReDim Me.m_achrChars(Me.m_intDisplayHeight - 1, Me.m_intDisplayWidth - 1)

            For intWidth As Integer = 0 To Me.m_intDisplayWidth - 1
                For intHeight As Integer = 0 To Me.m_intDisplayHeight - 1
                    Me.m_achrChars(intHeight, intWidth) = " "c
                Next
            Next
        End Set
    End Property

    Private m_intDisplayHeight As Integer = 2
    <ComponentModel.DefaultValue(2)> _
    Public Property DisplayHeight() As Integer
        Get
            Return Me.m_intDisplayHeight
        End Get
        Set(ByVal Value As Integer)
            Me.m_intDisplayHeight = Value
            ' Same reallocation as in DisplayWidth, with the same loss of existing text.
            ReDim Me.m_achrChars(Me.m_intDisplayHeight - 1, Me.m_intDisplayWidth - 1)

            For intWidth As Integer = 0 To Me.m_intDisplayWidth - 1
                For intHeight As Integer = 0 To Me.m_intDisplayHeight - 1
                    Me.m_achrChars(intHeight, intWidth) = " "c
                Next
            Next
        End Set
    End Property

    ''' <summary>
    ''' Takes x as column and y as row and swaps them to index the row-first array, so Cell(3, 1) is
    ''' the fourth character of the second line; coordinates outside the grid raise the array's
    ''' index exception, and each set repaints the whole control.
    ''' </summary>
    <ComponentModel.Browsable(False)> _
    Default Public Property Cell(ByVal intX As Integer, ByVal intY As Integer) As Char
        Get
            Return Me.m_achrChars(intY, intX)
        End Get
        Set(ByVal Value As Char)
            Me.m_achrChars(intY, intX) = Value
            Me.Invalidate()
        End Set
    End Property

    Private m_intCellWidth As Integer = 18
    <ComponentModel.DefaultValue(18)> _
    Public Property CellWidth() As Integer
        Get
            Return Me.m_intCellWidth
        End Get
        Set(ByVal Value As Integer)
            Me.m_intCellWidth = Value
            Me.Invalidate()
        End Set
    End Property

    Private m_intCellHeight As Integer = 18
    <ComponentModel.DefaultValue(18)> _
    Public Property CellHeight() As Integer
        Get
            Return Me.m_intCellHeight
        End Get
        Set(ByVal Value As Integer)
            Me.m_intCellHeight = Value
            Me.Invalidate()
        End Set
    End Property

    Private m_cGridColor As Color = Color.DarkGreen
    <ComponentModel.DefaultValue(GetType(Color), "DarkGreen")> _
    Public Property GridColor() As Color
        Get
            Return Me.m_cGridColor
        End Get
        Set(ByVal Value As Color)
            Me.m_cGridColor = Value
            Me.Invalidate()
        End Set
    End Property

    Public Sub New()
        MyBase.New()
        ' The later SetStyle call turns OptimizedDoubleBuffer back on, so painting still goes
        ' through a buffer; ResizeRedraw makes any size change repaint the whole surface.
        Me.DoubleBuffered = False
        Me.ResizeRedraw = True
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        Me.SetStyle(ControlStyles.UserPaint, True)
        Me.SetStyle(ControlStyles.OptimizedDoubleBuffer, True)

        ReDim Me.m_achrChars(Me.m_intDisplayHeight - 1, Me.m_intDisplayWidth - 1)

        For intWidth As Integer = 0 To Me.m_intDisplayWidth - 1
            For intHeight As Integer = 0 To Me.m_intDisplayHeight - 1
                Me.m_achrChars(intHeight, intWidth) = " "c
            Next
        Next
    End Sub

    ''' <summary>
    ''' OnPaint already fills the whole client area with BackColor, so a base background paint would
    ''' only be drawn over.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        'Do NOT call the base implementation, which would clear the background
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim x As Integer
        Dim y As Integer
        Dim intX As Integer
        Dim intY As Integer

        Using sbBack As New SolidBrush(Me.BackColor), sbFore As New SolidBrush(Me.ForeColor), oGridPen As New Pen(Me.m_cGridColor), sfCellFormat As New StringFormat
            sfCellFormat.Alignment = StringAlignment.Center
            sfCellFormat.LineAlignment = StringAlignment.Center
            sfCellFormat.Trimming = StringTrimming.Character

            e.Graphics.FillRectangle(sbBack, New Rectangle(0, 0, Me.ClientSize.Width, Me.ClientSize.Height))

            ' Cell (x, y) starts at (x * CellWidth, y * CellHeight); with the defaults, 40 by 2
            ' cells of 18 pixels cover 720 by 36 pixels, and anything beyond the client area is
            ' clipped.
            For x = 0 To Me.m_intDisplayWidth - 1
                intX = x * Me.m_intCellWidth
                For y = 0 To Me.m_intDisplayHeight - 1
                    intY = y * Me.m_intCellHeight
                    e.Graphics.DrawString(Me.m_achrChars(y, x), Me.Font, sbFore, New Rectangle(intX, intY, Me.m_intCellWidth, Me.m_intCellHeight), sfCellFormat)
                    e.Graphics.DrawRectangle(oGridPen, New Rectangle(intX, intY, Me.m_intCellWidth, Me.m_intCellHeight))
                Next
            Next
        End Using
    End Sub

End Class
