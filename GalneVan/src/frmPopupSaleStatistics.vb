Imports System.Data.SqlClient

''' <summary>
''' Hourly sale statistics: the completed sales of one day counted and totalled per hour. Other days
''' than today can be picked only when POSAllowSaleStatisticsHistory is set.
''' </summary>
Public Class frmPopupSaleStatistics

    Private Sub frmPopupSaleStatistics_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        g_objDisplayManager.CheckFormBounds(Me)
        dtpDate.Value = Date.Today
        dtpDate.Enabled = Config.AllowSaleStatisticsHistory
        LoadStatistics(Date.Today)
    End Sub

    Private Sub dtpDate_ValueChanged(sender As Object, e As EventArgs) Handles dtpDate.ValueChanged
        LoadStatistics(dtpDate.Value.Date)
    End Sub

    ''' <summary>
    ''' Returns, per hour of the day that had a completed sale, the number of sales and their
    ''' grand total, in hour order.
    ''' </summary>
    Public Shared Function GetHourlyStatistics(dtDay As Date, scConnection As SqlConnection) As SortedDictionary(Of Integer, Tuple(Of Integer, Decimal))
        Dim dicHours As New SortedDictionary(Of Integer, Tuple(Of Integer, Decimal))
        ' The range runs from midnight up to but not including the next midnight, so every moment
        ' of the chosen day is counted and a sale at the following midnight is not.
        Dim strQuery As String = "SELECT [fldSaleDateTime], [fldSaleGrandTotalEx] FROM [Sales] " &
            "WHERE [fldSaleComplete] = 1 AND [fldSaleDateTime] >= @From AND [fldSaleDateTime] < @To"
        ' The connection must already be open; the caller opens and disposes it.
        Using scCommand As New SqlCommand(strQuery, scConnection)
            scCommand.Parameters.Add("@From", SqlDbType.DateTime).Value = dtDay.Date
            scCommand.Parameters.Add("@To", SqlDbType.DateTime).Value = dtDay.Date.AddDays(1)
            Using srReader As SqlDataReader = scCommand.ExecuteReader()
                While srReader.Read()
                    Dim intHour As Integer = CDate(srReader(0)).Hour
                    ' A sale with a null grand total still counts as one sale, adding 0 to the
                    ' hour's total.
                    Dim decTotal As Decimal = If(srReader.IsDBNull(1), 0D, CDec(srReader(1)))
                    Dim tplHour As Tuple(Of Integer, Decimal) = Nothing
                    ' Tuples cannot be changed, so each further sale replaces the hour's entry.
                    ' For example, sales at 14:05 for 10.00 and 14:40 for 5.50 give hour 14 the
                    ' entry (2, 15.50).
                    If dicHours.TryGetValue(intHour, tplHour) Then
                        dicHours(intHour) = Tuple.Create(tplHour.Item1 + 1, tplHour.Item2 + decTotal)
                    Else
                        dicHours(intHour) = Tuple.Create(1, decTotal)
                    End If
                End While
            End Using
        End Using
        Return dicHours
    End Function

    Private Sub LoadStatistics(dtDay As Date)
        Dim dicHours As SortedDictionary(Of Integer, Tuple(Of Integer, Decimal))
        Using scConnection As New SqlConnection(g_strConnectionString)
            scConnection.Open()
            dicHours = GetHourlyStatistics(dtDay, scConnection)
            scConnection.Close()
        End Using

        ' Clearing first makes a new date replace the rows rather than add to them.
        dgvStatistics.Rows.Clear()
        Dim intSales As Integer = 0
        Dim decTotal As Decimal = 0
        For Each kvp In dicHours
            ' Each entry starts with a count of 1, so the average per sale never divides by zero.
            ' Hour 14 above shows 15.50 / 2 = 7.75.
            dgvStatistics.Rows.Add(String.Format("{0:00}:00", kvp.Key), kvp.Value.Item1, kvp.Value.Item2.ToString("C2"), (kvp.Value.Item2 / kvp.Value.Item1).ToString("C2"))
            intSales += kvp.Value.Item1
            decTotal += kvp.Value.Item2
        Next
        ' The total row appears only when there are sales, so a day without sales leaves the grid
        ' empty.
        If intSales > 0 Then
            dgvStatistics.Rows.Add("Total", intSales, decTotal.ToString("C2"), (decTotal / intSales).ToString("C2"))
        End If
    End Sub

End Class
