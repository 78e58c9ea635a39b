' Lays text out on a fixed-size grid of characters and hands the grid back as one string per row.
' Each Composit call wraps the text, by words or by characters, inside a temporary grid the size
' of the target rectangle. It aligns each line to the top or bottom and to the left, centre or
' right, then copies that grid onto the main one with clipping. During copies a cell holding
' character 0 counts as transparent, so text drawn without an opaque background leaves existing
' cells visible. BlitBuffer uses the same rule to stack whole buffers.
Option Strict On
Option Explicit On
Option Infer Off

Imports System.Drawing

''' <summary>
''' Friend keeps the module and its nested types inside this assembly, and module members can be
''' used without the module name.
''' </summary>
Friend Module modTextCompositing

#Region "Public Enums"

    ''' <summary>
    ''' Top values fill rows from the first row down, taking text from its start. Bottom values fill
    ''' rows from the last row up, taking text from its end. Left, Center and Right set where each
    ''' line sits within the rectangle's width.
    ''' </summary>
    Public Enum CompositingTextAlign
        TopLeft
        TopCenter
        TopRight
        BottomLeft
        BottomCenter
        BottomRight
    End Enum

    ''' <summary>
    ''' Bit values that may be combined with Or, and each full Composit overload tests them
    ''' separately with And.
    ''' </summary>
    <Flags()> Public Enum CompositingFlags As Integer
        None = 0
        ''' <summary>
        ''' Cuts the text every rectangle-width characters, through words and spaces alike, and
        ''' overrides DontTrim.
        ''' </summary>
        SplitOnCharacterBoundaries = 1
        ''' <summary>
        ''' Fills the whole target rectangle with spaces, so cells the text does not cover are
        ''' blanked instead of left showing through.
        ''' </summary>
        OpaqueBackground = 2
        ''' <summary>
        ''' Keeps leading and trailing whitespace on each word-wrapped line, such as the spaces that
        ''' empty words from doubled spaces produce, and counts it when aligning.
        ''' </summary>
        DontTrim = 4
    End Enum

#End Region

#Region "Public Classes"

    ''' <summary>
    ''' Owns a width-by-height character grid that starts filled with spaces. The drawing methods
    ''' clip positions to this grid, so anything outside it is dropped rather than indexed.
    ''' </summary>
    Public Class CompositingBuffer

#Region "Instance Variables"

        ''' <summary>
        ''' Indexed (x, y): the first index is the column and the second is the row.
        ''' </summary>
        Private m_achrBuffer As Char(,)
        ''' <summary>
        ''' Width and Height are set only in the constructor, and no method reassigns them or the
        ''' array afterwards.
        ''' </summary>
        Private m_intWidth As Integer
        Private m_intHeight As Integer

#End Region

#Region "Accessors"

        ''' <summary>
        ''' Returns the live array, not a copy, so writes through it change this buffer directly;
        ''' BlitBuffer reads another buffer's cells this way.
        ''' </summary>
        Public Overloads ReadOnly Property Buffer() As Char(,)
            Get
                Return m_achrBuffer
            End Get
        End Property

        Public ReadOnly Property Width() As Integer
            Get
                Return m_intWidth
            End Get
        End Property

        Public ReadOnly Property Height() As Integer
            Get
                Return m_intHeight
            End Get
        End Property

#End Region

#Region "Constructors"

        ''' <summary>
        ''' Starts with every cell a space, so GetLines returns blank rows before anything is drawn.
        ''' CreateBuffer clamps negative sizes, so these give an empty grid.
        ''' </summary>
        Public Sub New(intWidth As Integer, intHeight As Integer)
            m_intWidth = intWidth
            m_intHeight = intHeight
            m_achrBuffer = CType(CreateBuffer(m_intWidth, m_intHeight, " "c), Char(,))
        End Sub

#End Region

