''' <summary>
''' Abstract base for cash-drawer drivers: subclasses must supply Open, Close and Pop, may override
''' OnWatchdog (a no-op here) and Initialize (which reports success by default), and can map a
''' printer language to a control-sequence object.
''' </summary>
Public MustInherit Class CashDrawer
    Public MustOverride Sub Open()
    Public MustOverride Sub Close()
    Public MustOverride Function Pop() As Boolean

    Public Overridable Sub OnWatchdog()

    End Sub

    Public Overridable Function Initialize() As Boolean
        Return True
    End Function


    ''' <summary>
    ''' Each supported language yields a new sequences instance; any other enum value throws
    ''' ApplicationException naming that value instead of returning Nothing.
    ''' </summary>
    Protected Shared Function GetControlSequences(ByVal pleLanguage As PrinterLanguageEnum) As PrinterControlSequences
        Select Case pleLanguage
            Case PrinterLanguageEnum.EscP
                Return New PrinterControlSequencesEscP

            Case PrinterLanguageEnum.Senor
                Return New PrinterControlSequencesSenor

            Case PrinterLanguageEnum.EscPNew
                Return New PrinterControlSequencesEscPNew

            Case Else
                Throw New ApplicationException(String.Format("Printer language {0} is invalid", pleLanguage))
        End Select
    End Function
End Class
