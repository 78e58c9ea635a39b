''' <summary>
''' Scale implementation that interacts with the POS hardware simulator.
''' </summary>
''' <remarks></remarks>
Public Class ScaleSimulator
    Inherits ScaleBase
    Implements IDisposable


    ''' <summary>
    ''' WithEvents lets the WeightObtained handler below forward simulator weights.
    ''' </summary>
    Private WithEvents m_objSimulator As frmSimulator


    Private m_blnDisposed As Boolean


#Region " Constructor & properties "

    ''' <summary>
    ''' The simulated scale is opened here and closed only in Dispose.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        ' Set the reference to the simulator
        Me.m_objSimulator = SimulatorManager.Simulator

        ' Open the simulated scale; it reports weights from now on.
        Me.m_objSimulator.ScaleOpen = True
        Me.m_objSimulator.ScaleActive = True
    End Sub

#End Region

#Region " Simulator event handlers "

    ''' <summary>
    ''' Weights are passed on unchanged, so the simulator must already report kilograms. The
    ''' price is the unit price given by SetParams times the net weight.
    ''' </summary>
    Private Sub m_objSimulator_WeightObtained(decWeight As Decimal) Handles m_objSimulator.WeightObtained
        Dim decTare, decPrice As Decimal
        SyncLock Me
            decTare = TareKg
            decPrice = PricePerUnitIncTax
        End SyncLock
        OnWeightObtained(If(decWeight < 0, ScaleStatusEnum.Underflow, ScaleStatusEnum.Valid), decTare, decWeight - decTare, Math.Round((decWeight - decTare) * decPrice, 2))
    End Sub

#End Region

#Region " IDisposable support "

    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.m_blnDisposed Then
            If disposing Then
                'Free other state (managed objects).
                Me.m_objSimulator.ScaleActive = False
                Me.m_objSimulator.ScaleOpen = False
                RemoveHandler Me.m_objSimulator.WeightObtained, AddressOf m_objSimulator_WeightObtained
            End If

        End If
        Me.m_blnDisposed = True
    End Sub

#Region " IDisposable Support "

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

#End Region

End Class
