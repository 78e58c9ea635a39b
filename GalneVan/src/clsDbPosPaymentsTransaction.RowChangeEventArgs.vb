' Carries one payment-transaction row and the DataRowAction describing what happened to it, as a
' read-only pair passed to row-change event handlers.
Option Strict Off
Option Explicit On

Partial Public NotInheritable Class clsDbPosPaymentsTransaction

    Public Class clsDtPosPaymentsTransactionRowChangeEventArgs
        Inherits EventArgs

        Private eventRow As clsDrPosPaymentsTransaction
        Private eventAction As DataRowAction

        ''' <summary>
        ''' Both values are stored only here and no setters exist, so a handler sees exactly the row
        ''' and action given at construction.
        ''' </summary>
        Public Sub New(ByVal row As clsDrPosPaymentsTransaction, ByVal action As DataRowAction)
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        Public ReadOnly Property Row() As clsDrPosPaymentsTransaction
            Get
                Return Me.eventRow
            End Get
        End Property

        Public ReadOnly Property Action() As DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class
End Class
