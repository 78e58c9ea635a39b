Imports System.Globalization

Namespace HardwareInterface.Client
    ''' <summary>A scale of the hardware service: it weighs with the tare and unit price it is given and reports each reading.</summary>
    Public Class Scale
        Implements IDisposable

        Private ReadOnly m_strName As String
        Private m_blnDisposed As Boolean

        ''' <summary>Raised on the connection's thread for every reading.</summary>
        Public Event ScaleData(sender As Object, e As ScaleDataEventArgs)

        Friend Sub New(strName As String)
            m_strName = strName
        End Sub

        ''' <summary>The tare (kg), the text for the scale's display and the price per kg for the readings that follow.</summary>
        Public Sub SetScaleData(decTareKg As Decimal, strText As String, decPricePerUnit As Decimal)
            [Interface].Send("SETSCALE", m_strName, decTareKg.ToString(CultureInfo.InvariantCulture),
                             decPricePerUnit.ToString(CultureInfo.InvariantCulture), If(strText, "").Replace([Interface].FIELD_SEPARATOR, " "c))
        End Sub

        Friend Sub OnScaleData(e As ScaleDataEventArgs)
            RaiseEvent ScaleData(Me, e)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            If m_blnDisposed Then Return
            m_blnDisposed = True
            If [Interface].IsOpen Then [Interface].Release(m_strName)
        End Sub
    End Class

    Public Class ScaleDataEventArgs
        Inherits EventArgs

        ''' <summary>0 for a valid reading; any other value is the scale's error.</summary>
        Public ReadOnly Property Status As Integer
        Public ReadOnly Property Tare As Decimal
        Public ReadOnly Property NetWeight As Decimal
        Public ReadOnly Property Price As Decimal

        Public Sub New(intStatus As Integer, decTare As Decimal, decNetWeight As Decimal, decPrice As Decimal)
            Status = intStatus
            Tare = decTare
            NetWeight = decNetWeight
            Price = decPrice
        End Sub
    End Class
End Namespace
