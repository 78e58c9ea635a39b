Imports System.Data.SqlClient

Partial Public Class DbPcsSalesShift

#Region "Load closed sales shifts by date, and open sales shift by terminal"

    ''' <summary>
    ''' Load all closed sales shifts whose open and close dates span the given date
    ''' </summary>
    Public Shared Function LoadByDateAndClosed(ByVal dDate As Date, ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As List(Of DbPcsSalesShift)

        ' Dates are compared without their time, so a shift opened at 22:00 one day and closed at
        ' 06:00 the next matches both days. dDate.Date drops the time from the argument.
        Using scCommand As SqlCommand = CreateSelect({"CAST([fldSalesShiftOpenDate] AS DATE) <= @Date", "CAST([fldSalesShiftCloseDate] AS DATE) >= @Date", "[fldSalesShiftClosed] = 1"}, {CreateParam("@Date", SqlDbType.Date, dDate.Date)}, Nothing, scConnection, stTransaction)
            Return LoadFromCommandList(scCommand)
        End Using

    End Function

    ''' <summary>
    ''' Load sales shift by terminal name and check that is still open (not closed)
    ''' </summary>
    Public Shared Function LoadByTerminalAndOpen(ByVal strTerminalName As String, ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As DbPcsSalesShift

        ' When a terminal has several open shifts, the one opened last is returned. Returns
        ' Nothing when none is open.
        Using scCommand As SqlCommand = CreateSelect({"[fldSalesShiftComputerName] = @fldSalesShiftComputerName", "[fldSalesShiftClosed] = 0"}, {CreateParam("@fldSalesShiftComputerName", SqlDbType.VarChar, strTerminalName)}, {"[fldSalesShiftOpenDate] DESC"}, scConnection, stTransaction)
            Return LoadFromCommand(scCommand)
        End Using

    End Function

#End Region

End Class
