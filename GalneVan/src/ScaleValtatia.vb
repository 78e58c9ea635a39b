''' <summary>
''' Wraps one scale from the shared Valtatia hardware interface and reports its readings through
''' OnWeightObtained.
''' </summary>
Public Class ScaleValtatia
    Inherits ScaleBase
    Implements IDisposable

    Private WithEvents m_sScale As Valtatia.HardwareInterface.Client.Scale
    Private m_blnDisposed As Boolean

    Public Overrides ReadOnly Property SupportsZeroCommand As Boolean = False

    Public Sub New(strDeviceName As String)
        ' The shared interface is connected only if not already open, so several scales can be
        ' constructed against one connection.
        If Valtatia.HardwareInterface.Client.Interface.IsOpen = False Then
            Valtatia.HardwareInterface.Client.Interface.Connect()
        End If
        m_sScale = Valtatia.HardwareInterface.Client.Interface.GetScale(strDeviceName)
    End Sub

    Private Sub KillScale()
        ' The null-conditional call lets KillScale run again after the reference is cleared.
        m_sScale?.Dispose()
        m_sScale = Nothing
    End Sub

    Public Overrides Sub SetParams(decTareKg As Decimal, decPricePerUnitIncTax As Decimal)
        ' The middle argument is always an empty string.
        m_sScale.SetScaleData(decTareKg, String.Empty, decPricePerUnitIncTax)
    End Sub

    Private Sub m_sScale_ScaleData(sender As Object, e As Valtatia.HardwareInterface.Client.ScaleDataEventArgs) Handles m_sScale.ScaleData
        ' Status 0 maps to Valid and any other value to Offline; tare, weight and price are
        ' forwarded in both cases.
        If e.Status = 0 Then
            OnWeightObtained(ScaleStatusEnum.Valid, e.Tare, e.NetWeight, e.Price)
        Else
            OnWeightObtained(ScaleStatusEnum.Offline, e.Tare, e.NetWeight, e.Price)
        End If
    End Sub

    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        If Not m_blnDisposed Then
            If disposing Then
                KillScale()
            End If
        End If
        ' The flag is set even when disposing is False, so a later Dispose(True) will not release
        ' the scale.
        m_blnDisposed = True
    End Sub

    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        ' Suppresses finalization, since the scale was released above.
        GC.SuppressFinalize(Me)
    End Sub

End Class
