' Routes scans to one active receiver. Each new ScanReceiver is pushed onto a shared list, and
' SubmitScan hands every scan only to the newest live one. That receiver posts OnScanEvent to the
' synchronization context it captured when it was built. The top receiver's Enabled flag drives
' PosHardware.ScannerEnabled. Disposing a receiver removes it and restores the flag of the one
' below it, or turns the scanner off when none remain; every list access holds ms_objSyncRoot.
Imports Microsoft.PointOfService

Public Class ScanReceiver
    Implements IDisposable

#Region "Events"

    Public Event OnScanEvent(sender As Object, e As modPosEventArgs.ScannerEventArgs)

#End Region

#Region "Shared Methods"

    Private Shared ReadOnly ms_objSyncRoot As New Object()
    ''' <summary>
    ''' Used as a stack: the last element is the current receiver, and whichever locked member
    ''' touches it first creates it.
    ''' </summary>
    Private Shared ms_lstReceiverStack As List(Of ScanReceiver)

    Private Shared ReadOnly Property CurrentReceiver() As ScanReceiver
        Get
            SyncLock ms_objSyncRoot
                If ms_lstReceiverStack Is Nothing Then
                    ms_lstReceiverStack = New List(Of ScanReceiver)
                End If

                If ms_lstReceiverStack.Count > 0 Then
                    Return ms_lstReceiverStack(ms_lstReceiverStack.Count - 1)
                Else
                    Return Nothing
                End If
            End SyncLock
        End Get
    End Property

    Private Shared Sub AddReceiver(ByVal srScanReceiver As ScanReceiver)

        SyncLock ms_objSyncRoot
            If ms_lstReceiverStack Is Nothing Then
                ms_lstReceiverStack = New List(Of ScanReceiver)
            End If

            ms_lstReceiverStack.Add(srScanReceiver)

            ' A new receiver's m_blnEnabled is still False here, so pushing one turns the hardware
            ' scanner off until that receiver sets Enabled.
            PosHardware.ScannerEnabled = srScanReceiver.m_blnEnabled
        End SyncLock

    End Sub

    Private Shared Sub RemoveReceiver(ByVal srScanReceiver As ScanReceiver)

        SyncLock ms_objSyncRoot
            If ms_lstReceiverStack Is Nothing Then
                ms_lstReceiverStack = New List(Of ScanReceiver)
            End If

            If ms_lstReceiverStack.Contains(srScanReceiver) Then
                ms_lstReceiverStack.Remove(srScanReceiver)
            End If

            ' Removing a receiver that is not on top leaves the top unchanged, so this just
            ' reasserts the top receiver's flag.
            If ms_lstReceiverStack.Count > 0 Then
                PosHardware.ScannerEnabled = ms_lstReceiverStack(ms_lstReceiverStack.Count - 1).m_blnEnabled
            Else
                PosHardware.ScannerEnabled = False
            End If
        End SyncLock

    End Sub

    Public Shared Sub SubmitScan(ByVal strBarcode As String, bcsType As BarCodeSymbology)

        Dim srScanReceiver As ScanReceiver = CurrentReceiver

        If Not srScanReceiver Is Nothing Then
            srScanReceiver.DispatchScan(strBarcode, bcsType)
        End If

    End Sub

#End Region

#Region "Construction/Deconstruction"

    Public Sub New()

        AddReceiver(Me)

        ' Events are raised through the constructing thread's synchronization context (its
        ' Windows Forms message loop), so construct on the thread that should handle scans.
        ' (Mono's WPF Dispatcher neither implements this BeginInvoke nor runs in a Windows Forms loop.)
        m_dInvocationContext = If(System.Threading.SynchronizationContext.Current, New System.Threading.SynchronizationContext())

    End Sub

#End Region

#Region "Private Methods"

    Private Sub DispatchScan(ByVal strBarcode As String, bcsType As BarCodeSymbology)

        ' A disabled or disposed top receiver swallows the scan rather than passing it down. For
        ' example, if A is enabled and then B is created and left disabled, scans reach B and are
        ' dropped, and A sees none until B is disposed.
        If Not m_blnDisposed Then
            If Enabled Then
                ' Post returns at once, so the scan source never waits on handlers; handler
                ' exceptions are swallowed.
                m_dInvocationContext.Post(Sub(o)
                                                                Try
                                                                    RaiseEvent OnScanEvent(Me, New modPosEventArgs.ScannerEventArgs(strBarcode, bcsType))
                                                                Catch ex As Exception

                                                                End Try
                                                            End Sub, Nothing)
            End If
        End If

    End Sub

#End Region

#Region "Public Properties"

    Public Property Enabled() As Boolean
        Get
            Return m_blnEnabled
        End Get
        Set(ByVal blnEnabled As Boolean)
            m_blnEnabled = blnEnabled
            ' A covered receiver only stores the flag; RemoveReceiver applies it once that
            ' receiver is on top again.
            If Me Is CurrentReceiver Then
                PosHardware.ScannerEnabled = blnEnabled
            End If
        End Set
    End Property

#End Region

#Region "Private Variables"

    ''' <summary>
    ''' When the constructing thread has no context, this is a base SynchronizationContext, whose
    ''' Post queues to the thread pool, so handlers run on pool threads.
    ''' </summary>
    Private ReadOnly m_dInvocationContext As System.Threading.SynchronizationContext
    Private m_blnEnabled As Boolean = False
    Private m_blnDisposed As Boolean

#End Region

#Region "IDisposable Support"

    Public Sub Dispose() Implements IDisposable.Dispose

        ' Later calls do nothing, so the receiver leaves the list once.
        If Not m_blnDisposed Then
            RemoveReceiver(Me)
            m_blnDisposed = True
        End If

    End Sub

#End Region

End Class
