' Printer command languages, each member carrying a Description attribute text that can be read by
' reflection.
Imports System.ComponentModel

Public Enum PrinterLanguageEnum
    <Description("ESC/P Legacy")>
    EscP
    <Description("Senor")>
    Senor
    <Description("ESC/P Modern")>
    EscPNew
    <Description("RM-5800 Internal Printer")>
    RM5800
End Enum
