''' <summary>
''' Supplies text-layout functions that a receipt stylesheet calls as an extension object, laying
''' out fixed-width character lines. The width and weight decimal places come from the constructor.
''' SetDocumentWidth can change the width partway through a transform and returns an empty string,
''' so calling it adds no output. Functions that produce whole lines end each one with a carriage
''' return, which ReceiptProcessor later splits on. The three block-text functions wrap words by
''' calling MakeLine repeatedly; it advances a shared word index and reports whether words remain.
''' </summary>
Public Class clsXsltTextExtensions
    Private m_intDocumentWidth As Integer
    Private m_intWeightDecimalPlaces As Integer

    Public Sub New(intDocumentWidth As Integer, intWeightDecimalPlaces As Integer)
        m_intDocumentWidth = intDocumentWidth
        m_intWeightDecimalPlaces = intWeightDecimalPlaces
    End Sub

    Public Function SetDocumentWidth(intWidth As Integer) As String
        m_intDocumentWidth = intWidth
        Return ""
    End Function

    ''' <summary>
    ''' Width 5 gives "-----" followed by a carriage return.
    ''' </summary>
    Public Function HorizontalLine() As String
        Return New String("-"c, m_intDocumentWidth) & vbCr
    End Function

    Public Function Padding(intLength As Integer) As String
        Return New String(" "c, intLength)
    End Function

    Public Function CenterAlignText(strText As String) As String
        Dim intLeftSpaces As Integer

        intLeftSpaces = m_intDocumentWidth - strText.Length
        ' Text wider than the document keeps its first width characters and gets no padding.
        If intLeftSpaces < 0 Then
            Return strText.Substring(0, m_intDocumentWidth)
        Else
            ' Pads only on the left. Integer / gives a Double that is rounded to even on
            ' conversion, so width 40 with 11 characters gives 29 / 2 = 14.5, rounded to 14
            ' spaces.
            Return New String(" "c, intLeftSpaces / 2) & strText
        End If
    End Function

    ''' <summary>
    ''' Aligns text and pads or truncates depending on length.
    ''' </summary>
    ''' <param name="strText">The text to display</param>
    ''' <param name="intDisplayWidth">The total width the text should occupy including padding</param>
    ''' <param name="intAlign">0 = left, 1 = center, 2 = right</param>
    Public Function FixAlignText(strText As String, intDisplayWidth As Integer, intAlign As Integer) As String
        Dim intLeftSpaceSide As Integer
        Dim intRightSpaceSide As Integer

        ' Cases 0 to 2 return exactly intDisplayWidth characters, or an empty string for a width
        ' of zero or less.
        Select Case intAlign
            Case 0 'left
                If intDisplayWidth > 0 Then
                    If strText.Length > intDisplayWidth Then
                        Return strText.Substring(0, intDisplayWidth)
                    Else
                        Return strText & New String(" "c, intDisplayWidth - strText.Length)
                    End If
                Else
                    Return String.Empty
                End If
            Case 2 'right
                If intDisplayWidth > 0 Then
                    If strText.Length > intDisplayWidth Then
                        ' Overlong text keeps its last characters, so "123456" at width 4 gives
                        ' "3456".
                        Return strText.Substring(strText.Length - intDisplayWidth, intDisplayWidth)
                    Else
                        Return New String(" "c, intDisplayWidth - strText.Length) & strText
                    End If
                Else
                    Return String.Empty
                End If
            Case 1 'center
                If intDisplayWidth > 0 Then
                    If strText.Length > intDisplayWidth Then
                        ' Overlong text loses its excess from both ends, with the halved offset
                        ' rounded to even. For example 13 characters in width 10 gives 1.5,
                        ' rounded to 2, dropping two leading characters and one trailing.
                        Return strText.Substring(CInt((strText.Length - intDisplayWidth) / 2), intDisplayWidth)
                    Else
                        ' Leading spaces are floor(width/2) minus ceil(length/2), never below zero, and the rest of
                        ' the width is trailing spaces. Width 10 with "abc" gives 5 - 2 = 3
                        ' leading and 4 trailing.
                        intLeftSpaceSide = CInt(Int(intDisplayWidth / 2))
                        intRightSpaceSide = Math.Min(intLeftSpaceSide, CInt(Int(strText.Length / 2 + 0.5)))
                        Return New String(" "c, intLeftSpaceSide - intRightSpaceSide) & strText & New String(" "c, intDisplayWidth - (intLeftSpaceSide - intRightSpaceSide + strText.Length))
                    End If
                Else
                    Return String.Empty
                End If
            Case Else
                ' Any other intAlign discards the text and returns blanks of the full width.
                Return New String(" "c, intDisplayWidth)
        End Select
    End Function

    Public Function FormatCurrency(decValue As Decimal) As String
        ' C2 uses the current culture's currency symbol and separators.
        Return decValue.ToString("C2")
    End Function

    Public Function FormatWeight(decValue As Decimal) As String
        ' N adds group separators and the configured decimal places, e.g. 1234.5 with 3 places
        ' gives 1,234.500 in an English culture.
        Return decValue.ToString("N" & m_intWeightDecimalPlaces)
    End Function

    Public Function FormatDate(dValue As Date) As String
        ' hh is a 12-hour clock with tt for AM/PM, while FormatDateShort uses 24-hour HH; the / in
        ' both formats becomes the current culture's date separator.
        Return dValue.ToString("dddd, dd/MM/yyyy  hh:mm tt")
    End Function

    Public Function FormatDateShort(dValue As Date) As String
        Return dValue.ToString("dd/MM/yyyy HH:mm")
    End Function

    ''' <summary>
    ''' The result is exactly the document width with at least one space between the parts; the
    ''' right text has priority and the left text is cut to fit.
    ''' </summary>
    Public Function LeftRightAlignText(strLeftText As String, strRightText As String) As String
        Dim intPaddingSpaces As Integer

        ' Right text filling the whole width keeps only its last characters, and the left text is
        ' dropped.
        If strRightText.Length >= m_intDocumentWidth Then
            Return strRightText.Substring(strRightText.Length - m_intDocumentWidth)
        ElseIf strRightText.Length + 1 >= m_intDocumentWidth Then
            ' Here the right text is one short of the width, so the substring is all of it and a
            ' single leading space completes the line.
            Return " " & strRightText.Substring(strRightText.Length - m_intDocumentWidth + 1)
        Else
            ' Example: width 20, a left text of 20 characters and right "$5.00" give 20 + 5 + 1 >
            ' 20, so the left is cut to 14 characters, then a space and the price make 20.
            If strLeftText.Length + strRightText.Length + 1 > m_intDocumentWidth Then
                intPaddingSpaces = m_intDocumentWidth - (strRightText.Length + 1)
                Return strLeftText.Substring(0, intPaddingSpaces) & " " & strRightText
            Else
                intPaddingSpaces = m_intDocumentWidth - (strLeftText.Length + strRightText.Length)
                Return strLeftText & New String(" "c, intPaddingSpaces) & strRightText
            End If
        End If
    End Function

    Public Function DisplayBlockText(strText As String) As String
        Dim astrWords() As String = strText.Split(" "c)
        Dim strRet As String
        Dim bContinue As Boolean
        Dim intCurrentWord As Integer

        strRet = ""
        bContinue = True

        Do While bContinue = True
            ' Lines are appended until MakeLine reports no overflow; the word index starts at 0
            ' and carries between calls. Empty text still gives one empty line ending in a
            ' carriage return.
            strRet &= MakeLine(astrWords, m_intDocumentWidth, intCurrentWord, bContinue) & vbCr
        Loop

        Return strRet
    End Function

    Public Function DisplayBlockTextIndented(strText As String, intIndent As Integer) As String
        Dim astrWords() As String = strText.Split(" "c)
        Dim strRet As String
        Dim bContinue As Boolean
        Dim intCurrentWord As Integer
        Dim intWidth As Integer

        strRet = ""
        bContinue = True

        intWidth = m_intDocumentWidth - intIndent

        Do While bContinue = True
            If intWidth < 1 Then
                ' An indent that leaves no room for text returns nothing at all.
                Return String.Empty
            End If
            strRet &= New String(" "c, intIndent) & MakeLine(astrWords, intWidth, intCurrentWord, bContinue) & vbCr
        Loop

        Return strRet
    End Function

    Public Function DisplayBlockTextIndentedZeroFirstLine(strText As String, intIndent As Integer) As String
        Dim astrWords() As String = strText.Split(" "c)
        Dim strRet As String
        Dim bContinue As Boolean
        Dim intCurrentWord As Integer
        Dim intWidth As Integer

        strRet = ""
        bContinue = True

        intWidth = m_intDocumentWidth - intIndent

        If intWidth < 1 Then
            Return String.Empty
        End If

        Dim strIndent As String = String.Empty

        Do While bContinue = True
            ' The first line has no indent but is still wrapped to the reduced width, and every
            ' later line is indented, giving a hanging layout.
            strRet &= strIndent & MakeLine(astrWords, intWidth, intCurrentWord, bContinue) & vbCr
            strIndent = New String(" "c, intIndent)
        Loop

        Return strRet
    End Function

    ''' <summary>
    ''' Builds one line from intStart, adding words while the space-joined text fits in intWidth. On
    ''' return intStart points at the first unused word, and blnOverflow is True only if a word did
    ''' not fit, meaning another line is needed.
    ''' </summary>
    Private Function MakeLine(astrWords() As String, intWidth As Integer, ByRef intStart As Integer, ByRef blnOverflow As Boolean) As String
        Dim strRet As String = ""
        Dim al As New List(Of String)
        Dim i As Integer

        blnOverflow = False

        ' Reached once all words are used: returns an empty line with blnOverflow False, which
        ' ends the caller's loop.
        If intStart >= astrWords.Length Then
            Return strRet
        End If

        For i = intStart To astrWords.Length - 1
            al.Add(astrWords(i))
            If Join(al.ToArray, " ").Length > intWidth Then
                blnOverflow = True
                Exit For
            Else
                intStart = i + 1
                strRet = Join(al.ToArray, " ")
            End If
        Next
        If strRet.Length = 0 AndAlso blnOverflow Then
            ' A first word longer than the width is cut to intWidth characters and the rest of it
            ' is dropped; i equals intStart here because the loop stopped on its first pass. Width
            ' 5 with "Extraordinary item" gives "Extra", then "item" on the next line.
            strRet = astrWords(intStart).Substring(0, intWidth)
            intStart = i + 1
        End If

        ' Trim removes spaces that empty words from consecutive spaces leave at the ends of the
        ' line.
        Return strRet.Trim
    End Function
End Class
