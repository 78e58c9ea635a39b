''' <summary>
''' Where an operator stands: the terminal they are on, their open sale, its total and whether it
''' is in tender. On the wire it uses the operator-update layout: Int32 operator code, a presence
''' byte (1 Terminal, 2 SaleID, 4 Total, 8 InTender), then the fields that are present.
''' </summary>
Public Class OperatorStatus

    ''' <summary>
    ''' Any of the last four arguments may be Nothing; Write then sends neither that field nor its
    ''' presence bit.
    ''' </summary>
    Public Sub New(ByVal intOperatorCode As Integer, _
                   ByVal strTerminal As String, _
                   ByVal lngSaleID As Long?, _
                   ByVal decTotal As Decimal?, _
                   ByVal blnInTender As Boolean?)
        Me.OperatorCode = intOperatorCode
        Me.Terminal = strTerminal
        Me.SaleID = lngSaleID
        Me.Total = decTotal
        Me.InTender = blnInTender
    End Sub

    Public ReadOnly Property OperatorCode As Integer
    Public ReadOnly Property Terminal As String
    Public ReadOnly Property SaleID As Long?
    Public ReadOnly Property Total As Decimal?
    Public ReadOnly Property InTender As Boolean?

    ''' <summary>
    ''' Reads the operator code and the presence byte, then only the flagged fields, in the order
    ''' Terminal, SaleID, Total, InTender, which must match Write. For a byte of 5 (1 Or 4) it reads
    ''' a string and then a decimal, leaving SaleID and InTender as Nothing.
    ''' </summary>
    Public Shared Function Read(ByVal nsbStream As NetworkStreamBinary) As OperatorStatus
        Dim intOperatorCode As Integer = nsbStream.ReadInteger
        Dim bytNulls As Byte = nsbStream.ReadByte

        Dim strTerminal As String = Nothing
        Dim lngSaleID As Long? = Nothing
        Dim decTotal As Decimal? = Nothing
        Dim blnInTender As Boolean? = Nothing

        ' Any nonzero masked value counts as True; bits above 8 are ignored and cause nothing to
        ' be read.
        If (bytNulls And 1) Then strTerminal = nsbStream.ReadString
        If (bytNulls And 2) Then lngSaleID = nsbStream.ReadLong
        If (bytNulls And 4) Then decTotal = nsbStream.ReadDecimal
        If (bytNulls And 8) Then blnInTender = nsbStream.ReadBoolean

        Return New OperatorStatus(intOperatorCode, strTerminal, lngSaleID, decTotal, blnInTender)
    End Function

    Public Sub Write(ByVal nsbStream As NetworkStreamBinary)
        nsbStream.WriteInteger(Me.OperatorCode)

        ' A set bit means the field is present, so a value of 0 sends only the operator code and
        ' this byte.
        Dim bytNulls As Byte = &H0
        If (Me.Terminal IsNot Nothing) Then bytNulls = bytNulls Or &H1
        If (Me.SaleID.HasValue) Then bytNulls = bytNulls Or &H2
        If (Me.Total.HasValue) Then bytNulls = bytNulls Or &H4
        If (Me.InTender.HasValue) Then bytNulls = bytNulls Or &H8
        nsbStream.WriteByte(bytNulls)

        ' Fields are written in bit order, which is the order Read expects.
        If (Me.Terminal IsNot Nothing) Then nsbStream.WriteString(Me.Terminal)
        If (Me.SaleID.HasValue) Then nsbStream.WriteLong(Me.SaleID.Value)
        If (Me.Total.HasValue) Then nsbStream.WriteDecimal(Me.Total.Value)
        If (Me.InTender.HasValue) Then nsbStream.WriteBoolean(Me.InTender.Value)
    End Sub
End Class
