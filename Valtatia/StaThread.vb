Imports System.Threading

''' <summary>Runs code that needs a single-threaded apartment (common dialogs, the clipboard) from any thread.</summary>
Public NotInheritable Class StaThread
    Private Sub New()
    End Sub

    ''' <summary>Runs fFunction on a new STA thread, waits for it and returns its result; its exception is rethrown here.</summary>
    Public Shared Function Run(Of T)(fFunction As Func(Of T)) As T
        If Thread.CurrentThread.GetApartmentState() = ApartmentState.STA Then Return fFunction()
        Dim tResult As T = Nothing
        Dim exCaught As Exception = Nothing
        Dim thWorker As New Thread(Sub()
                                       Try
                                           tResult = fFunction()
                                       Catch ex As Exception
                                           exCaught = ex
                                       End Try
                                   End Sub)
        thWorker.SetApartmentState(ApartmentState.STA)
        thWorker.Start()
        thWorker.Join()
        If exCaught IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(exCaught).Throw()
        Return tResult
    End Function
End Class