#Region "Public Methods"

        ''' <summary>
        ''' Walks row by row and joins the Width cells of each row from left to right. The result
        ''' holds Height strings of Width characters each; a 3 by 2 buffer yields two 3-character
        ''' strings.
        ''' </summary>
        Public Function GetLines() As List(Of String)
            Dim x As Integer
            Dim y As Integer
            Dim strLine As String
            Dim lstLines As New List(Of String)
            For y = 0 To m_intHeight - 1
                strLine = ""
                For x = 0 To m_intWidth - 1
                    strLine &= m_achrBuffer(x, y)
                Next
                lstLines.Add(strLine)
            Next
            Return lstLines
        End Function

#Region "Composit from String"

        ''' <summary>
        ''' These overloads fill in any omitted argument with a default: the whole buffer as the
        ''' rectangle, TopLeft alignment or no flags. They then call the full version.
        ''' </summary>
        Public Overloads Sub Composit(strString As String)
            Composit(strString, New Rectangle(0, 0, m_intWidth, m_intHeight), CompositingTextAlign.TopLeft, CompositingFlags.None)
        End Sub

        Public Overloads Sub Composit(strString As String, ctaTextAlign As CompositingTextAlign)
            Composit(strString, New Rectangle(0, 0, m_intWidth, m_intHeight), ctaTextAlign, CompositingFlags.None)
        End Sub

        Public Overloads Sub Composit(strString As String, cfFlags As CompositingFlags)
            Composit(strString, New Rectangle(0, 0, m_intWidth, m_intHeight), CompositingTextAlign.TopLeft, cfFlags)
        End Sub

        Public Overloads Sub Composit(strString As String, ctaTextAlign As CompositingTextAlign, cfFlags As CompositingFlags)
            Composit(strString, New Rectangle(0, 0, m_intWidth, m_intHeight), ctaTextAlign, cfFlags)
        End Sub

        Public Overloads Sub Composit(strString As String, rBounds As Rectangle)
            Composit(strString, rBounds, CompositingTextAlign.TopLeft, CompositingFlags.None)
        End Sub

        Public Overloads Sub Composit(strString As String, rBounds As Rectangle, ctaTextAlign As CompositingTextAlign)
            Composit(strString, rBounds, ctaTextAlign, CompositingFlags.None)
        End Sub

        Public Overloads Sub Composit(strString As String, rBounds As Rectangle, cfFlags As CompositingFlags)
            Composit(strString, rBounds, CompositingTextAlign.TopLeft, cfFlags)
        End Sub

        ''' <summary>
        ''' Lays the string out inside rBounds and merges it onto the buffer. A rectangle wholly
        ''' outside the buffer is ignored. A rectangle partly outside is still wrapped at its own
        ''' full width and height and only then clipped by Blit, so text falling off the edge is
        ''' lost, not reflowed.
        ''' </summary>
        Public Overloads Sub Composit(strString As String, rBounds As Rectangle, ctaTextAlign As CompositingTextAlign, cfFlags As CompositingFlags)
            If rBounds.X + rBounds.Width <= 0 OrElse rBounds.X >= m_intWidth OrElse _
                    rBounds.Y + rBounds.Height <= 0 OrElse rBounds.Y >= m_intHeight Then Exit Sub
            Dim achrText As Char(,)
            ' Space cells make the whole rectangle overwrite the buffer. Nothing gives character 0
            ' cells, which Blit skips, so only drawn characters replace what is already there.
            If (cfFlags And CompositingFlags.OpaqueBackground) = CompositingFlags.OpaqueBackground Then
                achrText = CType(CreateBuffer(rBounds.Width, rBounds.Height, " "c), Char(,))
            Else
                achrText = CType(CreateBuffer(rBounds.Width, rBounds.Height, Nothing), Char(,))
            End If
            ' Character splitting takes precedence, so DontTrim has no effect when both flags are
            ' set.
            If (cfFlags And CompositingFlags.SplitOnCharacterBoundaries) = CompositingFlags.SplitOnCharacterBoundaries Then
                CompositChars(achrText, rBounds.Width, rBounds.Height, strString.ToCharArray, ctaTextAlign)
            Else
                If (cfFlags And CompositingFlags.DontTrim) = CompositingFlags.DontTrim Then
                    ' Splitting on single spaces turns two adjacent spaces into an empty word.
                    ' That word still costs one separator when a line is measured, which
                    ' reproduces the double space when the line is joined.
                    CompositWords(achrText, rBounds.Width, rBounds.Height, strString.Split(" "c), True, ctaTextAlign)
                Else
                    CompositWords(achrText, rBounds.Width, rBounds.Height, strString.Split(" "c), False, ctaTextAlign)
                End If
            End If
            ' Blit clips the rectangle to the buffer and skips character 0 cells.
            Blit(achrText, rBounds.X, rBounds.Y, rBounds.Width, rBounds.Height)
        End Sub

#End Region

#Region "Composit from List(Of String)"

        Public Overloads Sub Composit(lstWords As List(Of String))
            Composit(lstWords, New Rectangle(0, 0, m_intWidth, m_intHeight), CompositingTextAlign.TopLeft, CompositingFlags.None)
        End Sub

        Public Overloads Sub Composit(lstWords As List(Of String), ctaTextAlign As CompositingTextAlign)
            Composit(lstWords, New Rectangle(0, 0, m_intWidth, m_intHeight), ctaTextAlign, CompositingFlags.None)
        End Sub

        Public Overloads Sub Composit(lstWords As List(Of String), cfFlags As CompositingFlags)
            Composit(lstWords, New Rectangle(0, 0, m_intWidth, m_intHeight), CompositingTextAlign.TopLeft, cfFlags)
        End Sub

        Public Overloads Sub Composit(lstWords As List(Of String), ctaTextAlign As CompositingTextAlign, cfFlags As CompositingFlags)
            Composit(lstWords, New Rectangle(0, 0, m_intWidth, m_intHeight), ctaTextAlign, cfFlags)
        End Sub

        Public Overloads Sub Composit(lstWords As List(Of String), rBounds As Rectangle)
            Composit(lstWords, rBounds, CompositingTextAlign.TopLeft, CompositingFlags.None)
        End Sub

        Public Overloads Sub Composit(lstWords As List(Of String), rBounds As Rectangle, ctaTextAlign As CompositingTextAlign)
            Composit(lstWords, rBounds, ctaTextAlign, CompositingFlags.None)
        End Sub

        Public Overloads Sub Composit(lstWords As List(Of String), rBounds As Rectangle, cfFlags As CompositingFlags)
            Composit(lstWords, rBounds, CompositingTextAlign.TopLeft, cfFlags)
        End Sub

        ''' <summary>
        ''' Works like the string version, except each list entry is one unbreakable word that may
        ''' itself contain spaces. Only character splitting first joins the entries with single
        ''' spaces.
        ''' </summary>
        Public Overloads Sub Composit(lstWords As List(Of String), rBounds As Rectangle, ctaTextAlign As CompositingTextAlign, cfFlags As CompositingFlags)
            If rBounds.X + rBounds.Width <= 0 OrElse rBounds.X >= m_intWidth OrElse
                    rBounds.Y + rBounds.Height <= 0 OrElse rBounds.Y >= m_intHeight Then Exit Sub
            Dim achrText As Char(,)
            If (cfFlags And CompositingFlags.OpaqueBackground) = CompositingFlags.OpaqueBackground Then
                achrText = CType(CreateBuffer(rBounds.Width, rBounds.Height, " "c), Char(,))
            Else
                achrText = CType(CreateBuffer(rBounds.Width, rBounds.Height, Nothing), Char(,))
            End If
            If (cfFlags And CompositingFlags.SplitOnCharacterBoundaries) = CompositingFlags.SplitOnCharacterBoundaries Then
                CompositChars(achrText, rBounds.Width, rBounds.Height, String.Join(" ", lstWords.ToArray).ToCharArray, ctaTextAlign)
            Else
                If (cfFlags And CompositingFlags.DontTrim) = CompositingFlags.DontTrim Then
                    CompositWords(achrText, rBounds.Width, rBounds.Height, lstWords.ToArray, True, ctaTextAlign)
                Else
                    CompositWords(achrText, rBounds.Width, rBounds.Height, lstWords.ToArray, False, ctaTextAlign)
                End If
            End If
            Blit(achrText, rBounds.X, rBounds.Y, rBounds.Width, rBounds.Height)
        End Sub

