' Turns receipt data into printable text lines by running it through an XSLT stylesheet, strips
' printer formatting tokens from finished receipt text, and reads POS settings from the Config
' table. The public Process overloads narrow down step by step: a receipt name is looked up as a
' DbPcsPosReceipt, its ReceiptXslt text is compiled, and the private overload serializes the data
' source and transforms it. That transform gets width and reprint parameters plus a
' clsXsltTextExtensions helper, and its output is split on carriage returns.
Imports System.Data.SqlClient
Imports System.Xml
Imports System.Xml.Xsl

Public Class ReceiptProcessor

    ''' <summary>
    ''' UTF-8 without a byte order mark, shared by both writers, so the transformed bytes decode to
    ''' text with no leading BOM character.
    ''' </summary>
    Private Shared ms_eEncoding As New System.Text.UTF8Encoding(False)

    Public Shared Function Process(rdsData As IReceiptDataSource, scConnection As SqlConnection, strReceiptName As String, intReceiptWidthChars As Integer, intWeightDecimalPlaces As Integer, Optional blnReprint As Boolean = False) As List(Of String)
        Dim prReceiptFormat As DbPcsPosReceipt

        prReceiptFormat = DbPcsPosReceipt.LoadByID(strReceiptName, scConnection, Nothing)
        ' An unknown receipt name throws, whereas a data source that serializes to Nothing just
        ' gives an empty list.
        If prReceiptFormat Is Nothing Then
            Throw New ApplicationException(String.Format("Receipt name ""{0}"" not found", strReceiptName))
        End If

        Return Process(rdsData, prReceiptFormat, intReceiptWidthChars, intWeightDecimalPlaces, blnReprint)
    End Function

    ''' <summary>
    ''' Compiles the stylesheet afresh on every call, then hands the compiled transform to the
    ''' private overload.
    ''' </summary>
    Public Shared Function Process(rdsData As IReceiptDataSource, prReceiptFormat As DbPcsPosReceipt, intReceiptWidthChars As Integer, intWeightDecimalPlaces As Integer, blnReprint As Boolean) As List(Of String)
        Dim xct As XslCompiledTransform

        Using s As New IO.StringReader(prReceiptFormat.ReceiptXslt)
            Using r As New XmlTextReader(s)
                r.XmlResolver = Nothing
                xct = New XslCompiledTransform()
                ' With a null stylesheet resolver, external resources such as xsl:include or
                ' xsl:import targets are not resolved, so ReceiptXslt must hold the whole
                ' stylesheet; TrustedXslt allows document() and embedded script.
                xct.Load(r, XsltSettings.TrustedXslt, Nothing)
            End Using
        End Using

        Return Process(rdsData, xct, intReceiptWidthChars, intWeightDecimalPlaces, blnReprint)
    End Function

    Private Shared Function Process(rdsData As IReceiptDataSource, xctTranslator As XslCompiledTransform, intReceiptWidthChars As Integer, intWeightDecimalPlaces As Integer, blnReprint As Boolean) As List(Of String)

        Dim lst As New List(Of String)
        Dim xDoc As System.Xml.Linq.XDocument
        Dim strTransformed As String
        Dim xaliArgs As XsltArgumentList
        Dim abtTransformed As Byte()

        xDoc = rdsData.Serialize
        ' A data source that serializes to Nothing yields an empty list.
        If xDoc IsNot Nothing Then

            xaliArgs = New XsltArgumentList
            ' Parameters use the empty namespace, so the stylesheet declares them as plain
            ' top-level params. The extension object is created per call, so a width changed
            ' through SetDocumentWidth affects only this receipt.
            xaliArgs.AddParam("DocumentWidth", String.Empty, intReceiptWidthChars)
            xaliArgs.AddParam("Reprint", String.Empty, blnReprint)
            xaliArgs.AddExtensionObject("urn:XsltTextExtensions", New clsXsltTextExtensions(intReceiptWidthChars, intWeightDecimalPlaces))

            ' No indentation or newline characters are written, so no formatting whitespace from
            ' serialization can reach the text output.
            Using m As New IO.MemoryStream
                Dim xws As New XmlWriterSettings
                xws.Encoding = ms_eEncoding
                xws.Indent = False
                xws.NewLineChars = String.Empty
                xws.NewLineHandling = NewLineHandling.None
                ' Keeps m open after the writer is disposed so it can be rewound and read.
                xws.CloseOutput = False

                Using w As XmlWriter = XmlWriter.Create(m, xws)
                    xDoc.Save(w)
                End Using
                ' Writing leaves the position at the end; without rewinding, the reader would see
                ' no content.
                m.Seek(0, IO.SeekOrigin.Begin)

                Using xr As New XmlTextReader(m)
                    Using m2 As New IO.MemoryStream()
                        Using xw As New XmlTextWriter(m2, ms_eEncoding)
                            xctTranslator.Transform(xr, xaliArgs, xw)
                            ' Flush pushes buffered output into m2 before its bytes are taken.
                            xw.Flush()
                        End Using
                        abtTransformed = m2.ToArray
                        strTransformed = Text.Encoding.UTF8.GetString(abtTransformed)
                    End Using
                End Using
            End Using

            ' The XML writer escapes characters such as & and <, and decoding restores them in the
            ' plain text, e.g. "Fish &amp; Chips" becomes "Fish & Chips".
            strTransformed = Net.WebUtility.HtmlDecode(strTransformed)

            ' Line feeds are dropped and carriage returns split lines, so CRLF and a lone CR both
            ' end a line. For example "A\rB\r" gives "A", "B" and a trailing empty entry.
            lst.AddRange(Split(strTransformed.Replace(vbLf, String.Empty), vbCr))

        End If

        Return lst
    End Function

    ''' <summary>
    ''' Example: "{LOGO:x}{BOLD}Total" gives "Total"; the whole {LOGO:x} token is removed via the
    ''' regex and {BOLD} via the segment replacements.
    ''' </summary>
    Public Shared Function StripReceiptTags(strReceipt As String) As String
        ' Strips any formatting tags, used for email PDFs
        Dim sbReceipt As New System.Text.StringBuilder

        ' Matches BARCODE and LOGO tokens whose argument runs up to the first closing brace; these
        ' are removed whole, while argument-free tags are removed by plain replacement in the text
        ' between matches.
        Dim r As New System.Text.RegularExpressions.Regex(
            "\{BARCODE:([^}]+)\}" &
            "|\{LOGO:([^}]+)\}")

        Dim m As System.Text.RegularExpressions.MatchCollection =
            r.Matches(strReceipt)

        Dim i As System.Text.RegularExpressions.Match
        Dim strSegment As String
        Dim intLastIndex As Integer = 0
        For intMatch As Integer = 0 To m.Count - 1
            i = m(intMatch)
            ' A match at index 0 has no preceding text, so nothing is appended, but intLastIndex
            ' still moves past it.
            If i.Index > 0 Then
                strSegment = strReceipt.Substring(intLastIndex, i.Index - intLastIndex)
                strSegment = strSegment.Replace("{BOLD}", "").Replace("{UNDERLINE}", "").Replace("{WIDE}", "").Replace("{NORMAL}", "").Replace("{LOGO}", "")
                sbReceipt.Append(strSegment)
            End If
            intLastIndex = i.Index + i.Length
        Next
        ' Cleans and appends the text after the last match, or the whole string when there were no
        ' matches.
        If intLastIndex < strReceipt.Length Then
            strSegment = strReceipt.Substring(intLastIndex)
            strSegment = strSegment.Replace("{BOLD}", "").Replace("{UNDERLINE}", "").Replace("{WIDE}", "").Replace("{NORMAL}", "").Replace("{LOGO}", "")
            sbReceipt.Append(strSegment)
        End If
        Return sbReceipt.ToString
    End Function

    ''' <summary>
    ''' Needs an open connection for ExecuteReader. Returns config values keyed by fldConfigKey.
    ''' </summary>
    Public Shared Function GetConfigDictionary(scConnection As SqlConnection) As ReceiptDataDictionary
        Dim rdd As New ReceiptDataDictionary

        Dim strSql As String =
            "SELECT " &
            "[fldConfigKey], " &
            "[fldConfigValue], " &
            "[ConfigDescription] " &
            "FROM [Config]"

        Using cm As New SqlCommand(strSql, scConnection)
            Using dre As SqlDataReader = cm.ExecuteReader
                Try

                    While dre.Read
                        ' Keeps rows with a non-null value whose key starts with POS
                        ' (case-sensitive), except keys under the POSXero, POSSync, POSEberApi and
                        ' POSLoyaltyApp prefixes.
                        If Not dre.IsDBNull(dre.GetOrdinal("fldConfigValue")) _
                            AndAlso CStr(dre("fldConfigKey")).StartsWith("POS") _
                            AndAlso Not CStr(dre("fldConfigKey")).StartsWith("POSXero") _
                            AndAlso Not CStr(dre("fldConfigKey")).StartsWith("POSSync") _
                            AndAlso Not CStr(dre("fldConfigKey")).StartsWith("POSEberApi") _
                            AndAlso Not CStr(dre("fldConfigKey")).StartsWith("POSLoyaltyApp") Then
                            rdd.Add(CStr(dre("fldConfigKey")), CStr(dre("fldConfigValue")))
                        End If
                    End While

                Finally
                    dre.Close()
                End Try
            End Using
        End Using

        Return rdd
    End Function
End Class
