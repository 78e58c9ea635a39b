' Tracks which registers an operator is logged in on, using an OperatorLoggedIn table whose rows
' hold an operator code, a register and a last-seen UTC time. Each of the three shared database
' methods opens its own connection and transaction. Each first deletes rows not seen for over a
' minute, then runs its own query or delete in the same transaction and commits, so stale logins
' are gone before anything is read or removed. The nested typed DataTable, row and event-args
' classes give a strongly typed in-memory view of the same three columns. Their column names come
' from field-name members of the enclosing class.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbOperatorLoggedIn


    ''' <summary>
    ''' Returns the register from one remaining row for the operator, or Nothing when no login
    ''' survives the purge. The code arrives as a String but is bound to an Int parameter, so a
    ''' non-numeric value fails only when the command executes. With no ORDER BY, the database picks
    ''' which row comes back when the operator is on several registers.
    ''' </summary>
    Public Shared Function GetOperatorLoggedIn(ByVal intOperatorCode As String) As String
        ' Stays Nothing unless a row is read, which is how callers see "not logged in".
        Dim strRegister As String = Nothing
        ' Issue SQL
        Dim sqlcon As SqlClient.SqlConnection
        Dim sqltran As SqlClient.SqlTransaction
        Dim sqlParam As SqlClient.SqlParameter
        Dim strSQL As String

        sqlcon = New SqlClient.SqlConnection(g_strConnectionString)
        Using sqlcon

            sqlcon.Open()
            ' The purge and the lookup share one transaction, so the read sees the table as just
            ' cleaned. If either command throws, disposing the uncommitted transaction rolls back
            ' the purge too.
            sqltran = sqlcon.BeginTransaction()
            Using sqltran

                ' Removes logins whose LastSeenUTC is over one minute old by the database clock.
                ' At 10:00:30 UTC, a row last seen at 09:59:20 is deleted and one seen at 09:59:40
                ' stays. Every method here starts with this statement, so a terminal must refresh
                ' LastSeenUTC more often than once a minute to remain listed.
                strSQL = "" &
                "DELETE FROM [OperatorLoggedIn] WHERE [LastSeenUTC] < DATEADD(minute, -1, GETUTCDATE())"
                Using sqlcmd = New SqlClient.SqlCommand(strSQL, sqlcon, sqltran)
                    ' A five-second limit per command: a blocked table raises a SqlException
                    ' instead of waiting indefinitely.
                    sqlcmd.CommandTimeout = 5
                    sqlcmd.ExecuteNonQuery()
                End Using

                strSQL = "" &
              "SELECT [Register] " &
              "FROM [OperatorLoggedIn] " &
              "WHERE [OperatorCode] = @OperatorCode"

                Using sqlcmd = New SqlClient.SqlCommand(strSQL, sqlcon, sqltran)
                    sqlcmd.CommandTimeout = 5
                    'Add in parameter
                    sqlParam = New SqlClient.SqlParameter()
                    sqlParam.ParameterName = "@OperatorCode"
                    ' Declared Int while the value is a String; SqlClient converts it when the
                    ' command runs.
                    sqlParam.SqlDbType = SqlDbType.Int
                    sqlParam.Value = intOperatorCode
                    sqlcmd.Parameters.Add(sqlParam)
                    Using sqlReader = sqlcmd.ExecuteReader()
                        'Read in the reader data
                        If sqlReader.Read() Then
                            ' Only the first row is read; a DBNull register would make this cast
                            ' throw.
                            strRegister = CType(sqlReader(0), String)
                        End If
                        sqlReader.Close()
                    End Using
                End Using

                ' Reached only when both commands succeeded, making the purge permanent along with
                ' the read.
                sqltran.Commit()
            End Using
            sqlcon.Close()
        End Using

        Return strRegister
    End Function
    ''' <summary>
    ''' Like GetOperatorLoggedIn, but returns every live register for the operator, newest
    ''' LastSeenUTC first, so index 0 is the most recently active terminal. An operator with no live
    ''' login gets an empty list, never Nothing.
    ''' </summary>
    Public Shared Function GetOperatorLoggedInTerminals(ByVal intOperatorCode As String) As List(Of String)

        Dim strTerminals As New List(Of String)

        ' Issue SQL
        Dim sqlcon As SqlClient.SqlConnection
        Dim sqltran As SqlClient.SqlTransaction
        Dim sqlParam As SqlClient.SqlParameter
        Dim strSQL As String

        sqlcon = New SqlClient.SqlConnection(g_strConnectionString)
        Using sqlcon

            sqlcon.Open()
            sqltran = sqlcon.BeginTransaction()
            Using sqltran

                strSQL = "" &
                "DELETE FROM [OperatorLoggedIn] WHERE [LastSeenUTC] < DATEADD(minute, -1, GETUTCDATE())"
                Using sqlcmd = New SqlClient.SqlCommand(strSQL, sqlcon, sqltran)
                    sqlcmd.CommandTimeout = 5
                    sqlcmd.ExecuteNonQuery()
                End Using

                strSQL = "" &
                "SELECT [Register] " &
                "FROM [OperatorLoggedIn] " &
                "WHERE [OperatorCode] = @OperatorCode " &
                "ORDER BY [LastSeenUTC] DESC"

                Using sqlcmd = New SqlClient.SqlCommand(strSQL, sqlcon, sqltran)
                    sqlcmd.CommandTimeout = 5
                    'Add in parameter
                    sqlParam = New SqlClient.SqlParameter()
                    sqlParam.ParameterName = "@OperatorCode"
                    sqlParam.SqlDbType = SqlDbType.Int
                    sqlParam.Value = intOperatorCode
                    sqlcmd.Parameters.Add(sqlParam)
                    Using sqlReader = sqlcmd.ExecuteReader()
                        ' The Finally closes the reader before Commit runs, even if a cast fails
                        ' while looping; the surrounding Using would also close it.
                        Try
                            'Read in the reader data
                            Do While sqlReader.Read()
                                strTerminals.Add(CType(sqlReader(0), String))
                            Loop
                        Finally
                            sqlReader.Close()
                        End Try
                    End Using
                End Using

                sqltran.Commit()
            End Using
            sqlcon.Close()
        End Using

        Return strTerminals

    End Function
    ''' <summary>
    ''' Deletes the operator's login on one register after the usual one-minute purge; the
    ''' operator's rows on other registers are untouched. A row that is absent, or was just purged,
    ''' simply matches nothing and raises no error.
    ''' </summary>
    Public Shared Sub LogOffUser(ByVal intOperatorCode As String, ByVal strRegister As String)

        ' Issue SQL
        Dim sqlcon As SqlClient.SqlConnection
        Dim sqltran As SqlClient.SqlTransaction
        Dim sqlParam As SqlClient.SqlParameter
        Dim strSQL As String

        sqlcon = New SqlClient.SqlConnection(g_strConnectionString)
        Using sqlcon

            sqlcon.Open()
            sqltran = sqlcon.BeginTransaction()
            Using sqltran

                strSQL = "" &
                "DELETE FROM [OperatorLoggedIn] WHERE [LastSeenUTC] < DATEADD(minute, -1, GETUTCDATE())"
                Using sqlcmd = New SqlClient.SqlCommand(strSQL, sqlcon, sqltran)
                    sqlcmd.CommandTimeout = 5
                    sqlcmd.ExecuteNonQuery()
                End Using

                strSQL = "" &
                "DELETE FROM [OperatorLoggedIn] " &
                "WHERE [Register] = @Register AND [OperatorCode] = @OperatorCode"

                Using sqlcmd = New SqlClient.SqlCommand(strSQL, sqlcon, sqltran)
                    sqlcmd.CommandTimeout = 5
                    'Add in parameter
                    sqlParam = New SqlClient.SqlParameter()
                    sqlParam.ParameterName = "@Register"
                    ' The register is matched as VarChar while the operator code below is matched
                    ' as Int; both must match for a row to go.
                    sqlParam.SqlDbType = SqlDbType.VarChar
                    sqlParam.Value = strRegister
                    sqlcmd.Parameters.Add(sqlParam)

                    'Add in parameter
                    sqlParam = New SqlClient.SqlParameter()
                    sqlParam.ParameterName = "@OperatorCode"
                    sqlParam.SqlDbType = SqlDbType.Int
                    sqlParam.Value = intOperatorCode
                    sqlcmd.Parameters.Add(sqlParam)

                    ' The affected-row count is ignored, so callers cannot tell whether a login
                    ' was actually removed.
                    sqlcmd.ExecuteNonQuery()
                End Using

                sqltran.Commit()
            End Using
            sqlcon.Close()
        End Using

    End Sub

