''' <summary>
''' Printer error states, with NoError as 0 and five faults numbered 1 to 5.
''' </summary>
Public Enum PrinterErrorEnum
    NoError
    OutOfPaper
    DoorOpen
    WrongPaperType
    Overheating
    PowerSupplyLow
End Enum
