' Carries site, terminal, operator, time and type details that XmlSerializer writes as a
' printproperties element.
Imports System.Xml.Serialization

<Serializable()>
<XmlRoot("printproperties")>
Public Class ReceiptDataPrintProperties
    ''' <summary>
    ''' Leaves OperatorCode at 0 and OperatorName and Type at Nothing, so XmlSerializer omits those
    ''' two string elements. Site, terminal and Timestamp are still filled from shared settings and
    ''' the local clock.
    ''' </summary>
    Public Sub New()

        Me.Site = Config.SiteName
        Me.Terminal = Settings.TerminalName
        Me.Timestamp = Date.Now
        Me.Timestamp = Date.Now

    End Sub

    Public Sub New(ByVal intOperatorCode As Integer, ByVal strOperatorName As String, ByVal strType As String)

        Me.Site = Config.SiteName
        Me.Terminal = Settings.TerminalName
        Me.Timestamp = Date.Now

        Me.OperatorCode = intOperatorCode
        Me.OperatorName = strOperatorName
        Me.Timestamp = Date.Now
        Me.Type = strType

    End Sub

    <XmlElement("site")>
    Public Property Site As String

    <XmlElement("terminal")>
    Public Property Terminal As String

    <XmlElement("operatorcode")>
    Public Property OperatorCode As Integer

    <XmlElement("operatorname")>
    Public Property OperatorName As String

    ''' <summary>
    ''' Written as an xs:dateTime value, so the element keeps both date and time.
    ''' </summary>
    <XmlElement("timestamp", DataType:="dateTime")>
    Public Property Timestamp As DateTime

    <XmlElement("type")>
    Public Property Type As String

End Class
