Imports System.Xml.Linq
Imports Valtatia.EmailTemplate

Public Class EmailTemplateTests
    <Fact>
    Public Sub TemplateTurnsAReceiptDocumentIntoAMessage()
        ' method='html' makes the message an HTML body, and the title text becomes the subject, as
        ' the asserts below show.
        Dim strXslt As String =
            "<xsl:stylesheet version='1.0' xmlns:xsl='http://www.w3.org/1999/XSL/Transform'>" &
            "<xsl:output method='html'/>" &
            "<xsl:template match='/Email'><html><head><title>Receipt <xsl:value-of select='Sale/@ID'/></title></head>" &
            "<body><p>Dear <xsl:value-of select='Customer/Name'/></p><p>Total <xsl:value-of select='Sale/Total'/></p></body></html></xsl:template>" &
            "</xsl:stylesheet>"
        ' The document's Email root matches the template's pattern; Sale's ID attribute and its
        ' Total feed the subject and body.
        Dim xdEmail As New XDocument(New XElement("Email",
                                                  New XElement("Customer", New XElement("Name", "Ann Lee")),
                                                  New XElement("Sale", New XAttribute("ID", 42), New XElement("Total", "12.50"))))

        Dim tpProcessor As TemplateProcessor = TemplateProcessor.FromString(strXslt)
        ' Process must run before AsMailMessage, which builds the message from the transformed
        ' output.
        tpProcessor.Process(xdEmail)
        ' The comma-separated recipient string becomes two To addresses; the message is
        ' disposable, hence Using.
        Using mmMessage = tpProcessor.AsMailMessage("till@shop.example", "ann@example.com, bob@example.com", Nothing, Nothing)
            Assert.Equal("Receipt 42", mmMessage.Subject)
            Assert.True(mmMessage.IsBodyHtml)
            Assert.Contains("Dear Ann Lee", mmMessage.Body)
            Assert.Contains("Total 12.50", mmMessage.Body)
            Assert.Equal("till@shop.example", mmMessage.From.Address)
            Assert.Equal({"ann@example.com", "bob@example.com"}, mmMessage.To.Select(Function(a) a.Address).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub InvalidTemplateGivesNothingAndTextOutputGivesAPlainBody()
        ' Malformed or empty stylesheet text yields Nothing rather than an exception.
        Assert.Null(TemplateProcessor.FromString("<not-xslt"))
        Assert.Null(TemplateProcessor.FromString(""))

        Dim tpText = TemplateProcessor.FromString(
            "<xsl:stylesheet version='1.0' xmlns:xsl='http://www.w3.org/1999/XSL/Transform'><xsl:output method='text'/>" &
            "<xsl:template match='/'>Total <xsl:value-of select='Email/Total'/></xsl:template></xsl:stylesheet>")
        tpText.Process(New XDocument(New XElement("Email", New XElement("Total", "3.00"))))
        Using mmMessage = tpText.AsMailMessage("till@shop.example", "ann@example.com", Nothing, Nothing)
            ' method='text' yields a plain body holding just the transformed text.
            Assert.False(mmMessage.IsBodyHtml)
            Assert.Equal("Total 3.00", mmMessage.Body)
        End Using
    End Sub
End Class
