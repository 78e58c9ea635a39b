Imports System.Drawing
Imports System.Text
Imports Valtatia.LoyaltyAppApi

''' <summary>
''' A voucher rendered from a template and a transaction, with the data that GalneVan's LoyaltyAppVoucher adds.
''' </summary>
Public Class LayoutTests
    Implements IClassFixture(Of StandIn)

    ''' <summary>
    ''' The template holds an image fetched through RequestFile, centred and bold text, formatted
    ''' values, a QR code of Token, a two-cell grid row and text at 80% size; each value source
    ''' names a key in the test's data dictionary.
    ''' </summary>
    Private Const TEMPLATE As String =
        "<voucher><img src=""logo.png""/>" &
        "<text align=""center"" style=""bold""><value source=""StoreName""/></text>" &
        "<text align=""center"">Scan to earn <value source=""PointsEarned"" format=""0.00""/> points</text>" &
        "<qrcode source=""Token"" margin=""10""/>" &
        "<grid><row><cell><text>Sale <value source=""TransactionID""/></text></cell><cell><text align=""right"">Expires <value source=""Expiry"" format=""dd/MM/yyyy""/></text></cell></row></grid>" &
        "<text size=""80%""><value source=""Blurb""/></text></voucher>"

    Private ReadOnly m_siServer As StandIn

    ''' <summary>
    ''' xUnit makes one fixture instance for the class and passes it to each test's constructor.
    ''' </summary>
    Public Sub New(siServer As StandIn)
        m_siServer = siServer
    End Sub

    <Fact>
    Public Sub Render_VoucherCarriesTokenInQrCode()
        Dim labApi As New LoyaltyApiProduction
        ' Logs in with the fixture's credentials; the 15 cash payment supplies the token and
        ' timestamp the voucher shows.
        labApi.OpenSession(StandIn.Email, StandIn.Password, StandIn.Pin)
        Dim tTransaction As Transaction = labApi.BeginPayWithCash(15D)

        Dim lalLayout As LoyaltyAppLayout = LoyaltyAppLayout.Load(Encoding.UTF8.GetBytes(TEMPLATE))
        Dim lstRequested As New List(Of String)
        ' Records each requested name and answers with a blank 40 by 10 PNG, so the image renders
        ' without a file on disk.
        AddHandler lalLayout.RequestFile, Sub(sender, e)
                                              lstRequested.Add(e.FileName)
                                              Using bmpLogo As New Bitmap(40, 10), msLogo As New IO.MemoryStream
                                                  bmpLogo.Save(msLogo, Imaging.ImageFormat.Png)
                                                  e.Bytes = msLogo.ToArray()
                                              End Using
                                          End Sub
        ' Dictionary.Add throws on a duplicate key, so this relies on GetDataFromTransaction not
        ' already supplying Blurb or Expiry.
        Dim dicData As Dictionary(Of String, Object) = LoyaltyAppLayout.GetDataFromTransaction(tTransaction, "Test Store")
        dicData.Add("Blurb", "Thank you")
        dicData.Add("Expiry", tTransaction.TransactionTimestamp.ToLocalTime.AddDays(7))

        ' Render takes the width; the height follows the content and must exceed 384 here.
        Using bmpVoucher As Bitmap = lalLayout.Render(384, dicData)
            Assert.Equal(384, bmpVoucher.Width)
            Assert.True(bmpVoucher.Height > 384)
            Assert.Contains("logo.png", lstRequested)
            ' The reader also tries the code turned, as a phone does: upright, its finder search misses a few valid codes.
            Assert.Equal(tTransaction.Token, New ZXing.BarcodeReader With {.AutoRotate = True}.Decode(bmpVoucher).Text)
        End Using
    End Sub

    <Fact>
    Public Sub Load_SizeWithSpaceAfterPercentRenders()
        ' The size value has a trailing space after the percent sign; loading and rendering must
        ' still succeed.
        Dim lalLayout As LoyaltyAppLayout = LoyaltyAppLayout.Load(Encoding.UTF8.GetBytes("<voucher><text size=""80% "">Thank you</text></voucher>"))
        Using bmpVoucher As Bitmap = lalLayout.Render(384, New Dictionary(Of String, Object))
            Assert.Equal(384, bmpVoucher.Width)
        End Using
    End Sub
End Class
