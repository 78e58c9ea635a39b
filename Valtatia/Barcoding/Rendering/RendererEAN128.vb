Namespace Barcoding.Rendering
    ''' <summary>
    ''' Draws GS1-128 (Code 128 with a leading FNC1) as one row of modules, one bit a module. Digit
    ''' pairs go in code set C, everything else in code set B; a GS character in the text is an FNC1.
    ''' </summary>
    Public Class RendererEAN128
        Private Const QUIET_ZONE_MODULES As Integer = 10
        Private Const START_B As Integer = 104
        Private Const START_C As Integer = 105
        Private Const CODE_B As Integer = 100
        Private Const CODE_C As Integer = 99
        Private Const FNC1 As Integer = 102
        Private Const STOP_SYMBOL As Integer = 106

        ' Bar and space widths of each symbol value, bar first.
        Private Shared ReadOnly ms_astrPatterns As String() = {
            "212222", "222122", "222221", "121223", "121322", "131222", "122213", "122312", "132212", "221213",
            "221312", "231212", "112232", "122132", "122231", "113222", "123122", "123221", "223211", "221132",
            "221231", "213212", "223112", "312131", "311222", "321122", "321221", "312212", "322112", "322211",
            "212123", "212321", "232121", "111323", "131123", "131321", "112313", "132113", "132311", "211313",
            "231113", "231311", "112133", "112331", "132131", "113123", "113321", "133121", "313121", "211331",
            "231131", "213113", "213311", "213131", "311123", "311321", "331121", "312113", "312311", "332111",
            "314111", "221411", "431111", "111224", "111422", "121124", "121421", "141122", "141221", "112214",
            "112412", "122114", "122411", "142112", "142211", "241211", "221114", "413111", "241112", "134111",
            "111242", "121142", "121241", "114212", "124112", "124211", "411212", "421112", "421211", "212141",
            "214121", "412121", "111143", "111341", "131141", "114113", "114311", "411113", "411311", "113141",
            "114131", "311141", "411131", "211412", "211214", "211232", "2331112"}

        ''' <summary>
        ''' The symbol with its quiet zones, eight modules a byte, the first module in the lowest
        ''' bit; a set bit is a bar.
        ''' </summary>
        Public Shared Function GetBarcodeBits(strText As String) As Byte()
            Dim lstBits As New List(Of Boolean)(Enumerable.Repeat(False, QUIET_ZONE_MODULES))
            For Each intValue As Integer In Encode(strText)
                Dim blnBar As Boolean = True
                For Each chrWidth As Char In ms_astrPatterns(intValue)
                    lstBits.AddRange(Enumerable.Repeat(blnBar, AscW(chrWidth) - AscW("0"c)))
                    blnBar = Not blnBar
                Next
            Next
            lstBits.AddRange(Enumerable.Repeat(False, QUIET_ZONE_MODULES))

            Dim abytBits((lstBits.Count + 7) \ 8 - 1) As Byte
            For i As Integer = 0 To lstBits.Count - 1
                If lstBits(i) Then abytBits(i \ 8) = abytBits(i \ 8) Or CByte(1 << (i Mod 8))
            Next
            Return abytBits
        End Function

        ''' <summary>The symbol values: start, FNC1, data with code set changes, check symbol, stop.</summary>
        Private Shared Function Encode(strText As String) As List(Of Integer)
            Dim lstValues As New List(Of Integer)
            Dim intSet As Integer = 0
            Dim i As Integer = 0
            Do While i < strText.Length
                If strText(i) = ChrW(29) Then
                    If intSet = 0 Then intSet = AddSet(lstValues, intSet, If(DigitRun(strText, i + 1) >= 2, START_C, START_B))
                    lstValues.Add(FNC1)
                    i += 1
                    Continue Do
                End If
                Dim intDigits As Integer = DigitRun(strText, i)
                ' Set C pays off for four digits or more, or for two when they are all that is left or come first.
                If intDigits >= 4 OrElse (intDigits >= 2 AndAlso (intSet = 0 OrElse intSet = START_C OrElse i + intDigits = strText.Length)) Then
                    intSet = AddSet(lstValues, intSet, START_C)
                    If lstValues.Count = 1 Then lstValues.Add(FNC1)
                    For j As Integer = 1 To intDigits \ 2
                        lstValues.Add(Integer.Parse(strText.Substring(i, 2)))
                        i += 2
                    Next
                    If intDigits Mod 2 = 0 Then Continue Do
                End If
                Dim chrChar As Char = strText(i)
                If AscW(chrChar) < 32 OrElse AscW(chrChar) > 127 Then Throw New ArgumentException($"'{chrChar}' cannot be drawn in a GS1-128 barcode.")
                intSet = AddSet(lstValues, intSet, START_B)
                If lstValues.Count = 1 Then lstValues.Add(FNC1)
                lstValues.Add(AscW(chrChar) - 32)
                i += 1
            Loop
            If intSet = 0 Then
                lstValues.Add(START_C)
                lstValues.Add(FNC1)
            End If

            Dim intCheck As Integer = lstValues(0)
            For intPos As Integer = 1 To lstValues.Count - 1
                intCheck += intPos * lstValues(intPos)
            Next
            lstValues.Add(intCheck Mod 103)
            lstValues.Add(STOP_SYMBOL)
            Return lstValues
        End Function

        ''' <summary>Starts or switches to the code set, returning it.</summary>
        Private Shared Function AddSet(lstValues As List(Of Integer), intCurrent As Integer, intWanted As Integer) As Integer
            If intCurrent = 0 Then
                lstValues.Add(intWanted)
            ElseIf intCurrent <> intWanted Then
                lstValues.Add(If(intWanted = START_C, CODE_C, CODE_B))
            End If
            Return intWanted
        End Function

        Private Shared Function DigitRun(strText As String, intIndex As Integer) As Integer
            Dim intEnd As Integer = intIndex
            Do While intEnd < strText.Length AndAlso Char.IsDigit(strText(intEnd)) AndAlso AscW(strText(intEnd)) < 128
                intEnd += 1
            Loop
            Return intEnd - intIndex
        End Function
    End Class
End Namespace
