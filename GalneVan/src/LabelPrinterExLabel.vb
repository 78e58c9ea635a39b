Imports System.Security.Cryptography
Imports Valtatia.Barcoding
Imports Valtatia.Logging
Imports Microsoft.Win32

''' <summary>
''' Starts the external label program once per print. The process is not tracked and nothing waits
''' for it.
''' </summary>
Public Class LabelPrinterExLabel
    Inherits LabelPrinter

    Private Shared ms_strExLabelPath As String

    Public Sub New()
        ' This shares the path setting with LabelPrinterBartender. Whichever class last had to
        ' search saves its path over the other's. A saved BarTender program is not ExLabel, so
        ' ExLabel is searched for again.
        Dim strPath = Settings.LabelPrintingBarTenderPath
        Dim blnFileExists As Boolean

        Try
            blnFileExists = IO.File.Exists(strPath)
        Catch
            'An exception is thrown when access is denied
        End Try

        If strPath Is Nothing OrElse strPath.Length = 0 OrElse Not blnFileExists OrElse IO.Path.GetFileName(strPath).Equals("bartend.exe", StringComparison.OrdinalIgnoreCase) Then
            strPath = FindExLabelPath()
            If strPath IsNot Nothing Then
                Settings.LabelPrintingBarTenderPath = strPath
                Settings.SaveSettings()
            End If
        End If

        ' Shared across instances. If it is Nothing, PrintInternal throws when escaping it.
        ms_strExLabelPath = strPath
    End Sub

    Private Function GetLabelByPath(
      ByVal strLabelFile As String) As String
        Return IO.Path.Combine(
          IO.Path.Combine(IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location), "Labels"), strLabelFile)
    End Function

    Private Function GetLabelByName(
      ByVal strLabelName As String) As String
        Return IO.Path.Combine(
          IO.Path.Combine(IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location), "Labels"), strLabelName & ".btw")
    End Function

    Public Overrides Sub PrintLabelFile(ByVal strFile As String, ByVal dtTable As DataTable, Optional ByVal strPrinter As String = Nothing, Optional ByVal intQuantity As Integer = -1)
        PrintInternal(GetLabelByPath(strFile), dtTable, strPrinter, intQuantity)
    End Sub

    Public Overrides Sub PrintLabelName(ByVal strName As String, ByVal dtTable As DataTable, Optional ByVal strPrinter As String = Nothing, Optional ByVal intQuantity As Integer = -1)
        PrintInternal(GetLabelByName(strName), dtTable, strPrinter, intQuantity)
    End Sub

    '"%EXELABELPATH%" /F="%RELEASESDIR%\ExLabel\Labels\ProcessingInstructionV1.btw" /PRN="EPSON TM-T88" /STM
    Private Sub PrintInternal(ByVal strFileName As String, ByVal dtTable As DataTable, ByVal strPrinter As String, ByVal intQuantity As Integer)
        Dim lstParams As New List(Of String)
        Call SaveLastPrintedLabelData(dtTable)

        ' A separate data file in the user's temp folder for each print.
        Dim strPathToCreatedDataFile As String = SaveDataFile(dtTable)

        lstParams.Add("/F=""" & EscapeCommandLineArg(strFileName) & """")
        'Input file name specified by technician, data populated by this Pos app
        lstParams.Add("/D=""" & EscapeCommandLineArg(strPathToCreatedDataFile) & """")
        ' Only Nothing omits /PRN. An empty string or "(default)" is passed through as given.
        If strPrinter IsNot Nothing Then
            lstParams.Add("/PRN=""" & EscapeCommandLineArg(strPrinter) & """")
        End If
        If intQuantity > 0 Then
            ' The count is quoted, e.g. /C="3". A quantity of 0 or less omits the switch.
            lstParams.Add("/C=""" & intQuantity.ToString & """")
        End If
        'Print the file, WithOut the preview/print dialog
        lstParams.Add("/P")
        'Preview/Print dialog Shows Ticks And Minimal Buttons (To The System Tray) So The User Can't Access Other ExLabel Functionality.
        lstParams.Add("/STM")

        'Mandatory parameters in use here:
        '/F - Mandatory: Path or file name of the ExLabel file to print.
        '/P - Print Straight away. Without displaying the print dialog box (form).

        Shell("""" & (EscapeCommandLineArg(ms_strExLabelPath) & """ " & String.Join(" ", lstParams.ToArray)))
    End Sub

    Private Function SaveDataFile(dtTable As DataTable) As String
        Dim strDirectoryPath As String = IO.Path.Combine(IO.Path.GetTempPath(), "POS")
        If Not IO.Directory.Exists(strDirectoryPath) Then
            IO.Directory.CreateDirectory(strDirectoryPath)
        End If
        Dim strFilePath As String = IO.Path.Combine(strDirectoryPath, "data_" & Guid.NewGuid().ToString("N") & ".csv")
        WriteDataTableToCsv(dtTable, strFilePath)
        Return strFilePath
    End Function

    Private Function EscapeCommandLineArg(ByVal strArg As String) As String
        Return strArg.Replace(Chr(34), Chr(34) & Chr(34))
    End Function

    Private Function FindExLabelPath() As String
        Try
            Dim key As RegistryKey
            Dim objPath As Object = Nothing
            Try
                ' Resolves the program through the file association. The default value of .etl
                ' names a class key, whose shell\open\command holds the launch command.
                key = Registry.ClassesRoot.OpenSubKey(".etl", False)
                If key IsNot Nothing Then
                    objPath = key.GetValue("")
                    key.Close()
                End If
                If TypeOf (objPath) Is String Then
                    key = Registry.ClassesRoot.OpenSubKey(CStr(objPath) & "\shell\open\command", False)
                    objPath = Nothing
                    If key IsNot Nothing Then
                        objPath = key.GetValue("")
                        key.Close()
                    End If
                    If TypeOf (objPath) Is String Then
                        ' Strips the "%1" placeholder and surrounding quotes. For example,
                        ' "C:\X\app.exe" "%1" becomes C:\X\app.exe.
                        Return CStr(objPath).Replace(" ""%1""", "").Trim(Chr(34))
                    End If
                End If
            Catch

            End Try
            ' Reached when the association is missing or the registry read fails.
            If IO.File.Exists("C:\Program Files (x86)\Valtatia Pty Ltd\ExLabel\Valtatia.ExLabel.exe") Then
                Return "C:\Program Files (x86)\Valtatia Pty Ltd\ExLabel\Valtatia.ExLabel.exe"
            ElseIf IO.File.Exists("C:\Program Files\Valtatia Pty Ltd\ExLabel\Valtatia.ExLabel.exe") Then
                Return "C:\Program Files\Valtatia Pty Ltd\ExLabel\Valtatia.ExLabel.exe"
            Else
                Return Nothing
            End If

        Catch ex As Exception
            Return Nothing
        End Try
    End Function

End Class
