' Wraps one row of the CUSTOMER table as typed properties over the owning table's column objects,
' which are reached through m_dtCUSTOMER, and defines the event argument that pairs such a row
' with a DataRowAction. Each nullable column has three members: a property whose getter casts the
' stored value and turns a failed cast into a StrongTypingException, an Is...Null check, and a
' Set...Null method. Callers are expected to test Is...Null before reading any column that may
' hold DBNull, because the getters never return a default.
Partial Class clsDbCUSTOMER

    Partial Public Class clsDrCUSTOMER
        Inherits Global.System.Data.DataRow

        Public Property fldCustomerABN() As String
            Get
                ' Any InvalidCastException from the cast is rewrapped, not only the DBNull case
                ' the message names, and the original exception is kept as the inner exception.
                Try
                    Return CType(Me(Me.m_dtCUSTOMER.fldCustomerABNColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'fldCustomerABN' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                ' Writes go through the DataRow indexer, so the column's own type and constraint
                ' checks and the table's change events apply to every assignment.
                Me(Me.m_dtCUSTOMER.fldCustomerABNColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Reading through IsNull first is the only way to learn that the ABN is missing without
        ''' catching the StrongTypingException thrown by the getter.
        ''' </summary>
        Public Function IsfldCustomerABNNull() As Boolean
            Return Me.IsNull(Me.m_dtCUSTOMER.fldCustomerABNColumn)
        End Function

        Public Sub SetfldCustomerABNNull()
            ' Null is stored as DBNull rather than Nothing, which is the value IsNull tests for.
            Me(Me.m_dtCUSTOMER.fldCustomerABNColumn) = Global.System.Convert.DBNull
        End Sub

        Public Property fldCustomerContact1() As String
            Get
                Try
                    Return CType(Me(Me.m_dtCUSTOMER.fldCustomerContact1Column), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'fldCustomerContact1' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtCUSTOMER.fldCustomerContact1Column) = value
            End Set
        End Property

        Public Function IsfldCustomerContact1Null() As Boolean
            Return Me.IsNull(Me.m_dtCUSTOMER.fldCustomerContact1Column)
        End Function

        Public Sub SetfldCustomerContact1Null()
            Me(Me.m_dtCUSTOMER.fldCustomerContact1Column) = Global.System.Convert.DBNull
        End Sub

        Public Property fldCustomerContact2() As String
            Get
                Try
                    Return CType(Me(Me.m_dtCUSTOMER.fldCustomerContact2Column), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'fldCustomerContact2' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtCUSTOMER.fldCustomerContact2Column) = value
            End Set
        End Property

        Public Function IsfldCustomerContact2Null() As Boolean
            Return Me.IsNull(Me.m_dtCUSTOMER.fldCustomerContact2Column)
        End Function

        Public Sub SetfldCustomerContact2Null()
            Me(Me.m_dtCUSTOMER.fldCustomerContact2Column) = Global.System.Convert.DBNull
        End Sub

        Public Property fldCustomerActive() As Boolean
            Get
                Try
                    ' A DBNull in this column fails the Boolean cast, so an unset flag reads as an
                    ' exception and never as False.
                    Return CType(Me(Me.m_dtCUSTOMER.fldCustomerActiveColumn), Boolean)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'fldCustomerActive' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Boolean)
                Me(Me.m_dtCUSTOMER.fldCustomerActiveColumn) = value
            End Set
        End Property

        Public Function IsfldCustomerActiveNull() As Boolean
            Return Me.IsNull(Me.m_dtCUSTOMER.fldCustomerActiveColumn)
        End Function

        Public Sub SetfldCustomerActiveNull()
            Me(Me.m_dtCUSTOMER.fldCustomerActiveColumn) = Global.System.Convert.DBNull
        End Sub

        Public Property fldCustomerPoints() As Long
            Get
                Try
                    ' The cast to Long also fails on DBNull, so zero points and no points stay
                    ' distinct: zero returns 0, while a null throws.
                    Return CType(Me(Me.m_dtCUSTOMER.fldCustomerPointsColumn), Long)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'fldCustomerPoints' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Long)
                Me(Me.m_dtCUSTOMER.fldCustomerPointsColumn) = value
            End Set
        End Property

        Public Function IsfldCustomerPointsNull() As Boolean
            Return Me.IsNull(Me.m_dtCUSTOMER.fldCustomerPointsColumn)
        End Function

        Public Sub SetfldCustomerPointsNull()
            ' After this call IsfldCustomerPointsNull returns True, and reading fldCustomerPoints
            ' throws until a value is assigned again.
            Me(Me.m_dtCUSTOMER.fldCustomerPointsColumn) = Global.System.Convert.DBNull
        End Sub
    End Class

    '''<summary>
    '''Row event argument class
    '''</summary>
    Public Class clsDtCUSTOMERRowChangeEventArgs
        Inherits Global.System.EventArgs

        ''' <summary>
        ''' Both fields are set only by the constructor and exposed read-only, so a handler sees the
        ''' row and action as they were when the event was raised.
        ''' </summary>
        Private eventRow As clsDrCUSTOMER
        Private eventAction As Global.System.Data.DataRowAction

        Public Sub New(ByVal row As clsDrCUSTOMER, ByVal action As Global.System.Data.DataRowAction)
            MyBase.New()
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        Public ReadOnly Property Row() As clsDrCUSTOMER
            Get
                Return Me.eventRow
            End Get
        End Property

        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class
End Class
