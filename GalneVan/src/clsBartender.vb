' Runs the BarTender label program as a separate process. The constructor looks for the executable
' path in settings, then in the registry App Paths entry, then in two fixed install folders; it
' saves any path it finds and launches BarTender minimized to the tray. Each print call resolves a
' label under a "Labels" folder beside the running assembly, writes the table to a temp CSV, runs
' a second BarTender command that prints it, and then waits a configured delay. Dispose asks the
' launched instance to exit and kills it if it is still running after five seconds.
Imports System.IO
Imports Microsoft.Win32
Imports System.Reflection
Imports System.Diagnostics
Imports System.Threading

Public Class clsBartender
    Implements IDisposable

    ''' <summary>
    ''' This field is shared by all instances, so each new instance overwrites the path that every
    ''' instance uses for printing and closing.
    ''' </summary>
    Private Shared ms_strBarTenderPath As String
    Private m_blnDisposed As Boolean
    Private m_pBarTenderProcess As Process

    Public Sub New()
        MyBase.New()

        Dim strBarTenderPath As String = Settings.LabelPrintingBarTenderPath

        Dim blnExists As Boolean
        ' If File.Exists throws, blnExists stays False, so an unusable configured path falls
        ' through to the search.
        Try
            blnExists = File.Exists(strBarTenderPath)
        Catch
        End Try

        If (strBarTenderPath Is Nothing OrElse strBarTenderPath.Length = 0 OrElse blnExists = False) Then
            strBarTenderPath = FindBartenderPath()

            ' Only a found path is saved. When the search fails, the setting is left unchanged and
            ' the shared path becomes Nothing, so no process starts and later print calls throw.
            If (strBarTenderPath IsNot Nothing) Then
                Settings.LabelPrintingBarTenderPath = strBarTenderPath
                Settings.SaveSettings()
            End If
        End If

        ms_strBarTenderPath = strBarTenderPath

        If (ms_strBarTenderPath IsNot Nothing) Then
            OpenBartender()
        End If
    End Sub

    Private Sub Destructor()
        If (IsBartenderRunning()) Then
            CloseBartender()
        End If
    End Sub

    Private Function GetLabelByPath(strLabelFile As String) As String
        Return Path.Combine(Path.Combine(Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location), "Labels"), strLabelFile)
    End Function

    Private Function GetLabelByName(strLabelName As String) As String
        Return Path.Combine(Path.Combine(Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location), "Labels"), strLabelName & ".btw")
    End Function

    ''' <summary>
    ''' Doubles embedded quotes, so a"b becomes a""b, because PrintInternal wraps each argument in
    ''' quotes.
    ''' </summary>
    Private Function EscapeCommandLineArg(strArg As String) As String
        Return strArg.Replace("""", """""")
    End Function

    ''' <summary>
    ''' strFile must include its extension. PrintLabelName takes a bare name and appends ".btw".
    ''' </summary>
    Public Sub PrintLabelFile(strFile As String, dtTable As DataTable, Optional strPrinter As String = Nothing, Optional intQuantity As Integer = 1)
        PrintInternal(GetLabelByPath(strFile), dtTable, strPrinter, intQuantity)
    End Sub

    Public Sub PrintLabelName(strName As String, dtTable As DataTable, Optional strPrinter As String = Nothing, Optional intQuantity As Integer = 1)
        PrintInternal(GetLabelByName(strName), dtTable, strPrinter, intQuantity)
    End Sub

    Private Sub PrintInternal(strFileName As String, dtTable As DataTable, strPrinter As String, intQuantity As Integer)
        If (m_pBarTenderProcess IsNot Nothing) Then
            Try
                ' The arguments are /F for the label, /D for the CSV, /C for the copy count and /P
                ' to print. /PRN is added only for a non-empty printer other than "(default)";
                ' otherwise BarTender chooses the printer.
                Dim strDataFile As String = SaveDataFile(dtTable)

                ' Print the specified label file.
                Shell("""" & ms_strBarTenderPath & """ /F=""" & EscapeCommandLineArg(strFileName) & """ /D=""" & EscapeCommandLineArg(strDataFile) & """ /C=" & intQuantity & " /P" & If(Not String.IsNullOrEmpty(strPrinter) AndAlso strPrinter <> "(default)", " /PRN=""" & EscapeCommandLineArg(strPrinter) & """", ""), AppWinStyle.MinimizedFocus)

                ' Sleep to allow time for BarTender to print.
                Thread.Sleep(Settings.LabelPrintingBarTenderTimeout)
            Catch ex As Exception
                ' Failures during printing are shown to the user and not rethrown; only the
                ' not-loaded case raises an exception.
                MsgBox(ex.Message)
            End Try
        Else
            Throw New ApplicationException("BarTender not loaded.")
        End If
    End Sub

    Private Shared Function FindBartenderPath() As String
        Try
            Try
                Dim pKey As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths\bartend.exe", False)

                If (pKey IsNot Nothing) Then
                    ' An empty name reads the key's default value, which holds the executable
                    ' path.
                    Dim obj As Object = pKey.GetValue("")
                    pKey.Close()

                    If (obj IsNot Nothing And TypeOf obj Is String) Then
                        Return DirectCast(obj, String)
                    End If
                End If
            Catch ex As Exception
            End Try

            If (File.Exists("C:\Program Files (x86)\Seagull\BarTender Suite\bartend.exe")) Then
                Return "C:\Program Files (x86)\Seagull\BarTender Suite\bartend.exe"
            End If

            If (File.Exists("C:\Program Files\Seagull\BarTender Suite\bartend.exe")) Then
                Return "C:\Program Files\Seagull\BarTender Suite\bartend.exe"
            End If

            Return Nothing
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Private Sub OpenBartender()
        Try
            Dim pid As Integer = Shell(ms_strBarTenderPath & " /MIN=SystemTray", AppWinStyle.MinimizedNoFocus)
            ' The id returned by Shell is turned into a Process handle, which IsBartenderRunning
            ' and CloseBartender rely on.
            m_pBarTenderProcess = Process.GetProcessById(pid)
        Catch ex As Exception
            m_pBarTenderProcess = Nothing
        End Try
    End Sub

    Private Sub CloseBartender()
        If (m_pBarTenderProcess IsNot Nothing) Then
            Try
                ' /X asks BarTender to exit. The code then waits up to 5000 ms and kills the
                ' process if it is still running.
                Shell(ms_strBarTenderPath & " /X", AppWinStyle.MinimizedFocus)
            Catch ex As Exception
            End Try

            Try
                If (m_pBarTenderProcess.HasExited = False AndAlso (m_pBarTenderProcess.WaitForExit(5000) = False)) Then
                    m_pBarTenderProcess.Kill()
                End If
            Catch ex As Exception
            End Try
        End If
    End Sub

    Private Function IsBartenderRunning() As Boolean
        Return (m_pBarTenderProcess IsNot Nothing AndAlso m_pBarTenderProcess.HasExited = False)
    End Function

    Private Function SaveDataFile(dtTable As DataTable) As String
        ' The folder and file name are fixed, so each print overwrites the previous data file.
        Dim strDataFile As String = Path.Combine(Path.GetTempPath(), "POS")
        If Not Directory.Exists(strDataFile) Then
            Directory.CreateDirectory(strDataFile)
        End If

        strDataFile = Path.Combine(strDataFile, "data.csv")

        WriteDataTableToCsv(dtTable, strDataFile)

        Return strDataFile
    End Function

#Region "IDisposable"
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' m_blnDisposed makes repeated calls do nothing. Destructor runs whether or not disposing
        ' is set, but the handle is released only when disposing is True.
        If (Not m_blnDisposed) Then
            Destructor()

            If (disposing AndAlso m_pBarTenderProcess IsNot Nothing) Then
                m_pBarTenderProcess.Dispose()
            End If

            m_blnDisposed = True
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class
