''' <summary>
''' Exception that carries printer status values and builds its message from them. Each value is
''' mapped to a fixed phrase in array order, and the phrases are joined with ", "; the array itself
''' is kept in PrinterErrors. A value with no Case adds no text, so an empty array gives an empty
''' message. A duplicate repeats its phrase. For example, OutOfPaper and DoorOpen give "Out of
''' paper, Door open/not seated".
''' </summary>
Public Class PrinterErrorException
    Inherits Exception

    Public ReadOnly Property PrinterErrors As PrinterErrorEnum()

    Public Sub New(ParamArray apsePrinterErrors As PrinterErrorEnum())
        MyBase.New(CompilePrinterErrorString(apsePrinterErrors))
        _PrinterErrors = apsePrinterErrors
    End Sub

    Private Shared Function CompilePrinterErrorString(apeePrinterErrors As PrinterErrorEnum()) As String
        ' Create an actual string from a collection of printer status descriptors
        Dim lstStrings As New List(Of String)
        For Each peError As PrinterErrorEnum In apeePrinterErrors
            Select Case peError
                Case PrinterErrorEnum.OutOfPaper
                    lstStrings.Add("Out of paper")
                Case PrinterErrorEnum.DoorOpen
                    lstStrings.Add("Door open/not seated")
                Case PrinterErrorEnum.WrongPaperType
                    lstStrings.Add("Wrong paper type")
                Case PrinterErrorEnum.Overheating
                    lstStrings.Add("Overheating")
                Case PrinterErrorEnum.PowerSupplyLow
                    lstStrings.Add("Power supply low")
            End Select
        Next

        Return String.Join(", ", lstStrings)
    End Function

End Class
