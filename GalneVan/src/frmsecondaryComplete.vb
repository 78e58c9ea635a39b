' Shows the completion summary for a sale. The total is rebuilt from the sale's stored payment
' transactions, while the paid and change amounts are shown exactly as the caller passed them.
Option Explicit On
Option Strict On
Option Infer Off

Imports System.Data.SqlClient

Public Class frmSecondaryComplete

    Sub New(ByVal lngSaleID As Long, ByVal decTotal As Decimal, ByVal decPaid As Decimal, ByVal decCashOut As Decimal, ByVal decChange As Decimal)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        Dim decTotalPay As Decimal = 0

        Using objConnection As New SqlConnection(g_strConnectionString)
            objConnection.Open()

            For Each objTransaction As DbPcsPosPaymentsTransaction In DbPcsPosPaymentsTransaction.LoadBySaleID(lngSaleID, objConnection, Nothing)
                ' Each transaction adds its rounded amount when one is set. The two-argument If
                ' falls back to the raw amount when the rounded value is Nothing. A sale with no
                ' transactions shows zero.
                decTotalPay += If(objTransaction.TransactionAmountRounded, objTransaction.TransactionAmount)
            Next

            objConnection.Close()
        End Using

        lblTotal.Text = decTotalPay.ToString("C2")
        lblPaid.Text = decPaid.ToString("C2")
        lblChange.Text = decChange.ToString("C2")

    End Sub

End Class
