' Gives typed access to two columns of an operator data row, a Guid and a barcode string, reading
' and writing each one through the column objects held in m_dtOperator. Each getter casts the
' stored value and turns a failed cast, as with DBNull, into a StrongTypingException, so callers
' should check the matching Is...Null function before reading. The Set...Null methods store DBNull
' in the cell. A small EventArgs class pairs one such row with the DataRowAction that was applied
' to it.
Option Explicit On

Imports System.Data.SqlClient
Imports Valtatia.Logging.clsLogging

Partial Public NotInheritable Class clsDbOperator

    Partial Public Class clsDrOperator
        Inherits System.Data.DataRow

        Public Property OperatorPreviledge() As System.Guid
            Get
                Try
                    ' Casting DBNull to Guid throws InvalidCastException, which the Catch reports
                    ' as a null column.
                    Return CType(Me(Me.m_dtOperator.OperatorPreviledgeColumn), System.Guid)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("The value for column 'OperatorPreviledge' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As System.Guid)
                Me(Me.m_dtOperator.OperatorPreviledgeColumn) = value
            End Set
        End Property

        Public Function IsOperatorPreviledgeNull() As Boolean
            Return Me.IsNull(Me.m_dtOperator.OperatorPreviledgeColumn)
        End Function

        Public Sub SetOperatorPreviledgeNull()
            ' Convert.DBNull is DBNull.Value, which makes IsOperatorPreviledgeNull return True
            ' afterwards.
            Me(Me.m_dtOperator.OperatorPreviledgeColumn) = System.Convert.DBNull
        End Sub

        Public Property OperatorBarcode() As String
            Get
                Try
                    ' A DBNull cell fails this String cast rather than returning Nothing.
                    Return CType(Me(Me.m_dtOperator.OperatorBarcodeColumn), String)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("The value for column 'OperatorBarcode' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtOperator.OperatorBarcodeColumn) = value
            End Set
        End Property

        Public Function IsOperatorBarcodeNull() As Boolean
            Return Me.IsNull(Me.m_dtOperator.OperatorBarcodeColumn)
        End Function

        Public Sub SetOperatorBarcodeNull()
            Me(Me.m_dtOperator.OperatorBarcodeColumn) = System.Convert.DBNull
        End Sub

    End Class

    Public Class clsDtOperatorRowChangeEventArgs
        Inherits System.EventArgs

        Private eventRow As clsDrOperator

        Private eventAction As System.Data.DataRowAction

        ''' <summary>
        ''' Row and action are stored as given, with no check for Nothing.
        ''' </summary>
        Public Sub New(ByVal row As clsDrOperator, ByVal action As System.Data.DataRowAction)
            MyBase.New()
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        Public ReadOnly Property Row() As clsDrOperator
            Get
                Return Me.eventRow
            End Get
        End Property

        Public ReadOnly Property Action() As System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property

    End Class

End Class
