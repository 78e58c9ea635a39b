''' <summary>
''' Stores string pairs that XmlSerializer reads and writes under a config root, each pair as a
''' value element whose name attribute holds the key and whose text holds the value. ReadXml
''' replaces all entries, and WriteXml emits only the child elements.
''' </summary>
<Serializable()>
<Xml.Serialization.XmlRoot("config")>
Public Class ReceiptDataDictionary
    Inherits Dictionary(Of String, String)
    Implements Xml.Serialization.IXmlSerializable

#Region "IXmlSerializable"

    Public Sub ReadXml(ByVal reader As System.Xml.XmlReader) Implements System.Xml.Serialization.IXmlSerializable.ReadXml

        ' Checked before ReadStartElement consumes the tag, because an empty element has no end
        ' tag for ReadEndElement to read.
        Dim wasEmpty As Boolean = reader.IsEmptyElement

        reader.ReadStartElement()

        Clear()

        If Not wasEmpty Then

            reader.MoveToContent()

            While reader.NodeType = System.Xml.XmlNodeType.Element

                Dim keyVal As String = (reader.GetAttribute("name"))

                ' Add throws on a repeated or missing name attribute, so one bad element fails the
                ' whole read.
                Add(keyVal, reader.ReadElementContentAsString())

                reader.MoveToContent()

            End While

            reader.ReadEndElement()

        End If

    End Sub

    Public Sub WriteXml(ByVal writer As System.Xml.XmlWriter) Implements System.Xml.Serialization.IXmlSerializable.WriteXml

        For Each kvp As KeyValuePair(Of String, String) In Me

            writer.WriteStartElement("value")
            writer.WriteAttributeString("name", kvp.Key)
            writer.WriteValue(kvp.Value)
            writer.WriteEndElement()

        Next

    End Sub

    Public Function GetSchema() As System.Xml.Schema.XmlSchema Implements System.Xml.Serialization.IXmlSerializable.GetSchema

        Return Nothing 'Null reference is OK

    End Function

#End Region

End Class
