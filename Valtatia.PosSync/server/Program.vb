Imports Valtatia.Logging

''' <summary>
''' Starts the terminal sync server: mono ValtatiaPosSyncServer.exe [port] (32019, the tills'
''' default POSSyncPort, when no port is given). It runs until the process is stopped.
''' </summary>
Module Program
    Function Main(ByVal astrArgs As String()) As Integer
        Dim intPort As Integer = 32019
        If (astrArgs.Length > 0) Then intPort = Integer.Parse(astrArgs(0))

        Log.AddListener(New ConsoleLogListener(LogLevel.Info))

        Using pshHost As New PosSyncHost(intPort)
            Log.LogInfo("PosSync", "Sync server listening on port " & intPort)
            Threading.Thread.Sleep(Threading.Timeout.Infinite)
        End Using
        Return 0
    End Function
End Module
