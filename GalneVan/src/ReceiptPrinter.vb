' Base class for receipt printers. It turns receipt lines with inline tags into a list of entity
' objects and passes that list to a subclass's protected Print. Afterwards it disposes any bitmaps
' the parse loaded. Subclasses supply Open, Close, Print and PrintBitmap and fill the width fields
' behind WidthChars and WidthPixels. Shared helpers pick control sequences for a printer language,
' repeat strings, choose a font size for a width and build the language and serial-method display
' lists. RenderToBitmap sends the same parse and byte stream into memory and draws it with the
' emulator as a preview.
Imports System.Text
Imports System.Text.RegularExpressions

Public MustInherit Class ReceiptPrinter
    ''' <summary>
    ''' Set by subclass constructors and read through WidthChars and WidthPixels; the serial printer
    ''' skips the voucher image when the pixel width is zero.
    ''' </summary>
    Protected m_intWidthChars As Integer
    Protected m_intWidthPixels As Integer

    Public ReadOnly Property WidthChars() As Integer
        Get
            WidthChars = m_intWidthChars
        End Get
    End Property

    Public ReadOnly Property WidthPixels() As Integer
        Get
            WidthPixels = m_intWidthPixels
        End Get
    End Property

    ''' <summary>
    ''' Checks the status of the printer, and if in the correct state to do so, issues a
    ''' command to get it to report its current status.
    ''' </summary>
    Public Overridable Sub OnWatchdog()

    End Sub

    ''' <summary>
    ''' Sets the device up once after it is built; False when it can't be used. By default there is
    ''' nothing to do.
    ''' </summary>
    Public Overridable Function Initialize() As Boolean
        Return True
    End Function

    Public Sub Print(lstReceiptLines As List(Of String), lavVoucher As LoyaltyAppVoucher, wwWindow As IWin32Window)
        ' The lines are joined with vbNewLine so the parse sees one string and the text entities
        ' keep the line breaks between lines.
        Dim lstReceiptEntities As List(Of ReceiptEntity) = BreakDownTaggedString(String.Join(vbNewLine, lstReceiptLines))

        Print(lstReceiptEntities, lavVoucher, wwWindow)
        'Dispose of any bitmaps that have been created
        For Each reEntity As ReceiptEntity In lstReceiptEntities
            ' Disposal waits until the subclass has printed because the entities hold the bitmaps
            ' GetBitmap loaded; a missing image file leaves Bitmap as Nothing, hence the
            ' null-conditional call.
            If TypeOf reEntity Is ReceiptEntityBitmap Then DirectCast(reEntity, ReceiptEntityBitmap).Bitmap?.Dispose()
        Next
    End Sub

    ''' <summary>
    ''' Splits a string into text runs and tag entities in source order; for example "AB{BOLD}CD"
    ''' gives Text "AB", Bold, Text "CD". Tags are matched case-sensitively, and an unrecognised
    ''' brace sequence stays inside the text.
    ''' </summary>
    Public Shared Function BreakDownTaggedString(strTaggedString As String) As List(Of ReceiptEntity)
        Dim mcMatches As MatchCollection
        Dim lngPosition As Integer = 0
        Dim lstReceiptEntities As New List(Of ReceiptEntity)
        Dim bytLogoId As Byte

        ' Capture groups are numbered by position in the pattern: 1 is the barcode data, 2 the
        ' logo id, 3 to 5 the centre, left and right bitmap file names.
        mcMatches = Regex.Matches(strTaggedString, "\{BOLD\}|\{UNDERLINE\}|\{WIDE\}|\{NORMAL\}|\{BARCODE:([^}]+)\}|\{LOGO\}|\{LOGO:([^}]+)\}|\{BITMAP:([^}]+)\}|\{BITMAPL:([^}]+)\}|\{BITMAPR:([^}]+)\}")

        'Loop for every match in the string
        For lngMatchCount As Integer = 0 To mcMatches.Count - 1
            Dim mMatch As Match = mcMatches(lngMatchCount)

            'Found a tag with text before it
            If mMatch.Index > 0 Then lstReceiptEntities.Add(New ReceiptEntityText(strTaggedString.Substring(lngPosition, mMatch.Index - lngPosition)))

            If mMatch.Groups(0).Value = "{BOLD}" Then
                lstReceiptEntities.Add(New ReceiptEntityBold())
            ElseIf mMatch.Groups(0).Value = "{UNDERLINE}" Then
                lstReceiptEntities.Add(New ReceiptEntityUnderline())
            ElseIf mMatch.Groups(0).Value = "{WIDE}" Then
                lstReceiptEntities.Add(New ReceiptEntityWide())
            ElseIf mMatch.Groups(0).Value = "{NORMAL}" Then
                lstReceiptEntities.Add(New ReceiptEntityNormal())
            ElseIf (mMatch.Groups(0).Value.StartsWith("{BARCODE:")) Then
                lstReceiptEntities.Add(New ReceiptEntityBarcode(mMatch.Groups(1).Value))
            ElseIf mMatch.Groups(0).Value = "{LOGO}" Then
                ' A bare {LOGO} stands for logo 1.
                lstReceiptEntities.Add(New ReceiptEntityNVLogo(1))
            ElseIf mMatch.Groups(0).Value.StartsWith("{LOGO:") Then
                ' An id that is not a number from 0 to 255 fails TryParse and adds no entity, but
                ' the tag text is still consumed because lngPosition advances below.
                If Byte.TryParse(mMatch.Groups(2).Value, bytLogoId) Then lstReceiptEntities.Add(New ReceiptEntityNVLogo(bytLogoId))
            ElseIf mMatch.Groups(0).Value.StartsWith("{BITMAP:") Then
                ' The BITMAP, BITMAPL and BITMAPR variants differ only in alignment: centre, left
                ' and right.
                lstReceiptEntities.Add(New ReceiptEntityBitmap(GetBitmap(mMatch.Groups(3).Value), HorizontalAlignment.Center))
            ElseIf mMatch.Groups(0).Value.StartsWith("{BITMAPL:") Then
                lstReceiptEntities.Add(New ReceiptEntityBitmap(GetBitmap(mMatch.Groups(4).Value), HorizontalAlignment.Left))
            ElseIf mMatch.Groups(0).Value.StartsWith("{BITMAPR:") Then
                lstReceiptEntities.Add(New ReceiptEntityBitmap(GetBitmap(mMatch.Groups(5).Value), HorizontalAlignment.Right))
            End If
            ' In the example this is 2 + 6 = 8, the first character after "{BOLD}".
            lngPosition = mMatch.Index + mMatch.Length
        Next lngMatchCount

        ' Adds the text after the last tag; a string with no tags becomes a single text entity,
        ' and an empty string gives an empty list.
        If lngPosition < strTaggedString.Length Then lstReceiptEntities.Add(New ReceiptEntityText(strTaggedString.Substring(lngPosition)))

        Return lstReceiptEntities
    End Function

    ''' <summary>
    ''' Any language value not listed falls back to the legacy ESC/P sequences.
    ''' </summary>
    Protected Shared Function GetControlSequences(pleLanguage As PrinterLanguageEnum) As PrinterControlSequences
        Select Case pleLanguage
            Case PrinterLanguageEnum.EscP : Return New PrinterControlSequencesEscP()
            Case PrinterLanguageEnum.Senor : Return New PrinterControlSequencesSenor()
            Case PrinterLanguageEnum.EscPNew : Return New PrinterControlSequencesEscPNew()
            Case PrinterLanguageEnum.RM5800 : Return New PrinterControlSequencesRM5800()
            Case Else : Return New PrinterControlSequencesEscP()
        End Select
    End Function

    ''' <summary>
    ''' StringBuilder.Insert places intRepeatCount copies at the start, so ("ab", 3) gives "ababab"
    ''' and a count of 0 gives an empty string.
    ''' </summary>
    Protected Shared Function RepeatString(strString As String, intRepeatCount As Integer) As String
        Return New StringBuilder().Insert(0, strString, intRepeatCount).ToString
    End Function

    ''' <summary>
    ''' The name is resolved against Settings.ReceiptImageBasePath, and Nothing is returned when
    ''' that file does not exist.
    ''' </summary>
    Private Shared Function GetBitmap(strBitmap As String) As Bitmap
        Dim strBitmapFile As String
        Dim bBitmap As Bitmap = Nothing

        strBitmapFile = IO.Path.Combine(Settings.ReceiptImageBasePath, strBitmap)
        If IO.File.Exists(strBitmapFile) Then
            Using fsFileStream As New IO.FileStream(strBitmapFile, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read)
                bBitmap = New Bitmap(fsFileStream)
            End Using
        End If
        Return bBitmap
    End Function

    ''' <summary>
    ''' Builds a preview by producing the same byte stream a printer would receive, always with
    ''' ESC/P sequences. The emulator then draws it at intWidthDots using the 12x24 font. The lines
    ''' come already laid out for the printer's width in characters, intWidthChars.
    ''' </summary>
    Public Shared Function RenderToBitmap(lstReceiptLines As List(Of String), intWidthDots As Integer, Optional intWidthChars As Integer = 0) As Bitmap
        Dim lstReceiptEntities As List(Of ReceiptEntity) = BreakDownTaggedString(String.Join(vbNewLine, lstReceiptLines))

        Dim pcsControl As New PrinterControlSequencesEscP()
        Dim prsStream As PrinterStream
        Dim bytReceiptData As Byte()

        Using insStream As New IO.MemoryStream()
            ' The PrinterStream writes into memory instead of a device, so the emulator gets
            ' exactly the bytes a printer would.
            prsStream = New PrinterStream(insStream, intWidthDots, pcsControl)
            prsStream.Init()
            prsStream.PrintEntities(lstReceiptEntities)
            ' The extra feed lines and cut match what a real print adds, so the preview shows the
            ' same trailing space.
            For intCount As Integer = 1 To Settings.ExtraLinesBeforeReceiptCut
                prsStream.WriteString(vbNewLine)
            Next
            prsStream.WriteBytes(pcsControl.Cut)
            bytReceiptData = insStream.ToArray()
        End Using

        'Dispose of any bitmaps that have been created
        For Each reEntity As ReceiptEntity In lstReceiptEntities
            ' The bitmaps are disposed only after the byte array has been captured, because the
            ' stream has then finished writing the entities.
            If TypeOf reEntity Is ReceiptEntityBitmap Then DirectCast(reEntity, ReceiptEntityBitmap).Bitmap?.Dispose()
        Next

        Return ReceiptPrinterEmulator.ProcessStream(bytReceiptData, intWidthDots, ReceiptFont.Font12x24)
    End Function

    ''' <summary>
    ''' Pairs each language with the label shown for it, in the order listed here.
    ''' </summary>
    Public Shared Function GetPrinterLanguageDisplayList() As List(Of PrinterLanguageDisplay)
        Return New List(Of PrinterLanguageDisplay) From {
            New PrinterLanguageDisplay(PrinterLanguageEnum.EscP, "ESC/P Legacy"),
            New PrinterLanguageDisplay(PrinterLanguageEnum.Senor, "Senor"),
            New PrinterLanguageDisplay(PrinterLanguageEnum.EscPNew, "ESC/P Modern"),
            New PrinterLanguageDisplay(PrinterLanguageEnum.RM5800, "RM-5800 Internal Printer")}
    End Function

    Public Shared Function GetSerialCommsMethodDisplayList() As List(Of SerialCommsMethodDisplay)
        Return New List(Of SerialCommsMethodDisplay) From {
            New SerialCommsMethodDisplay(SerialCommsMethod.Normal, "Normal"),
            New SerialCommsMethodDisplay(SerialCommsMethod.Sync, "Synchronous")}
    End Function

    ''' <summary>
    ''' Value and label pair, so a list can show Text and return the enum Value.
    ''' </summary>
    Public Class PrinterLanguageDisplay
        Public ReadOnly Property Value As PrinterLanguageEnum
        Public ReadOnly Property Text As String

        Public Sub New(pleValue As PrinterLanguageEnum, strText As String)
            Value = pleValue
            Text = strText
        End Sub
    End Class

    Public Class SerialCommsMethodDisplay
        Public ReadOnly Property Value As SerialCommsMethod
        Public ReadOnly Property Text As String

        Public Sub New(scmValue As SerialCommsMethod, strText As String)
            Value = scmValue
            Text = strText
        End Sub
    End Class

    Public MustOverride Sub Open()

    Public MustOverride Sub Close()

    ''' <summary>
    ''' Receives the already parsed entities; the public Print disposes their bitmaps once this
    ''' returns.
    ''' </summary>
    Protected MustOverride Sub Print(lstReceiptEntities As List(Of ReceiptEntity), lavVoucher As LoyaltyAppVoucher, wwWindow As IWin32Window)

    Public MustOverride Sub PrintBitmap(bBitmap As Bitmap, wwWindow As IWin32Window)

    ''' <summary>
    ''' The largest receipt font that fits intWidthChars regular characters across intWidthPixels,
    ''' or the smallest when none does.
    ''' </summary>
    Protected Shared Function GetBestReceiptFont(intWidthPixels As Integer, intWidthChars As Integer) As ReceiptFont
        ' Small is the fallback, returned even when it does not fit.
        Dim rfBest As New ReceiptFont(FontSize.Small)
        For Each fsSize As FontSize In {FontSize.Medium, FontSize.Large, FontSize.Huge, FontSize.Massive}
            Dim rfFont As New ReceiptFont(fsSize)
            ' The loop does not stop at the first size that is too wide, so the last size in the
            ' list that fits wins; with intWidthChars 0 every size fits and Massive is returned.
            If rfFont.FontSize(CharFlags.Regular).Width * intWidthChars <= intWidthPixels Then rfBest = rfFont
        Next
        Return rfBest
    End Function

End Class