#Region " clsDtOperatorLoggedIn "
    ''' <summary>
    ''' Typed DataTable for the three OperatorLoggedIn columns, handing out clsDrOperatorLoggedIn
    ''' rows and raising typed change events.
    ''' </summary>
    Public Class clsDtOperatorLoggedIn
        Inherits System.Data.TypedTableBase(Of clsDrOperatorLoggedIn)

        ''' <summary>
        ''' Cached column objects that the row properties index by, avoiding lookups by name.
        ''' InitClass creates them; InitVars re-binds them to existing columns after Clone or
        ''' deserialization.
        ''' </summary>
        Private m_dcOperatorCode As DataColumn
        Private m_dcRegister As DataColumn
        Private m_dcLastSeenUTC As DataColumn

        Public Sub New()
            MyBase.New()
            Me.TableName = "OperatorLoggedIn"
            ' Column creation is wrapped in BeginInit/EndInit so the table finishes initialising
            ' only once all three columns exist.
            Me.BeginInit()
            InitClass()
            Me.EndInit()
        End Sub
        ''' <summary>
        ''' Copies the name, prefix and capacity, plus case sensitivity, locale and namespace only
        ''' where they differ from the parent DataSet. Inherited settings therefore stay inherited.
        ''' It reads table.DataSet, so the source table must belong to a DataSet, and it builds no
        ''' columns.
        ''' </summary>
        Friend Sub New(ByVal table As DataTable)
            MyBase.New()
            Me.TableName = table.TableName
            If (table.CaseSensitive <> table.DataSet.CaseSensitive) Then
                Me.CaseSensitive = table.CaseSensitive
            End If
            If (table.Locale.ToString <> table.DataSet.Locale.ToString) Then
                Me.Locale = table.Locale
            End If
            If (table.Namespace <> table.DataSet.Namespace) Then
                Me.Namespace = table.Namespace
            End If
            Me.Prefix = table.Prefix
            Me.MinimumCapacity = table.MinimumCapacity
        End Sub
        ''' <summary>
        ''' Deserialization restores the columns in the base constructor; InitVars then points the
        ''' cached fields at them.
        ''' </summary>
        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
            InitVars()
        End Sub
        Public ReadOnly Property OperatorCodeColumn() As DataColumn
            Get
                Return Me.m_dcOperatorCode
            End Get
        End Property
        Public ReadOnly Property RegisterColumn() As DataColumn
            Get
                Return Me.m_dcRegister
            End Get
        End Property
        Public ReadOnly Property LastSeenUTCColumn() As DataColumn
            Get
                Return Me.m_dcLastSeenUTC
            End Get
        End Property
        ''' <summary>
        ''' Rows.Count includes rows marked Deleted that have not yet been accepted.
        ''' </summary>
        Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property
        ''' <summary>
        ''' The cast holds because NewRowFromBuilder makes every row of this table a
        ''' clsDrOperatorLoggedIn.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal index As Integer) As clsDrOperatorLoggedIn
            Get
                Return CType(Me.Rows(index), clsDrOperatorLoggedIn)
            End Get
        End Property

        Public Event OperatorLoggedInRowChanging As OperatorLoggedInRowChangeEventHandler
        Public Event OperatorLoggedInRowChanged As OperatorLoggedInRowChangeEventHandler
        Public Event OperatorLoggedInRowDeleting As OperatorLoggedInRowChangeEventHandler
        Public Event OperatorLoggedInRowDeleted As OperatorLoggedInRowChangeEventHandler

        Public Overloads Sub AddOperatorLoggedInRow(ByVal row As clsDrOperatorLoggedIn)
            Me.Rows.Add(row)
        End Sub
        ''' <summary>
        ''' Values are placed by position, so the array order (code, register, last seen) must match
        ''' the column order set in InitClass. The code is a Short here, matching the column type,
        ''' whereas the database methods take it as a String.
        ''' </summary>
        Public Overloads Function AddOperatorLoggedInRow(ByVal OperatorCode As Short, ByVal Register As String, ByVal LastSeenUTC As DateTime) As clsDrOperatorLoggedIn
            Dim rowOperatorLoggedIn As clsDrOperatorLoggedIn = CType(Me.NewRow, clsDrOperatorLoggedIn)
            Dim columnValuesArray(2) As Object
            columnValuesArray(0) = OperatorCode
            columnValuesArray(1) = Register
            columnValuesArray(2) = LastSeenUTC
            rowOperatorLoggedIn.ItemArray = columnValuesArray
            Me.Rows.Add(rowOperatorLoggedIn)
            Return rowOperatorLoggedIn
        End Function
        ''' <summary>
        ''' The base Clone builds the copy through CreateInstance. InitVars then re-binds the copy's
        ''' cached fields to its own columns by name, so they never refer to this table's columns.
        ''' </summary>
        Public Overrides Function Clone() As System.Data.DataTable
            Dim cln As clsDtOperatorLoggedIn = CType(MyBase.Clone, clsDtOperatorLoggedIn)
            cln.InitVars()
            Return cln
        End Function
        Protected Overrides Function CreateInstance() As System.Data.DataTable
            Return New clsDtOperatorLoggedIn
        End Function
        Friend Sub InitVars()
            Me.m_dcOperatorCode = MyBase.Columns(clsDbOperatorLoggedIn.FieldNameOperatorCode)
            Me.m_dcRegister = MyBase.Columns(clsDbOperatorLoggedIn.FieldNameRegister)
            Me.m_dcLastSeenUTC = MyBase.Columns(clsDbOperatorLoggedIn.FieldNameLastSeenUTC)
        End Sub
        Private Sub InitClass()
            ' All three columns reject DBNull, so adding a row with any value unset throws.
            Me.m_dcOperatorCode = New DataColumn(clsDbOperatorLoggedIn.FieldNameOperatorCode, GetType(Short), Nothing, System.Data.MappingType.Element)
            Me.m_dcOperatorCode.AllowDBNull = False
            MyBase.Columns.Add(Me.m_dcOperatorCode)
            Me.m_dcRegister = New DataColumn(clsDbOperatorLoggedIn.FieldNameRegister, GetType(String), Nothing, System.Data.MappingType.Element)
            Me.m_dcRegister.AllowDBNull = False
            MyBase.Columns.Add(Me.m_dcRegister)
            Me.m_dcLastSeenUTC = New DataColumn(clsDbOperatorLoggedIn.FieldNameLastSeenUTC, GetType(DateTime), Nothing, System.Data.MappingType.Element)
            Me.m_dcLastSeenUTC.AllowDBNull = False
            MyBase.Columns.Add(Me.m_dcLastSeenUTC)
        End Sub
        Public Function NewOperatorLoggedInRow() As clsDrOperatorLoggedIn
            Return CType(Me.NewRow, clsDrOperatorLoggedIn)
        End Function
        ''' <summary>
        ''' NewRow routes through here, which is what lets callers cast NewRow results and Rows
        ''' items to the typed row.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            Return New clsDrOperatorLoggedIn(builder)
        End Function
        Protected Overrides Function GetRowType() As System.Type
            Return GetType(clsDrOperatorLoggedIn)
        End Function
        Protected Overrides Sub OnRowChanged(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            ' The typed event fires after the base event and only when a handler is attached; the
            ' check reads the event's implicit backing field. Each of the four overrides follows
            ' this pattern.
            If (Not (Me.OperatorLoggedInRowChangedEvent) Is Nothing) Then
                RaiseEvent OperatorLoggedInRowChanged(Me, New clsDtOperatorLoggedInRowChangeEventArgs(CType(e.Row, clsDrOperatorLoggedIn), e.Action))
            End If
        End Sub
        Protected Overrides Sub OnRowChanging(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            If (Not (Me.OperatorLoggedInRowChangingEvent) Is Nothing) Then
                RaiseEvent OperatorLoggedInRowChanging(Me, New clsDtOperatorLoggedInRowChangeEventArgs(CType(e.Row, clsDrOperatorLoggedIn), e.Action))
            End If
        End Sub
        Protected Overrides Sub OnRowDeleted(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            If (Not (Me.OperatorLoggedInRowDeletedEvent) Is Nothing) Then
                RaiseEvent OperatorLoggedInRowDeleted(Me, New clsDtOperatorLoggedInRowChangeEventArgs(CType(e.Row, clsDrOperatorLoggedIn), e.Action))
            End If
        End Sub
        Protected Overrides Sub OnRowDeleting(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            If (Not (Me.OperatorLoggedInRowDeletingEvent) Is Nothing) Then
                RaiseEvent OperatorLoggedInRowDeleting(Me, New clsDtOperatorLoggedInRowChangeEventArgs(CType(e.Row, clsDrOperatorLoggedIn), e.Action))
            End If
        End Sub
        ''' <summary>
        ''' Rows.Remove drops the row from the collection outright, rather than marking it Deleted
        ''' for a later update.
        ''' </summary>
        Public Sub RemoveOperatorLoggedInRow(ByVal row As clsDrOperatorLoggedIn)
            Me.Rows.Remove(row)
        End Sub
        Public Delegate Sub OperatorLoggedInRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDtOperatorLoggedInRowChangeEventArgs)
    End Class
#End Region
#Region " clsDrOperatorLoggedIn "
    ''' <summary>
    ''' Typed row exposing the three columns as properties. It keeps a reference to its owning table
    ''' so it can reach that table's cached column objects.
    ''' </summary>
    Public Class clsDrOperatorLoggedIn
        Inherits DataRow

        Private m_dtOperatorLoggedIn As clsDtOperatorLoggedIn

        Friend Sub New(ByVal rb As DataRowBuilder)
            MyBase.New(rb)
            ' The builder has already attached the row to its table, so this cast yields the
            ' clsDtOperatorLoggedIn that created it.
            Me.m_dtOperatorLoggedIn = CType(Me.Table, clsDtOperatorLoggedIn)
        End Sub

        Public Property OperatorCode() As Short
            Get
                ' Reads via the cached column object and casts straight to Short; reading a row
                ' that is marked Deleted throws here.
                Return CType(Me(Me.m_dtOperatorLoggedIn.OperatorCodeColumn), Short)
            End Get
            Set(ByVal Value As Short)
                Me(Me.m_dtOperatorLoggedIn.OperatorCodeColumn) = Value
            End Set
        End Property
        Public Property Register() As String
            Get
                Return CType(Me(Me.m_dtOperatorLoggedIn.RegisterColumn), String)
            End Get
            Set(ByVal Value As String)
                Me(Me.m_dtOperatorLoggedIn.RegisterColumn) = Value
            End Set
        End Property
        Public Property LastSeenUTC() As DateTime
            Get
                Return CType(Me(Me.m_dtOperatorLoggedIn.LastSeenUTCColumn), DateTime)
            End Get
            Set(ByVal Value As DateTime)
                Me(Me.m_dtOperatorLoggedIn.LastSeenUTCColumn) = Value
            End Set
        End Property
    End Class
#End Region
#Region " clsDtOperatorLoggedInRowChangeEventArgs "
    ''' <summary>
    ''' Carries the typed row and the DataRowAction to handlers of the four typed row events.
    ''' </summary>
    Public Class clsDtOperatorLoggedInRowChangeEventArgs
        Inherits EventArgs

        Private eventRow As clsDrOperatorLoggedIn
        Private eventAction As DataRowAction

        Public Sub New(ByVal row As clsDrOperatorLoggedIn, ByVal action As DataRowAction)
            MyBase.New()
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        Public ReadOnly Property Row() As clsDrOperatorLoggedIn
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
#End Region


End Class
