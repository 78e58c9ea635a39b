' Carries the outcome of asynchronous service calls to their completion handlers: one class per
' operation, each returning a string, a StockLevel or a StockLevel array. The completed operation
' builds an instance from its output array plus any error, cancel flag and caller state. The
' handler then reads Result, which checks for failure before casting the first output.
Namespace PCSWebService

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class Sync_Products_DataTableCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Outputs of the finished call; only element 0 is ever read, so the array must hold at
        ''' least one element before Result is used.
        ''' </summary>
        Private results() As Object

        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' Throws if the call was cancelled or ended in error, so a failed call never
                ' reaches the cast below.
                Me.RaiseExceptionIfNecessary
                ' A Nothing element yields Nothing, while a non-string element throws
                ' InvalidCastException.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class QueryProductCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As StockLevel
            Get
                Me.RaiseExceptionIfNecessary
                ' Same check-then-cast order as above, giving a single StockLevel.
                Return CType(Me.results(0),StockLevel)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class QueryProductsMultipleCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As StockLevel()
            Get
                Me.RaiseExceptionIfNecessary()
                ' Element 0 must itself be a StockLevel array, not a list of separate items.
                Return CType(Me.results(0), StockLevel())
            End Get
        End Property
    End Class
End Namespace
