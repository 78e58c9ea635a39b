Imports Valtatia.Barcoding.Parsing

Public Class BarcodingTests
    ''' <summary>
    ''' Character 29 is the ASCII group separator, which a scanner sends for FNC1 to end a
    ''' variable-length element.
    ''' </summary>
    Private Const GS As Char = ChrW(29)

    <Fact>
    Public Sub WeighedItemBarcodeParsesAndCompilesBack()
        ' GTIN, production and best-before dates, 1.250 kg, $12.49 to pay, $9.99 a kg, serial: as a scanner sends it.
        Dim strScan As String = "]C1" & "0109312345678907" & "11250301" & "15250310" & "3103001250" & "3922" & "1249" & GS & "3952000999" & "21" & "AB123"
        ' False stops the parse from throwing on unreadable data, as the strict test below shows.
        ' 3103 reads six digits with three decimals, so 001250 is 1.25; 3922 reads 1249 as 12.49
        ' and needs GS to end it; 3952 reads 000999 as 9.99.
        Dim eParsed As New EAN128(strScan, False)

        Assert.Equal("09312345678907", eParsed.GTIN)
        ' The 14-digit GTIN loses its leading zero to give the 13-digit barcode.
        Assert.Equal("9312345678907", eParsed.GTINBarcode)
        Assert.Equal(1.25D, eParsed.NetWeight)
        Assert.Equal(12.49D, eParsed.AmountPayable)
        Assert.Equal(9.99D, eParsed.PricePerUnitSingleMonetaryArea)
        Assert.Equal(New Date(2025, 3, 1), eParsed.ProductionDate.Value)
        Assert.Equal(New Date(2025, 3, 10), eParsed.BestBeforeDate.Value)
        Assert.Equal("AB123", eParsed.SerialNo)

        ' The compiled text is parsed with the default, strict constructor, so Compile must emit
        ' data that reads cleanly.
        Dim eBack As New EAN128(eParsed.Compile())
        Assert.Equal(eParsed.GTIN, eBack.GTIN)
        Assert.Equal(eParsed.NetWeight, eBack.NetWeight)
        Assert.Equal(eParsed.AmountPayable, eBack.AmountPayable)
        Assert.Equal(eParsed.PricePerUnitSingleMonetaryArea, eBack.PricePerUnitSingleMonetaryArea)
        Assert.Equal(eParsed.ProductionDate, eBack.ProductionDate)
        Assert.Equal(eParsed.BestBeforeDate, eBack.BestBeforeDate)
        Assert.Equal(eParsed.SerialNo, eBack.SerialNo)
    End Sub

    <Fact>
    Public Sub StocktakeEntryCompilesQuantityPricePerUnitAndSerialAndParsesBack()
        ' With a leading 1, the GTIN keeps all 14 digits as its barcode, unlike the leading-zero
        ' one above.
        Dim eEntry As New EAN128() With {.GTIN = "19312345678904", .Quantity = 3, .NetWeight = 0.5D, .PricePerUnit = 14.5D, .SerialNo = "77"}
        Dim eBack As New EAN128(eEntry.Compile(), False)
        Assert.Equal(3, eBack.Quantity)
        Assert.Equal(0.5D, eBack.NetWeight)
        Assert.Equal(14.5D, eBack.PricePerUnit)
        Assert.Equal("77", eBack.SerialNo)
        Assert.Equal("19312345678904", eBack.GTINBarcode)
    End Sub

    <Fact>
    Public Sub UnreadableDataThrowsWhenStrictAndKeepsWhatWasReadOtherwise()
        Dim strScan As String = "0109312345678907" & "3103001250" & "7777"
        ' "7777" follows the last readable element, and the default constructor throws
        ' FormatException on it.
        Assert.Throws(Of FormatException)(Function() New EAN128(strScan))
        ' Lenient parsing keeps the elements read before that point.
        Dim eLenient As New EAN128(strScan, False)
        Assert.Equal("09312345678907", eLenient.GTIN)
        Assert.Equal(1.25D, eLenient.NetWeight)
    End Sub

    <Fact>
    Public Sub OverriddenLengthReadsAVariableElementWithoutFnc1UntilReset()
        ' A supplier's batch number of 6 characters followed directly by the net weight.
        Dim strScan As String = "0109312345678907" & "10" & "LOT001" & "3103001250"
        Try
            ' The override is shared state, so the Finally reset keeps other tests unaffected. A
            ' fixed length of 6 lets LOT001 end without a separator, so the weight after it is
            ' read.
            GS1ApplicationIdentifier.OverrideAICode("10", 6, 6)
            Assert.Equal(1.25D, New EAN128(strScan).NetWeight)
            GS1ApplicationIdentifier.ResetAICodes()
            ' Once reset, element 10 is variable again and, with no separator, reads on into the
            ' weight digits, leaving NetWeight Nothing.
            Assert.Null(New EAN128(strScan, False).NetWeight)
        Finally
            GS1ApplicationIdentifier.ResetAICodes()
        End Try
    End Sub
End Class
