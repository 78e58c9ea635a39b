Imports System.ComponentModel

''' <summary>
''' Customer screen while an item is on the scale: the product, the net weight, the tare, the price
''' per kilogram and the price, kept current by the scale updates the weighing popups send.
''' </summary>
Public Class frmSecondaryScale

    Private WithEvents m_amMessenger As ApplicationMessager

    Sub New(strProduct As String, blnWeightValid As Boolean, decWeight As Decimal, decTare As Decimal, decPriceUnit As Decimal, decPriceTotal As Decimal)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ShowScale(strProduct, blnWeightValid, decWeight, decTare, decPriceUnit, decPriceTotal)
    End Sub

    Private Sub frmSecondaryScale_Load(sender As Object, e As EventArgs) Handles Me.Load
        m_amMessenger = New ApplicationMessager()
    End Sub

    Private Sub frmSecondaryScale_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        m_amMessenger = Nothing
    End Sub

    Private Sub m_amMessenger_SaleScaleUpdate(strProduct As String, blnWeightValid As Boolean, decWeight As Decimal, decTare As Decimal, decPriceUnit As Decimal, decPriceTotal As Decimal) Handles m_amMessenger.SaleScaleUpdate
        ShowScale(strProduct, blnWeightValid, decWeight, decTare, decPriceUnit, decPriceTotal)
    End Sub

    ''' <summary>
    ''' While the weight is not valid (moving, under zero or over capacity) the weight and price
    ''' are shown as dashes.
    ''' </summary>
    Private Sub ShowScale(strProduct As String, blnWeightValid As Boolean, decWeight As Decimal, decTare As Decimal, decPriceUnit As Decimal, decPriceTotal As Decimal)
        Dim strFormat As String = "N" & Config.WeightDecimalPlaces
        lblProduct.Text = strProduct
        lblTare.Text = decTare.ToString(strFormat) & "kg"
        lblPriceUnit.Text = decPriceUnit.ToString("C2")
        If blnWeightValid Then
            lblWeight.Text = decWeight.ToString(strFormat) & "kg"
            lblPriceTotal.Text = decPriceTotal.ToString("C2")
        Else
            lblWeight.Text = "-" & If(Config.WeightDecimalPlaces > 0, "." & New String("-"c, Config.WeightDecimalPlaces), "") & "kg"
            lblPriceTotal.Text = "-"
        End If
    End Sub

End Class
