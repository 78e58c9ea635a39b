' Loads one sales shift by ID and exposes its open and close times, closed flag, terminal and note
' for serialization as a shiftinfo element.
Imports System.Xml.Serialization

<Serializable()>
<XmlRoot("shiftinfo")>
Public Class ReceiptDataShiftInfo

    Public Sub New()

    End Sub

    Public Sub New(ByVal scConnection As SqlClient.SqlConnection, ByVal lngShiftID As Long)

        ' A shift ID with no matching row throws ApplicationException rather than producing an
        ' object with default values.
        Dim dbsShift As DbPcsSalesShift = DbPcsSalesShift.LoadByID(lngShiftID, scConnection, Nothing)

        If dbsShift Is Nothing Then
            Throw New ApplicationException("Shift ID was not found in the database.")
        End If

        Me.ShiftID = dbsShift.fldSalesShiftID
        Me.OpenTimestamp = dbsShift.fldSalesShiftOpenDate
        Me.CloseTimestamp = dbsShift.fldSalesShiftCloseDate
        Me.Closed = dbsShift.fldSalesShiftClosed
        Me.Terminal = dbsShift.fldSalesShiftComputerName
        ' A Nothing note is replaced with an empty string so the note element is always written.
        Me.Note = If(dbsShift.fldSalesShiftNote, String.Empty)

    End Sub

    <XmlElement("shiftid")>
    Property ShiftID As Long

    <XmlElement("opentimestamp", DataType:="dateTime")>
    Public Property OpenTimestamp As Date

    <XmlElement("closetimestamp", DataType:="dateTime")>
    Public Property CloseTimestamp As Date

    <XmlElement("closed", DataType:="boolean")>
    Public Property Closed As Boolean

    <XmlElement("terminal")>
    Public Property Terminal As String

    <XmlElement("note")>
    Public Property Note As String


End Class
