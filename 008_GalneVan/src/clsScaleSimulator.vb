''' <summary>
''' Scale implementation that interacts with the POS hardware simulator.
''' </summary>
''' <remarks></remarks>
Public Class clsScaleSimulator
    Inherits clsScale
    Implements IDisposable


    ''' <summary>
    ''' WithEvents lets the WeightObtained handler below forward simulator weights.
    ''' </summary>
    Private WithEvents m_objSimulator As frmSimulator


    Private m_blnDisposed As Boolean
    Private m_blnEnabled As Boolean


#Region " Constructor & properties "

    ''' <summary>
    ''' The simulated scale is opened here and closed only in Dispose. StartScale and StopScale
    ''' only toggle ScaleActive in between, so they can be called repeatedly.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        ' Set the reference to the simulator
        Me.m_objSimulator = SimulatorManager.Simulator

        ' Open the simulated scale
        Me.m_objSimulator.ScaleOpen = True
    End Sub

    ''' <summary>
    ''' This is only a stored flag. Simulator weights are forwarded whether or not it is set.
    ''' </summary>
    Public Overrides Property DeviceEnabled As Boolean
        Get
            SyncLock Me
                Return m_blnEnabled
            End SyncLock
        End Get
        Set(value As Boolean)
            Debugger.Break()  ' Setting the device enabled property should never be done like this
            ' (You should not set this simulated property yourself - it is done by the code below)
            SyncLock Me
                m_blnEnabled = value
            End SyncLock
        End Set
    End Property

#End Region

#Region " Public methods "

    Public Overrides Sub StartScale()
        Me.m_objSimulator.ScaleActive = True
    End Sub


    Public Overrides Sub StopScale()
        Me.m_objSimulator.ScaleActive = False
    End Sub

#End Region

#Region " Simulator event handlers "

    ''' <summary>
    ''' Weights are passed on unchanged, so the simulator must already report kilograms.
    ''' </summary>
    Private Sub m_objSimulator_WeightObtained(decWeight As Decimal) Handles m_objSimulator.WeightObtained
        OnWeightObtained(decWeight)
    End Sub

#End Region

#Region " IDisposable support "

    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.m_blnDisposed Then
            If disposing Then
                'Free other state (managed objects).
                Me.m_objSimulator.ScaleOpen = False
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
