''' <summary>
''' Plays WAV cues for point-of-sale events: while sound is enabled, a shared ApplicationMessager
''' raises sale, EFTPOS, loyalty-card and input events, and each handler maps its event to one of
''' the public Emit methods, which look for a file under the Sounds folder of AppPath. Handlers
''' carrying a notify flag stay silent when it is False. DisableSound drops the messenger, so
''' WithEvents detaches every handler and no event sound plays until EnableSound runs again, though
''' the public Emit methods can still be called directly at any time.
''' </summary>
Public Class AppSound
    ''' <summary>
    ''' WithEvents on this shared field binds the Handles clauses below to whatever instance it
    ''' holds, and while it is Nothing no handler is attached.
    ''' </summary>
    Private Shared WithEvents m_amMessenger As ApplicationMessager

    Public Shared Sub EnableSound()
        ' Each call builds a fresh messenger, and assigning it moves the handlers off any earlier
        ' one, so calling this twice does not double the sounds.
        m_amMessenger = New ApplicationMessager()
    End Sub
    Public Shared Sub DisableSound()
        m_amMessenger = Nothing
    End Sub

    Private Shared Sub EmitItemAdded(ByVal lngSaleID As Long, ByVal intLineID As Integer, ByVal strBarcode As String, ByVal strDescription As String, ByVal blnWeightBased As Boolean, ByVal blnTaxable As Boolean,
                               ByVal decQuantity As Decimal, ByVal decWeight As Decimal,
                               ByVal decPricePerUnitIncTax As Decimal, ByVal decTaxPerItem As Decimal,
                               ByVal decPriceTotalExTax As Decimal, ByVal decTaxTotal As Decimal, ByVal decLineTotal As Decimal,
                               ByVal blnManualWeight As Boolean, ByVal blnManualPrice As Boolean, ByVal blnIsWeightCalculated As Boolean,
                               ByVal strNotes As String, ByVal blnNeedNotify As Boolean, ByVal intParentIndex As Integer?, ByVal blnIsSpecial As Boolean) Handles m_amMessenger.SaleItemAdded
        ' The no-argument public overload is chosen here rather than this handler, so there is no
        ' recursion.
        If blnNeedNotify Then EmitItemAdded()
    End Sub

    Private Shared Sub EmitItemUpdated(ByVal lngSaleID As Long, ByVal intLineID As Integer, ByVal intNewLineID As Integer, ByVal strBarcode As String, ByVal strDescription As String, ByVal blnWeightBased As Boolean, ByVal blnTaxable As Boolean,
                               ByVal decQuantity As Decimal, ByVal decWeight As Decimal,
                               ByVal decPricePerUnitIncTax As Decimal, ByVal decTaxPerItem As Decimal,
                               ByVal decPriceTotalExTax As Decimal, ByVal decTaxTotal As Decimal, ByVal decLineTotal As Decimal,
                               ByVal blnManualWeight As Boolean, ByVal blnManualPrice As Boolean, ByVal blnIsWeightCalculated As Boolean,
                               ByVal strNotes As String, ByVal blnNeedNotify As Boolean, ByVal intParentIndex As Integer?, ByVal blnIsSpecial As Boolean) Handles m_amMessenger.SaleItemUpdated
        If blnNeedNotify Then EmitItemUpdated()
    End Sub

    Private Shared Sub EmitEftposFail(ByVal decSale As Decimal, ByVal decCash As Decimal, ByVal strErrorText As String) Handles m_amMessenger.EftposFailed
        EmitEftposFail()
    End Sub

    Private Shared Sub EmitLoyaltyCardSelected(ByVal lngSaleID As Long, ByVal plcCard As PosLoyaltyCard, ByVal blnNeedNotify As Boolean) Handles m_amMessenger.LoyaltyCardSelected
        ' Selecting a loyalty card reuses the scan success sound.
        If blnNeedNotify Then EmitItemAdded()
    End Sub
    Private Shared Sub EmitLoyaltyCardNotFound(ByVal lngSaleID As Long) Handles m_amMessenger.LoyaltyCardNotFound
        ' A missing loyalty card reuses the EFTPOS error sound.
        EmitEftposFail()
    End Sub

    Private Shared Sub m_amMessenger_InvalidInput() Handles m_amMessenger.InvalidInput
        EmitInvalidInput()
    End Sub

    Private Shared Sub m_amMessenger_SaleScanProductNotOnFile() Handles m_amMessenger.SaleScanProductNotOnFile
        EmitProductNotFound()
    End Sub

    Public Shared Sub EmitProductNotFound()
        Dim strFilename As String = IO.Path.Combine(AppPath, "Sounds\NotOnFile.wav")
        ' A missing file is skipped silently, and Background mode returns at once so the caller is
        ' not held while the sound plays.
        If IO.File.Exists(strFilename) Then My.Computer.Audio.Play(strFilename, AudioPlayMode.Background)
    End Sub


    Public Shared Sub EmitItemAdded()
        Dim strFilename As String = IO.Path.Combine(AppPath, "Sounds\ScanSuccess.wav")
        If IO.File.Exists(strFilename) Then My.Computer.Audio.Play(strFilename, AudioPlayMode.Background)
    End Sub

    Public Shared Sub EmitItemUpdated()
        Dim strFilename As String = IO.Path.Combine(AppPath, "Sounds\ScanSuccess.wav")
        If IO.File.Exists(strFilename) Then My.Computer.Audio.Play(strFilename, AudioPlayMode.Background)
    End Sub

    Public Shared Sub EmitEftposFail()
        Dim strFilename As String = IO.Path.Combine(AppPath, "Sounds\Error.wav")
        If IO.File.Exists(strFilename) Then My.Computer.Audio.Play(strFilename, AudioPlayMode.Background)
    End Sub

    Public Shared Sub EmitInvalidInput()
        Dim strFilename As String = IO.Path.Combine(AppPath, "Sounds\InvalidInput.wav")
        If IO.File.Exists(strFilename) Then My.Computer.Audio.Play(strFilename, AudioPlayMode.Background)
    End Sub
End Class