#End Region

        ''' <summary>
        ''' Copies another buffer onto this one with its top-left corner at (intLocX, intLocY),
        ''' clipping whatever falls outside and skipping character 0 cells. A buffer made by the
        ''' constructor starts as spaces, so its blank cells do overwrite unless character 0 was
        ''' written into it through Buffer.
        ''' </summary>
        Public Sub BlitBuffer(cbBuffer As CompositingBuffer, intLocX As Integer, intLocY As Integer)
            If intLocX + cbBuffer.Width <= 0 OrElse intLocX >= m_intWidth OrElse _
                    intLocY + cbBuffer.Height <= 0 OrElse intLocY >= m_intHeight Then Exit Sub
            ' A negative position skips the source's leading columns or rows. Example: a 4-wide
            ' source at x = -1 on a 10-wide buffer gives source column 1, target column 0 and
            ' width min(3, 10) = 3. At x = 8 it gives width min(4, 2) = 2.
            Dim intSourceBuffX As Integer = Math.Max(-intLocX, 0)
            Dim intSourceBuffY As Integer = Math.Max(-intLocY, 0)
            Dim intTargetBuffX As Integer = Math.Max(intLocX, 0)
            Dim intTargetBuffY As Integer = Math.Max(intLocY, 0)
            Dim intWidth As Integer = Math.Min(cbBuffer.Width - intSourceBuffX, m_intWidth - intTargetBuffX)
            Dim intHeight As Integer = Math.Min(cbBuffer.Height - intSourceBuffY, m_intHeight - intTargetBuffY)
            Dim x As Integer
            Dim y As Integer
            Dim chrChar As Char
            Dim achrText As Char(,) = cbBuffer.Buffer
            For y = 0 To intHeight - 1
                For x = 0 To intWidth - 1
                    chrChar = achrText(x + intSourceBuffX, y + intSourceBuffY)
                    ' Character 0 marks a transparent cell, so the target keeps its existing
                    ' character.
                    If Asc(chrChar) = 0 Then Continue For
                    m_achrBuffer(x + intTargetBuffX, y + intTargetBuffY) = chrChar
                Next
            Next
        End Sub

