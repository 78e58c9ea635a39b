Imports System.ComponentModel.Design

Namespace MultiPageContainer.MultiPage
''' <summary>
''' Shared helpers only. MustInherit plus a protected constructor stops direct instantiation.
''' </summary>
Friend MustInherit Class DesignerTransactionUtility

    Protected Sub New()
        ' No instance of this class should be created.
    End Sub

    ''' <summary>
    ''' This method begins a new designer transaction and carries out the operation
    ''' described by the TransactionAwareParammedMethod passed in.
    ''' </summary>  
    ''' <param name="dhHost">The designer host.</param>
    ''' <param name="strTransactionName">The name of the transaction.</param>
    ''' <param name="tapmMethod">The transaction aware method.</param>
    ''' <param name="objParam">The transaction specific method parameters.</param>
    ''' <returns>The results of the operation.</returns>
    ''' <seealso cref="System.ComponentModel.Design.DesignerTransaction"/>
    Public Shared Function DoInTransaction(ByVal dhHost As IDesignerHost, _
                                           ByVal strTransactionName As String, _
                                           ByVal tapmMethod As TransactionAwareParammedMethod, _
                                           ByVal objParam As Object) As Object
        ' The transaction object.
        Dim dtTrans As DesignerTransaction = Nothing
        ' On success, Finally commits the transaction. Exceptions other than CheckoutException
        ' keep dtTrans set, so it is also committed before the exception propagates.
        Try
            ' Create a transaction.
            dtTrans = dhHost.CreateTransaction(strTransactionName)

            ' Invoke the method passing it the parameter and obtaining the result.
            Return tapmMethod.Invoke(dhHost, objParam)
        Catch ex As CheckoutException
            ' A CheckoutException is thrown when the user 
            ' cancels the operation. In this case cancel
            ' the transaction.
            If Not dtTrans Is Nothing Then
                dtTrans.Cancel()
                ' Clearing the reference stops Finally from committing a cancelled transaction.
                dtTrans = Nothing
            End If

            ' Rethrows with the original stack, so callers see the cancellation.
            Throw
        Finally
            ' Commit the transaction.
            If Not dtTrans Is Nothing Then dtTrans.Commit()
        End Try
    End Function
End Class

''' <summary>
''' An operation run inside a designer transaction by DesignerTransactionUtility.DoInTransaction.
''' </summary>
Public Delegate Function TransactionAwareParammedMethod(ByVal dhHost As IDesignerHost, ByVal objParam As Object) As Object
End Namespace
