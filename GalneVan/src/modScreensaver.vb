' Controls whether Windows may sleep or blank the display. It calls the kernel32
' SetThreadExecutionState API with flags chosen from two booleans.
Option Explicit On
Option Strict On
Option Infer Off

Imports System.Runtime.InteropServices

Module modScreensaver
    <DllImport("kernel32.dll", CharSet:=CharSet.Auto, SetLastError:=True)> _
    Private Function SetThreadExecutionState(ByVal esFlags As EXECUTION_STATE) As EXECUTION_STATE
    End Function

    <Flags()> _
    Private Enum EXECUTION_STATE As Integer
        ES_SYSTEM_REQUIRED = &H1
        ES_DISPLAY_REQUIRED = &H2
        ''' <summary>
        ''' ES_CONTINUOUS keeps the state in force until the next call, so every branch includes it
        ''' to replace the earlier state.
        ''' </summary>
        ES_CONTINUOUS = &H80000000
        ES_AWAYMODE_REQUIRED = &H40
    End Enum

    Public Sub SetPowerScreenSaver(ByVal blnPowerStateEnable As Boolean, ByVal blnScreenSaverEnable As Boolean)
        ' Both allowed sends ES_CONTINUOUS alone, which clears earlier requirements. Blocking only
        ' the screensaver keeps the display on. Blocking only power keeps the system awake.
        ' Blocking both keeps the system and the display on.
        If blnPowerStateEnable Then
            If blnScreenSaverEnable Then
                SetThreadExecutionState(EXECUTION_STATE.ES_CONTINUOUS)
            Else
                SetThreadExecutionState(EXECUTION_STATE.ES_CONTINUOUS Or EXECUTION_STATE.ES_DISPLAY_REQUIRED)
            End If
        Else
            If blnScreenSaverEnable Then
                SetThreadExecutionState(EXECUTION_STATE.ES_CONTINUOUS Or EXECUTION_STATE.ES_SYSTEM_REQUIRED)
            Else
                SetThreadExecutionState(EXECUTION_STATE.ES_CONTINUOUS Or EXECUTION_STATE.ES_DISPLAY_REQUIRED Or EXECUTION_STATE.ES_SYSTEM_REQUIRED)
            End If
        End If
    End Sub

End Module