#End Region

#Region "Private Methods"

        ''' <summary>
        ''' Fills the rectangle row by row with whole words. For top alignments x is the index of
        ''' the next unplaced word. For bottom alignments x is one past the last unplaced word, and
        ''' rows fill upward. Each RenderLineOfWords call uses at least one word, so both loops end.
        ''' Words that do not fit in the height are dropped: the trailing ones for top alignment,
        ''' the leading ones for bottom alignment.
        ''' </summary>
        Private Sub CompositWords(achrBuffer As Char(,), intBufferWidth As Integer, intBufferHeight As Integer, _
                                  astrWords As String(), blnDontTrim As Boolean, ctaTextAlign As CompositingTextAlign)
            Dim x As Integer
            Dim y As Integer
            Select Case ctaTextAlign
                Case CompositingTextAlign.TopLeft, CompositingTextAlign.TopCenter, CompositingTextAlign.TopRight
                    x = 0
                    y = 0
                    Do Until y > intBufferHeight - 1 Or x >= astrWords.Length
                        x += RenderLineOfWords(achrBuffer, intBufferWidth, intBufferHeight, astrWords, x, y, blnDontTrim, ctaTextAlign)
                        y += 1
                    Loop
                Case CompositingTextAlign.BottomLeft, CompositingTextAlign.BottomCenter, CompositingTextAlign.BottomRight
                    x = astrWords.Length
                    y = intBufferHeight - 1
                    Do Until y < 0 Or x <= 0
                        x -= RenderLineOfWords(achrBuffer, intBufferWidth, intBufferHeight, astrWords, x, y, blnDontTrim, ctaTextAlign)
                        y -= 1
                    Loop
            End Select
        End Sub

        ''' <summary>
        ''' Uses the same row-by-row scheme as CompositWords but takes chunks of at most
        ''' intBufferWidth characters. With bottom alignment the chunks are measured from the end:
        ''' 25 characters in a 10-wide rectangle put characters 15 to 24 on the last row, 5 to 14
        ''' above it and 0 to 4 on top.
        ''' </summary>
        Private Sub CompositChars(achrBuffer As Char(,), intBufferWidth As Integer, intBufferHeight As Integer, _
                                  achrChars As Char(), ctaTextAlign As CompositingTextAlign)
            Dim x As Integer
            Dim y As Integer
            Select Case ctaTextAlign
                Case CompositingTextAlign.TopLeft, CompositingTextAlign.TopCenter, CompositingTextAlign.TopRight
                    x = 0
                    y = 0
                    Do Until y > intBufferHeight - 1 Or x >= achrChars.Length
                        x += RenderLineOfChars(achrBuffer, intBufferWidth, intBufferHeight, New String(achrChars), x, y, ctaTextAlign)

                        y += 1
                    Loop
                Case CompositingTextAlign.BottomLeft, CompositingTextAlign.BottomCenter, CompositingTextAlign.BottomRight
                    x = achrChars.Length
                    y = intBufferHeight - 1
                    ' When x reaches 0, RenderLineOfChars draws nothing and returns 1. That takes
                    ' x below zero and ends the loop, and empty input does the same on the bottom
                    ' row.
                    Do Until y < 0 Or x < 0
                        x -= RenderLineOfChars(achrBuffer, intBufferWidth, intBufferHeight, New String(achrChars), x, y, ctaTextAlign)
                        y -= 1
                    Loop
            End Select
        End Sub

        ''' <summary>
        ''' Measures how many words fit in one row, draws them joined by single spaces at the chosen
        ''' alignment and returns the count used. Example, the words the quick brown fox in width
        ''' 10: top alignment gives the quick (3 + 1 + 5 = 9, while adding brown makes 15), then
        ''' brown fox. Bottom alignment puts brown fox on the last row and the quick above it.
        ''' </summary>
        Private Function RenderLineOfWords(achrBuffer As Char(,), intBufferWidth As Integer, intBufferHeight As Integer, astrWords As String(), intWordStartIndex As Integer, intLine As Integer, blnDontTrim As Boolean, ctaTextAlign As CompositingTextAlign) As Integer
            Dim x As Integer
            Dim intLineLength As Integer = 0
            Dim intRenderedLength As Integer = 0
            Dim intWordsRendered As Integer = 0
            Dim strWordGroup As String
            Select Case ctaTextAlign
                Case CompositingTextAlign.TopLeft, CompositingTextAlign.TopCenter, CompositingTextAlign.TopRight
                    For x = intWordStartIndex To astrWords.Length - 1
                        ' Each word after the first adds one for its separating space, so the
                        ' total matches the length of the joined line.
                        If x = intWordStartIndex Then intLineLength += astrWords(x).Length Else intLineLength += 1 + astrWords(x).Length
                        ' The word that would pass the width ends this line and is left for the
                        ' next one.
                        If intLineLength > intBufferWidth Then Exit For
                        intRenderedLength = intLineLength
                        intWordsRendered += 1
                    Next
                Case CompositingTextAlign.BottomLeft, CompositingTextAlign.BottomCenter, CompositingTextAlign.BottomRight
                    For x = intWordStartIndex - 1 To 0 Step -1
                        If x = intWordStartIndex - 1 Then intLineLength += astrWords(x).Length Else intLineLength += 1 + astrWords(x).Length
                        If intLineLength > intBufferWidth Then Exit For
                        intRenderedLength = intLineLength
                        ' Moving the start index back for each fitted word leaves it on the line's
                        ' first word, which the Join below starts from.
                        intWordStartIndex -= 1
                        intWordsRendered += 1
                    Next
                    ' When not even the nearest word fits, the start index still steps back over
                    ' it so that word is placed alone on this row.
                    If intWordsRendered = 0 Then intWordStartIndex -= 1
            End Select
            ' Forcing at least one word keeps the callers' loops advancing. A line longer than the
            ' row is drawn from column 0 under every alignment and cut off at the right edge.
            If intWordsRendered = 0 Then intWordsRendered = 1

            If blnDontTrim = True Then
                strWordGroup = String.Join(" ", astrWords, intWordStartIndex, intWordsRendered)
            Else
                ' Trimming removes leading and trailing whitespace, such as spaces added by empty
                ' words, before the line is aligned.
                strWordGroup = String.Join(" ", astrWords, intWordStartIndex, intWordsRendered).Trim
            End If
            ' Alignment uses the final string's length capped at the row width, not the measured
            ' total.
            intRenderedLength = Math.Min(strWordGroup.Length, intBufferWidth)

            Select Case ctaTextAlign
                Case CompositingTextAlign.TopLeft, CompositingTextAlign.BottomLeft
                    RenderString(achrBuffer, intBufferWidth, intBufferHeight, strWordGroup, 0, intLine)
                Case CompositingTextAlign.TopCenter, CompositingTextAlign.BottomCenter
                    ' CInt rounds halves to even. In width 10, a 3-character line starts at column
                    ' 4 (3.5 rounds up) and a 5-character line starts at column 2 (2.5 rounds
                    ' down).
                    RenderString(achrBuffer, intBufferWidth, intBufferHeight, strWordGroup, CInt((intBufferWidth - intRenderedLength) / 2), intLine)
                Case CompositingTextAlign.TopRight, CompositingTextAlign.BottomRight
                    ' Puts the last character in the last column: 3 characters in width 10 occupy
                    ' columns 7 to 9.
                    RenderString(achrBuffer, intBufferWidth, intBufferHeight, strWordGroup, intBufferWidth - intRenderedLength, intLine)
            End Select
            Return intWordsRendered
        End Function

        ''' <summary>
        ''' Draws one chunk of up to intBufferWidth characters and returns how many it used. Top
        ''' alignments take characters forward from intCharStartIndex. Bottom alignments take the
        ''' characters just before it, so the index is first moved back by the chunk length.
        ''' </summary>
        Private Function RenderLineOfChars(achrBuffer As Char(,), intBufferWidth As Integer, intBufferHeight As Integer, strInput As String, intCharStartIndex As Integer, intLine As Integer, ctaTextAlign As CompositingTextAlign) As Integer
            Dim intLength As Integer
            Select Case ctaTextAlign
                Case CompositingTextAlign.TopLeft, CompositingTextAlign.TopCenter, CompositingTextAlign.TopRight
                    intLength = Math.Min(strInput.Length - intCharStartIndex, intBufferWidth)
                Case CompositingTextAlign.BottomLeft, CompositingTextAlign.BottomCenter, CompositingTextAlign.BottomRight
                    intLength = Math.Min(intCharStartIndex, intBufferWidth)
                    intCharStartIndex -= intLength
            End Select
            Dim strOutput As String
            If intLength > 0 Then
                strOutput = strInput.Substring(intCharStartIndex, intLength)
                Select Case ctaTextAlign
                    Case CompositingTextAlign.TopLeft, CompositingTextAlign.BottomLeft
                        RenderString(achrBuffer, intBufferWidth, intBufferHeight, strOutput, 0, intLine)
                    Case CompositingTextAlign.TopCenter, CompositingTextAlign.BottomCenter
                        RenderString(achrBuffer, intBufferWidth, intBufferHeight, strOutput, CInt((intBufferWidth - strOutput.Length) / 2), intLine)
                    Case CompositingTextAlign.TopRight, CompositingTextAlign.BottomRight
                        RenderString(achrBuffer, intBufferWidth, intBufferHeight, strOutput, intBufferWidth - strOutput.Length, intLine)
                End Select
                Return intLength
            Else
                ' Returning 1 when nothing is left still moves the caller's index, so its loop
                ' ends.
                Return 1
            End If
        End Function

        ''' <summary>
        ''' Builds a (width, height) Char array with every cell set to chrDefault, and Nothing gives
        ''' character 0, the transparent value. Each size is clamped to zero, so a negative size
        ''' yields an empty array instead of failing. The array is returned as Object, so callers
        ''' cast it back with CType.
        ''' </summary>
        Private Function CreateBuffer(intWidth As Integer, intHeight As Integer, chrDefault As Char) As Object
            Dim x As Integer
            Dim y As Integer
            Dim achrBuffer(Math.Max(intWidth, 0) - 1, Math.Max(intHeight, 0) - 1) As Char
            For y = 0 To intHeight - 1
                For x = 0 To intWidth - 1
                    achrBuffer(x, y) = chrDefault
                Next
            Next
            Return achrBuffer
        End Function

        ''' <summary>
        ''' Writes a string into one row starting at column intLocX and drops characters past the
        ''' right edge. It does nothing if the row is outside the buffer. The callers here always
        ''' pass a column of zero or more, so in a 10-wide row, 4 characters at column 8 write only
        ''' the first two.
        ''' </summary>
        Private Sub RenderString(achrBuffer As Char(,), intBufferWidth As Integer, intBufferHeight As Integer, strString As String, intLocX As Integer, intLocY As Integer)
            If intLocX + strString.Length <= 0 OrElse intLocX >= intBufferWidth OrElse
                    intLocY < 0 OrElse intLocY >= intBufferHeight Then Exit Sub
            Dim x As Integer
            Dim intSourceX As Integer = Math.Max(-intLocX, 0)
            Dim intTargetX As Integer = Math.Max(intLocX, 0)
            For x = 0 To Math.Min(strString.Length - intSourceX, intBufferWidth - intLocX) - 1
                achrBuffer(x + intTargetX, intLocY) = strString.Chars(x + intSourceX)
            Next
        End Sub

        ''' <summary>
        ''' Copies a width-by-height temporary grid onto the buffer at (intLocX, intLocY), with the
        ''' same clipping as BlitBuffer. Example: an 8-wide grid at x = -3 on a 20-wide buffer
        ''' copies its columns 3 to 7 into columns 0 to 4.
        ''' </summary>
        Private Sub Blit(achrBuffer As Char(,), intLocX As Integer, intLocY As Integer, intWidth As Integer, intHeight As Integer)
            If intLocX + intWidth <= 0 OrElse intLocX >= m_intWidth OrElse _
                    intLocY + intHeight <= 0 OrElse intLocY >= m_intHeight Then Exit Sub
            Dim intSourceBuffX As Integer = Math.Max(-intLocX, 0)
            Dim intSourceBuffY As Integer = Math.Max(-intLocY, 0)
            Dim intTargetBuffX As Integer = Math.Max(intLocX, 0)
            Dim intTargetBuffY As Integer = Math.Max(intLocY, 0)
            Dim intTrueWidth As Integer = Math.Min(intWidth - intSourceBuffX, m_intWidth - intTargetBuffX)
            Dim x As Integer
            Dim y As Integer
            Dim chrChar As Char
            For y = 0 To Math.Min(intHeight - intSourceBuffY, m_intHeight - intTargetBuffY) - 1
                For x = 0 To intTrueWidth - 1
                    chrChar = achrBuffer(x + intSourceBuffX, y + intSourceBuffY)
                    ' Character 0 cells, left where no text was drawn on a non-opaque background,
                    ' keep the buffer's existing character.
                    If Asc(chrChar) = 0 Then Continue For
                    m_achrBuffer(x + intTargetBuffX, y + intTargetBuffY) = chrChar
                Next
            Next
        End Sub

#End Region

    End Class

#End Region

End Module
