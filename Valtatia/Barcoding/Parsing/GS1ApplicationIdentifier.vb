Namespace Barcoding.Parsing
    ''' <summary>
    ''' One GS1 application identifier (AI) and the length of the data that follows it. The table of
    ''' known AIs is shared; the till overrides lengths from [PosGs1Override] at login, for suppliers
    ''' whose barcodes leave out the FNC1 after a variable-length element.
    ''' </summary>
    Public Class GS1ApplicationIdentifier
        ' The first two digits of the AIs whose data length GS1 fixes in advance, so no FNC1 follows them.
        Private Shared ReadOnly ms_astrPredefinedLength As String() = {"00", "01", "02", "03", "04", "11", "12", "13", "14", "15", "16", "17", "18", "19", "20", "31", "32", "33", "34", "35", "36", "41"}
        Private Shared ReadOnly ms_objLock As New Object
        Private Shared ms_dicCodes As Dictionary(Of String, GS1ApplicationIdentifier) = CreateDefaults()

        Public ReadOnly Property Code As String
        Public ReadOnly Property MinLength As Integer
        Public ReadOnly Property MaxLength As Integer

        Private Sub New(strCode As String, intMinLength As Integer, intMaxLength As Integer)
            Code = strCode
            MinLength = intMinLength
            MaxLength = intMaxLength
        End Sub

        ''' <summary>True when the element is read by its length alone, not up to an FNC1.</summary>
        Public ReadOnly Property IsFixedLength As Boolean
            Get
                Return MinLength = MaxLength
            End Get
        End Property

        ''' <summary>True when GS1 fixes the length of this AI's data, so it needs no FNC1 after it.</summary>
        Public ReadOnly Property IsPredefinedLength As Boolean
            Get
                Return IsFixedLength AndAlso ms_astrPredefinedLength.Contains(Code.Substring(0, 2))
            End Get
        End Property

        ''' <summary>Restores the standard lengths of every AI, dropping all overrides.</summary>
        Public Shared Sub ResetAICodes()
            SyncLock ms_objLock
                ms_dicCodes = CreateDefaults()
            End SyncLock
        End Sub

        ''' <summary>Sets the minimum data length of an AI, keeping its maximum (or the minimum, for an AI not known yet).</summary>
        Public Shared Sub OverrideAICode(strCode As String, intMinLength As Integer)
            SyncLock ms_objLock
                Dim aiExisting As GS1ApplicationIdentifier = Nothing
                Dim intMax As Integer = If(ms_dicCodes.TryGetValue(strCode, aiExisting), Math.Max(aiExisting.MaxLength, intMinLength), intMinLength)
                ms_dicCodes(strCode) = New GS1ApplicationIdentifier(strCode, intMinLength, intMax)
            End SyncLock
        End Sub

        Public Shared Sub OverrideAICode(strCode As String, intMinLength As Integer, intMaxLength As Integer)
            SyncLock ms_objLock
                ms_dicCodes(strCode) = New GS1ApplicationIdentifier(strCode, intMinLength, intMaxLength)
            End SyncLock
        End Sub

        ''' <summary>The AI that strData starts with at intIndex (AIs are two to four digits, none a prefix of another), or Nothing.</summary>
        Public Shared Function Find(strData As String, intIndex As Integer) As GS1ApplicationIdentifier
            SyncLock ms_objLock
                For intLength As Integer = 2 To 4
                    If intIndex + intLength > strData.Length Then Exit For
                    Dim aiFound As GS1ApplicationIdentifier = Nothing
                    If ms_dicCodes.TryGetValue(strData.Substring(intIndex, intLength), aiFound) Then Return aiFound
                Next
            End SyncLock
            Return Nothing
        End Function

        Public Shared Function FromCode(strCode As String) As GS1ApplicationIdentifier
            SyncLock ms_objLock
                Dim aiFound As GS1ApplicationIdentifier = Nothing
                ms_dicCodes.TryGetValue(strCode, aiFound)
                Return aiFound
            End SyncLock
        End Function

        Private Shared Function CreateDefaults() As Dictionary(Of String, GS1ApplicationIdentifier)
            Dim dicCodes As New Dictionary(Of String, GS1ApplicationIdentifier)
            Dim Add = Sub(strCode As String, intMin As Integer, intMax As Integer) dicCodes(strCode) = New GS1ApplicationIdentifier(strCode, intMin, intMax)

            Add("00", 18, 18)
            Add("01", 14, 14)
            Add("02", 14, 14)
            For Each strCode In {"11", "12", "13", "15", "16", "17"}
                Add(strCode, 6, 6)
            Next
            Add("10", 1, 20)
            Add("20", 2, 2)
            Add("21", 1, 20)
            Add("22", 1, 20)
            For Each strCode In {"240", "241", "250", "251", "400", "401", "403"}
                Add(strCode, 1, 30)
            Next
            Add("30", 1, 8)
            Add("37", 1, 8)
            ' Measures: the fourth digit is the number of decimal places.
            For intAI As Integer = 310 To 369
                For intDecimals As Integer = 0 To 5
                    Add(intAI.ToString() & intDecimals.ToString(), 6, 6)
                Next
            Next
            For intDecimals As Integer = 0 To 9
                Add("390" & intDecimals, 1, 15)
                Add("391" & intDecimals, 4, 18)
                Add("392" & intDecimals, 1, 15)
                Add("393" & intDecimals, 4, 18)
                Add("395" & intDecimals, 6, 6)
            Next
            Add("402", 17, 17)
            For intAI As Integer = 410 To 417
                Add(intAI.ToString(), 13, 13)
            Next
            Add("420", 1, 20)
            Add("421", 4, 12)
            Add("422", 3, 3)
            Add("7003", 10, 10)
            Add("8005", 6, 6)
            Add("8008", 8, 12)
            Add("90", 1, 30)
            For intAI As Integer = 91 To 99
                Add(intAI.ToString(), 1, 90)
            Next
            Return dicCodes
        End Function
    End Class
End Namespace
