' Wraps a point-of-service scale driver as a ScaleBase. The constructor finds and opens a matching
' device, then starts a background thread that keeps polling the weight until an exit event is
' set. Each reading is converted to kilograms and raised through OnWeightObtained with the tare
' and a price rounded to two decimals. StopScale, run only by Dispose, stops the thread before it
' releases the device, so the thread never reads a closed scale.
Imports Microsoft.PointOfService

''' <summary>
''' Scale implementation that uses an OPOS scale driver.
''' </summary>
''' <remarks></remarks>
Public Class ScaleOpos
    Inherits ScaleBase
    Implements IDisposable

    ''' <summary>
    ''' Milliseconds, used both to claim the device and as the blocking limit of each weight read.
    ''' </summary>
    Private Const READ_TIMEOUT As Integer = 1000

    Private m_peExplorer As PosExplorer
    Private m_strDeviceName As String

    Private WithEvents m_sScale As Scale
    Private m_blnDisposed As Boolean

    Private m_tReadThread As Threading.Thread
    ''' <summary>
    ''' Signalled by StopScale to end ReadThread, and reset by StartScale so that a later start does
    ''' not exit at once.
    ''' </summary>
    Private m_mreThreadExit As New Threading.ManualResetEvent(False)


#Region " Constructor & properites "

    Public Sub New(peExplorer As PosExplorer, strDeviceName As String)
        MyBase.New()

        m_peExplorer = peExplorer
        m_strDeviceName = strDeviceName

        StartScale()
        ' StartScale leaves m_sScale as Nothing unless some device opened fully, so the object is
        ' never built without a scale.
        If m_sScale Is Nothing Then Throw New ApplicationException("Unable to open scale device.")
    End Sub


    ''' <summary>
    ''' Passes straight through to the device, so it must not be used after Dispose has set m_sScale
    ''' to Nothing.
    ''' </summary>
    Public Property DeviceEnabled As Boolean
        Get
            Return m_sScale.DeviceEnabled
        End Get
        Set(value As Boolean)
            m_sScale.DeviceEnabled = value
        End Set
    End Property

#End Region

#Region " Public methods "

    Private Sub StartScale()
        m_mreThreadExit.Reset()

        For Each di As DeviceInfo In m_peExplorer.GetDevices(DeviceType.Scale)
            ' A device matches on its service object name or on any of its logical names, and the
            ' first one that opens is kept.
            If di.ServiceObjectName = m_strDeviceName Or di.LogicalNames.Contains(m_strDeviceName) Then
                Try
                    m_sScale = m_peExplorer.CreateInstance(di)
                    ' Open, claim and enable must run in this order; a failure at any step falls
                    ' into the Catch and the next device is tried.
                    m_sScale.Open()
                    m_sScale.Claim(READ_TIMEOUT)
                    m_sScale.AutoDisable = False
                    m_sScale.DeviceEnabled = True

                    ' Start the read thread
                    m_tReadThread = New Threading.Thread(AddressOf ReadThread)
                    m_tReadThread.IsBackground = True
                    m_tReadThread.Name = "Scale thread"
                    m_tReadThread.Start()

                    ' Exit the function because we have successfully connected to the scale
                    Return
                Catch ex As Exception
                    'Continue in case of error and try to connect to the next scale
                    Try
                        ' Undoes whatever part of the open succeeded, so a half-opened device is
                        ' not left claimed.
                        If m_sScale IsNot Nothing Then
                            If m_sScale.Claimed Then
                                m_sScale.Release()
                            End If
                            m_sScale.Close()
                        End If
                    Catch
                        ''Ignore exceptions
                    End Try
                    m_sScale = Nothing
                End Try
            End If
        Next
    End Sub

    Private Sub StopScale()

        ' Stop the scale read thread if it is running
        If m_tReadThread IsNot Nothing AndAlso m_tReadThread.IsAlive Then
            m_mreThreadExit.Set()
            ' Two seconds allows for a ReadWeight blocked for up to READ_TIMEOUT before the thread
            ' sees the exit event.
            If Not m_tReadThread.Join(2000) Then
                m_tReadThread.Abort()
            End If
            m_tReadThread = Nothing
        End If

        ' Release the scale device
        Try
            If m_sScale IsNot Nothing Then
                If m_sScale.Claimed Then
                    ' Disables before release, the reverse of the order used when opening.
                    m_sScale.DeviceEnabled = False
                    m_sScale.Release()
                End If
                m_sScale.Close()
                m_sScale = Nothing
            End If
        Catch ex As Exception
            ''Ignore exceptions
        End Try

    End Sub

#End Region

#Region " Private methods "

    Private Sub ReadThread()

        Try
            ' WaitOne(0) only checks the event without blocking; the pacing comes from ReadWeight
            ' blocking inside GetWeight.
            While Not m_mreThreadExit.WaitOne(0)
                Try
                    Dim decWeight As Decimal = GetWeight()
                    ' The status is always Valid here; for example 0.412 kg at 3.00 per unit gives
                    ' 1.236, rounded to 1.24.
                    OnWeightObtained(ScaleStatusEnum.Valid, TareKg, decWeight, Math.Round(decWeight * PricePerUnitIncTax, 2))
                Catch
                    ''Ignore error
                End Try
            End While
        Catch
            ''Ignore error
        End Try

    End Sub


    Private Function GetWeight() As Decimal
        ' Throws when the device is not ready, and ReadThread swallows the error and polls again.
        If m_sScale IsNot Nothing AndAlso m_sScale.Claimed AndAlso m_sScale.DeviceEnabled Then
            Dim decWeight As Decimal = m_sScale.ReadWeight(READ_TIMEOUT)

            ' Convert to KGS
            Select Case m_sScale.WeightUnit
                Case WeightUnit.Gram
                    ' 1250 g becomes 1.25 kg; unknown units pass through unchanged.
                    Return decWeight / 1000
                Case WeightUnit.Kilogram
                    Return decWeight
                Case WeightUnit.Ounce
                    Return decWeight / 35.274
                Case WeightUnit.Pound
                    Return decWeight / 2.20462
                Case Else
                    Return decWeight
            End Select
        Else
            Throw New ApplicationException("Scale not ready.")
        End If

    End Function


#End Region

#Region " IDisposable support "
    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.m_blnDisposed Then
            If disposing Then
                ' StopScale runs only on the first explicit Dispose.
                StopScale()
            End If

        End If
        Me.m_blnDisposed = True
    End Sub

#Region " IDisposable Support "
    ' Do not change or add Overridable to these methods.
    ' Put cleanup code in Dispose(ByVal disposing As Boolean).
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#End Region


End Class
