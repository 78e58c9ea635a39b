' Base for label printers: subclasses print either a label file or a named label, filled from a
' DataTable. The Model variants turn any object into a one-row DataTable, with one column per
' readable public instance property, pass it to the matching abstract method and dispose the table
' afterwards. SaveLastPrintedLabelData lets subclasses write that data to a CSV file in the log
' folder.
Option Strict On
Option Explicit On


Imports System.Reflection

Public MustInherit Class LabelPrinter

    ''' <summary>
    ''' A Nothing printer and a quantity of -1 are the defaults; what they mean is left to each
    ''' subclass.
    ''' </summary>
    Public MustOverride Sub PrintLabelFile(strFile As String, dtTable As DataTable, Optional strPrinter As String = Nothing, Optional intQuantity As Integer = -1)
    Public MustOverride Sub PrintLabelName(strName As String, dtTable As DataTable, Optional strPrinter As String = Nothing, Optional intQuantity As Integer = -1)

    Public Sub PrintLabelFileModel(strFile As String, objModel As Object, Optional strPrinter As String = Nothing, Optional intQuantity As Integer = -1)
        Using dtTable As DataTable = ModelToDataTable(objModel)
            PrintLabelFile(strFile, dtTable, strPrinter, intQuantity)
        End Using
    End Sub

    Public Sub PrintLabelNameModel(strName As String, objModel As Object, Optional strPrinter As String = Nothing, Optional intQuantity As Integer = -1)
        Using dtTable As DataTable = ModelToDataTable(objModel)
            PrintLabelName(strName, dtTable, strPrinter, intQuantity)
        End Using
    End Sub

    ''' <summary>
    ''' Any exception is swallowed so that failing to write the log copy never stops a label from
    ''' printing.
    ''' </summary>
    Protected Shared Sub SaveLastPrintedLabelData(dtTable As DataTable)
        Try
            Dim strFilePath As String = IO.Path.Combine(clsSettings.LogPath, "LastPrintedLabel.csv")
            WriteDataTableToCsv(dtTable, strFilePath)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Column names and types come from the properties, and the values are collected in the same
    ''' loop, so the single row lines up with the columns. Column order follows the order
    ''' GetProperties returns.
    ''' </summary>
    Private Function ModelToDataTable(objModel As Object) As DataTable
        Dim dtTable As New DataTable("LabelData")
        Dim colValues As New List(Of Object)
        For Each prop As PropertyInfo In objModel.GetType.GetProperties(BindingFlags.Instance Or BindingFlags.Public)
            If prop.CanRead Then
                dtTable.Columns.Add(prop.Name, prop.PropertyType)
                colValues.Add(prop.GetValue(objModel))
            End If
        Next
        dtTable.Rows.Add(colValues.ToArray)
        Return dtTable
    End Function
End Class
