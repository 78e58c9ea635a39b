' Sends sale lines to every configured product printer concurrently, skipping the work when none
' are configured and logging each printer's failure without stopping the others.
Imports System.Data.SqlClient
Imports Valtatia.Logging
Imports BradaNor
Imports System.Linq

Partial Public Class frmSaleSalesScreen
    Inherits SaleFormBase

    Private Enum SaleState
        NoSale
        InSale
        InTenderByMe
        InTenderByOther
    End Enum

    Private Sub PrintToProductPrinters(lines As List(Of SaleLine), sale As Sale)
        ' A missing or empty printer list returns at once, so Parallel.ForEach is never handed
        ' Nothing.
        If g_objPosConfig.Settings.ProductPrinters Is Nothing OrElse g_objPosConfig.Settings.ProductPrinters.Count = 0 Then
            Return
        End If

        ' Parallel.ForEach returns only after every printer's call has finished, so the caller
        ' waits for the slowest printer.
        Parallel.ForEach(g_objPosConfig.Settings.ProductPrinters, Sub(ppPrinter As ProductPrinter, plsState As ParallelLoopState, lngIndex As Long)
                                                                      Try
                                                                          ppPrinter.Print(lines, sale, Me)
                                                                      Catch ex As Exception
                                                                          Log.LogError("Error printing to product printer.", ex)
                                                                      End Try
                                                                  End Sub)
    End Sub
End Class
