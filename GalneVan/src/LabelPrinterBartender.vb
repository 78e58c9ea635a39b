' Prints labels by driving an external label program through its command line. The constructor
' finds the program's executable in one of three ways: the saved setting, then the registry, then
' two fixed install folders. It saves any newly found path and launches one minimized instance,
' whose Process is kept. Each print writes the DataTable to a CSV file in the temp folder,
' launches the program again with switches for the label file, data file, copy count and printer,
' then blocks for a configured timeout. Dispose closes the kept instance, killing it if it has not
' exited within five seconds.
Imports System.Security.Cryptography
Imports Valtatia.Barcoding
Imports Valtatia.Logging
Imports Microsoft.Win32

Public Class LabelPrinterBartender
    Inherits LabelPrinter
    Implements IDisposable

    '/C=# - # specifies the number of labels to print.
    '/P - The "P" stands for Print (without this nothing is printed).

    Private Shared ms_strBarTenderPath As String
    Private m_blnDisposed As Boolean
    ''' <summary>
    ''' Instance launched by the constructor; Nothing when no executable was found or the launch
    ''' failed, and every print then throws.
    ''' </summary>
    Private m_pBarTenderProcess As Process

    Public Sub New()
        Dim strPath = Settings.LabelPrintingBarTenderPath
        Dim blnFileExists As Boolean

        Try
            blnFileExists = IO.File.Exists(strPath)
        Catch
            'An exception is thrown when access is denied
        End Try

        ' A missing, empty or unreadable saved path starts a search; when File.Exists throws,
        ' blnFileExists keeps its default False, so the search also runs.
        If strPath Is Nothing OrElse strPath.Length = 0 OrElse Not blnFileExists Then
            strPath = FindBartenderPath()
            If strPath IsNot Nothing Then
                ' Only a found path is saved, so a failed search leaves the old setting in place.
                Settings.LabelPrintingBarTenderPath = strPath
                Settings.SaveSettings()
            End If
        End If

        ' The path is Shared, so each construction overwrites it for every instance, including
        ' ones created earlier.
        ms_strBarTenderPath = strPath
        If ms_strBarTenderPath IsNot Nothing Then
            OpenBartender()
        End If
    End Sub

    ''' <summary>
    ''' Skips CloseBartender when the kept process is Nothing or has already exited.
    ''' </summary>
    Private Sub Destructor()
        If IsBartenderRunning() Then
            CloseBartender()
        End If
    End Sub

    ''' <summary>
    ''' Resolves strLabelFile against a Labels folder beside the executing assembly; a rooted
    ''' strLabelFile comes back unchanged, since Path.Combine returns a rooted second argument as
    ''' is.
    ''' </summary>
    Private Function GetLabelByPath(
      ByVal strLabelFile As String) As String
        Return IO.Path.Combine(
          IO.Path.Combine(IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location), "Labels"), strLabelFile)
    End Function

    ''' <summary>
    ''' Same folder as GetLabelByPath with .btw appended, e.g. "Shelf" becomes ...\Labels\Shelf.btw.
    ''' </summary>
    Private Function GetLabelByName(
      ByVal strLabelName As String) As String
        Return IO.Path.Combine(
          IO.Path.Combine(IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location), "Labels"), strLabelName & ".btw")
    End Function

    ''' <summary>
    ''' Doubles embedded quotes so the value stays inside its surrounding quotes, e.g. a"b becomes
    ''' a""b.
    ''' </summary>
    Private Function EscapeCommandLineArg(ByVal strArg As String) As String
        Return strArg.Replace(Chr(34), Chr(34) & Chr(34))
    End Function

    Public Overrides Sub PrintLabelFile(ByVal strFile As String, ByVal dtTable As DataTable, Optional ByVal strPrinter As String = Nothing, Optional ByVal intQuantity As Integer = -1)
        PrintInternal(GetLabelByPath(strFile), dtTable, strPrinter, intQuantity)
    End Sub

    Public Overrides Sub PrintLabelName(ByVal strName As String, ByVal dtTable As DataTable, Optional ByVal strPrinter As String = Nothing, Optional ByVal intQuantity As Integer = -1)
        PrintInternal(GetLabelByName(strName), dtTable, strPrinter, intQuantity)
    End Sub

    Private Sub PrintInternal(ByVal strFileName As String, ByVal dtTable As DataTable, ByVal strPrinter As String, ByVal intQuantity As Integer)
        ' The data is recorded before the loaded check, so it is saved even when the print then
        ' throws.
        Call SaveLastPrintedLabelData(dtTable)

        If m_pBarTenderProcess IsNot Nothing Then
            ' Every print writes to the same data.csv path, replacing the previous file.
            Dim strPathToCreatedDataFile As String = SaveDataFile(dtTable)
            ' A quantity of 0 or less, including the default -1, becomes /C=1; a Nothing, empty or
            ' "(default)" printer leaves out the /PRN switch.
            Shell(
              """" & ms_strBarTenderPath & """ /F=""" & EscapeCommandLineArg(strFileName) & """ " &
              "/D=""" & EscapeCommandLineArg(strPathToCreatedDataFile) & """ " &
              "/C=" & CStr(If(intQuantity > 0, intQuantity, 1)) &
              " /P" &
              If(Not String.IsNullOrEmpty(strPrinter) AndAlso strPrinter <> "(default)", " /PRN=""" & EscapeCommandLineArg(strPrinter) & """", "")
            )
            ' Shell returns as soon as the process starts, so this sleep is what holds the calling
            ' thread for the configured time after each launch.
            Threading.Thread.Sleep(Settings.LabelPrintingBarTenderTimeout)
        Else
            Throw New ApplicationException("BarTender not loaded.")
        End If
    End Sub

    Private Shared Function FindBartenderPath() As String
        Try
            Try
                ' Opened read-only; any registry error falls through to the fixed folder checks.
                Dim pReg As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths\bartend.exe", False)
                If pReg IsNot Nothing Then
                    Dim objPath = pReg.GetValue("")
                    pReg.Close()
                    ' Only a string default value is accepted; otherwise the fixed folders are
                    ' tried.
                    If objPath IsNot Nothing And TypeOf (objPath) Is String Then
                        Return CStr(objPath)
                    End If
                End If
            Catch ex As Exception
            End Try

            ' The 32-bit Program Files folder is checked before the 64-bit one.
            If IO.File.Exists("C:\Program Files (x86)\Seagull\BarTender Suite\bartend.exe") Then
                Return "C:\Program Files (x86)\Seagull\BarTender Suite\bartend.exe"
            ElseIf IO.File.Exists("C:\Program Files\Seagull\BarTender Suite\bartend.exe") Then
                Return "C:\Program Files\Seagull\BarTender Suite\bartend.exe"
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Private Sub OpenBartender()
        Try
            'Start bartender in the System Tray
            Dim intPid As Integer = Shell(ms_strBarTenderPath & " /MIN=SystemTray", AppWinStyle.MinimizedNoFocus)
            ' Shell returns the started program's process ID, which is wrapped so its exit state
            ' can be checked and it can be killed later; any failure leaves the field Nothing.
            m_pBarTenderProcess = Process.GetProcessById(intPid)
        Catch ex As Exception
            m_pBarTenderProcess = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Sends the /X switch through a new launch, then waits up to 5000 ms for the kept process to
    ''' exit and kills it if it has not; all errors are swallowed so disposal does not throw.
    ''' </summary>
    Private Sub CloseBartender()
        If m_pBarTenderProcess IsNot Nothing Then
            Try
                Call Shell(ms_strBarTenderPath & " /X", AppWinStyle.MinimizedFocus)
            Catch ex As Exception
                'closing the application does not raise the exception,
                'it raises it because the application closes and Windows re-focuses.
                'This app loses the focus too fast and gets the exception
            End Try

            Try
                If Not m_pBarTenderProcess.HasExited Then
                    If Not m_pBarTenderProcess.WaitForExit(5000) Then
                        m_pBarTenderProcess.Kill()
                    End If
                End If
            Catch ex As Exception
            End Try
        End If
    End Sub

    Private Function IsBartenderRunning() As Boolean
        Return (m_pBarTenderProcess IsNot Nothing AndAlso Not m_pBarTenderProcess.HasExited)
    End Function

    Private Function SaveDataFile(dtTable As DataTable) As String
        Dim strDirectoryPath As String = IO.Path.Combine(IO.Path.GetTempPath(), "POS")
        If Not IO.Directory.Exists(strDirectoryPath) Then
            IO.Directory.CreateDirectory(strDirectoryPath)
        End If
        Dim strFilePath As String = IO.Path.Combine(strDirectoryPath, "data.csv")
        WriteDataTableToCsv(dtTable, strFilePath)
        Return strFilePath
    End Function

    ''' <summary>
    ''' Runs Destructor once whatever blnDisposing is; later calls do nothing.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(
      ByVal blnDisposing As Boolean
    )
        If Not m_blnDisposed Then
            Destructor()
            m_blnDisposed = True
        End If
    End Sub

    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
End Class
