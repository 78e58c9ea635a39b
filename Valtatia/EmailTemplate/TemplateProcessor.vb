Imports System.IO
Imports System.Net.Mail
Imports System.Xml
Imports System.Xml.Linq
Imports System.Xml.Xsl

Namespace EmailTemplate
    ''' <summary>
    ''' An e-mail template: XSLT that turns a document into the message. Output whose root is html
    ''' gives an HTML body with the page title as subject; any other output is a plain-text body.
    ''' </summary>
    Public Class TemplateProcessor
        Private ReadOnly m_xctTransform As XslCompiledTransform
        Private m_strOutput As String
        Private m_xdResult As XDocument

        Private Sub New(xctTransform As XslCompiledTransform)
            m_xctTransform = xctTransform
        End Sub

        ''' <summary>The template compiled from its XSLT text, or Nothing when the text is empty or not valid XSLT.</summary>
        Public Shared Function FromString(strXslt As String) As TemplateProcessor
            If String.IsNullOrWhiteSpace(strXslt) Then Return Nothing
            Try
                Dim xctTransform As New XslCompiledTransform()
                Using xrReader As XmlReader = XmlReader.Create(New StringReader(strXslt))
                    xctTransform.Load(xrReader)
                End Using
                Return New TemplateProcessor(xctTransform)
            Catch ex As Exception
                ' Any load failure: Mono even fails while making the XsltException's message.
                Return Nothing
            End Try
        End Function

        ''' <summary>Runs the template over xdDocument; AsMailMessage builds the message from the result.</summary>
        Public Sub Process(xdDocument As XDocument)
            Using swOutput As New StringWriter()
                Using xwOutput As XmlWriter = XmlWriter.Create(swOutput, m_xctTransform.OutputSettings)
                    m_xctTransform.Transform(xdDocument.CreateReader(), xwOutput)
                End Using
                m_strOutput = swOutput.ToString()
            End Using
            m_xdResult = Nothing
            If m_xctTransform.OutputSettings.OutputMethod <> XmlOutputMethod.Text Then
                Try
                    Dim xdResult As New XDocument()
                    Using xwResult As XmlWriter = xdResult.CreateWriter()
                        m_xctTransform.Transform(xdDocument.CreateReader(), xwResult)
                    End Using
                    m_xdResult = xdResult
                Catch ex As InvalidOperationException
                    ' Output with no single root element is taken as text.
                End Try
            End If
        End Sub

        ''' <summary>The message from the last Process. Each address list may hold several addresses separated by commas, or be Nothing.</summary>
        Public Function AsMailMessage(strFrom As String, strTo As String, strCc As String, strBcc As String) As MailMessage
            If m_strOutput Is Nothing Then Throw New InvalidOperationException("Process must run before AsMailMessage.")
            Dim mmMessage As New MailMessage With {.From = New MailAddress(strFrom), .Body = m_strOutput, .BodyEncoding = Text.Encoding.UTF8, .SubjectEncoding = Text.Encoding.UTF8}
            If Not String.IsNullOrWhiteSpace(strTo) Then mmMessage.To.Add(strTo)
            If Not String.IsNullOrWhiteSpace(strCc) Then mmMessage.CC.Add(strCc)
            If Not String.IsNullOrWhiteSpace(strBcc) Then mmMessage.Bcc.Add(strBcc)

            Dim xeRoot As XElement = m_xdResult?.Root
            If xeRoot IsNot Nothing AndAlso xeRoot.Name.LocalName.Equals("html", StringComparison.OrdinalIgnoreCase) Then
                mmMessage.IsBodyHtml = True
                Dim xeTitle As XElement = xeRoot.Descendants().FirstOrDefault(Function(xe) xe.Name.LocalName.Equals("title", StringComparison.OrdinalIgnoreCase))
                If xeTitle IsNot Nothing Then mmMessage.Subject = xeTitle.Value.Trim()
            End If
            Return mmMessage
        End Function
    End Class
End Namespace
