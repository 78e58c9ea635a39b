' Prints labels in-process through the label SDK's ExLabelPrinting service instead of launching an
' external program. Both public entry points resolve the label file against a Labels folder beside
' the executing assembly. They then pass the DataTable, printer and quantity to PrintInternal,
' which records the data, configures the service and prints under the process identity.
Imports System.Security.Cryptography
Imports Valtatia.Barcoding
Imports Valtatia.Logging
Imports Microsoft.Win32

Public Class LabelPrinterExLabelSDK
    Inherits LabelPrinter

    Public Overrides Sub PrintLabelFile(ByVal strFile As String, ByVal dtTable As DataTable, Optional ByVal strPrinter As String = Nothing, Optional ByVal intQuantity As Integer = -1)
        PrintInternal(GetLabelByPath(strFile), dtTable, strPrinter, intQuantity)
    End Sub

    Public Overrides Sub PrintLabelName(ByVal strName As String, ByVal dtTable As DataTable, Optional ByVal strPrinter As String = Nothing, Optional ByVal intQuantity As Integer = -1)
        PrintInternal(GetLabelByName(strName), dtTable, strPrinter, intQuantity)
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

    Private Sub PrintInternal(ByVal strFileName As String, ByVal dtTable As DataTable, ByVal strPrinter As String, ByVal intQuantity As Integer)
        SaveLastPrintedLabelData(dtTable)
        Dim pPrintSvc As New Valtatia.ExLabel.SDK.ExLabelPrinting With {
            .ExLabelFilePath = strFileName,
            .PrinterName = strPrinter
        }
        ' A quantity of 0 or less, including the default -1, leaves NumberOfCopies unset.
        If intQuantity > 0 Then
            pPrintSvc.NumberOfCopies = intQuantity
        End If
        ' Impersonating the zero token runs the print under the process's own Windows identity;
        ' disposing the context at End Using restores any impersonation the calling thread had.
        Using System.Security.Principal.WindowsIdentity.Impersonate(IntPtr.Zero)
            pPrintSvc.PrintLabel(dtTable, "", True)
        End Using
    End Sub

End Class
