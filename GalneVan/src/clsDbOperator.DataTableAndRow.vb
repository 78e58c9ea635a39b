' Reads operator records from a SQL Server table named Operator and also supplies a typed
' in-memory table and row for the same data. ResolveOperator looks up one name by code on the
' caller's open connection and turns any failure into an empty string. Both GetOperatorDictionary
' overloads load every code and name pair, and they rethrow failures after tracing them.
' clsDtOperator builds its eleven columns in a fixed order in InitClass and caches them in fields.
' clsDrOperator reads every value through those fields, so a row only works when it comes from
' such a table. After deserialization or cloning, InitVars must run to rebind those fields by
' name.
Option Strict On
Option Explicit On

Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbOperator

#Region " Constants "


#End Region
    ''' <summary>
    ''' Resolve operator name for specified operator code
    ''' </summary>
    ''' <param name="scConnection">Open SQL Server connection</param>
    ''' <returns>Operator name or empty string on error</returns>
    ''' <remarks>No events or validations are raised</remarks>
    Friend Shared Function ResolveOperator(scConnection As SqlConnection, ByVal strOperatorCode As String) As String
        ' The caller owns scConnection and must open it first; this method never opens or closes
        ' it. The result stays empty in three cases: no row matches (ExecuteScalar gives Nothing),
        ' the stored name is NULL (DBNull), or any exception other than a thread abort occurs.
        ' Callers therefore cannot tell a missing operator from a failed query.
        Using poTrace = New TraceObject()
            Dim strResult As String = ""
            Dim strSQL As String
            Dim oResult As Object

            Try
                strSQL = "SELECT [fldOperatorName] FROM [Operator] WHERE [fldOperatorCode] = @fldOperatorCode"

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    ' The code is bound as a parameter instead of being joined into the SQL text.
                    ' AddWithValue infers the parameter type from the String value. If several
                    ' rows share the code, ExecuteScalar uses the first column of the first row
                    ' returned.
                    scCommand.Parameters.AddWithValue("@fldOperatorCode", strOperatorCode)
                    oResult = scCommand.ExecuteScalar
                    ' Both checks are needed. Nothing means no row came back, while DBNull means a
                    ' row exists with a NULL name, and casting DBNull to String would throw.
                    If (Not IsNothing(oResult)) AndAlso Not (TypeOf oResult Is DBNull) Then
                        strResult = CType(oResult, String)
                    End If
                End Using

            Catch ThreadAbortException As Threading.ThreadAbortException
                ' This clause sits before the general one so that a thread abort is traced and
                ' passed on. Without it, the general handler would absorb the abort and report it
                ' as an ordinary empty result.
                poTrace.Exception(ThreadAbortException)
                Throw

            Catch e As Exception
                ' Every other failure is traced and swallowed. Execution then falls through to the
                ' Return, and strResult is still empty because it is only assigned after the query
                ' succeeded.
                poTrace.Exception(e)

            End Try

            Return strResult
        End Using
    End Function

    ''' <summary>
    ''' Codes become dictionary keys, so a duplicate code makes Add throw inside the loop. A NULL
    ''' code or name throws too. The exception is logged and rethrown.
    ''' </summary>
    Friend Shared Function GetOperatorDictionary() As Dictionary(Of Integer, String)

        ' Opens and closes its own connection from g_strConnectionString, so it needs no state
        ' from the caller. An empty Operator table gives an empty dictionary. Because both
        ' handlers rethrow, the Return is reached only when every row was added.
        Using poTrace As New TraceObject
            Dim Result As New Dictionary(Of Integer, String)

            Try

                Dim sSQL As String = "SELECT [fldOperatorCode], [fldOperatorName] FROM [Operator]"
                Dim drReader As SqlDataReader

                ' The Using blocks dispose the command and the connection even when Add throws
                ' partway through the loop, so a failure does not leave this connection open.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(sSQL, scConnection)

                        drReader = scCommand.ExecuteReader
                        Do While drReader.Read
                            ' Columns are looked up by the names held in FieldNamefldOperatorCode
                            ' and FieldNamefldOperatorName, so these must match the columns in the
                            ' SELECT, or the reader throws IndexOutOfRangeException. CInt converts
                            ' the boxed code to the Integer key type.
                            Result.Add(CInt(drReader(FieldNamefldOperatorCode)), CStr(drReader(FieldNamefldOperatorName)))
                        Loop
                        ' The reader is not in a Using block, so it is closed explicitly before
                        ' the command is disposed and the connection closed.
                        drReader.Close()
                        drReader = Nothing
                    End Using
                    scConnection.Close()
                End Using

            Catch thex As Threading.ThreadAbortException
                poTrace.Exception(thex)
                Throw

            Catch ex As Exception
                poTrace.Exception(ex)
                ' Unlike ResolveOperator, failures here propagate after tracing, so a caller never
                ' receives a partly filled dictionary.
                Throw

            End Try

            Return Result
        End Using

    End Function

    ''' <summary>
    ''' Uses the same query and loading rules as the parameterless overload, but runs on a
    ''' connection the caller has already opened and continues to own; the connection is neither
    ''' opened nor closed here.
    ''' </summary>
    Friend Shared Function GetOperatorDictionary(scConnection As SqlConnection) As Dictionary(Of Integer, String)

        Using poTrace As New TraceObject
            Dim Result As New Dictionary(Of Integer, String)

            Try

                Dim sSQL As String = "SELECT [fldOperatorCode], [fldOperatorName] FROM [Operator]"
                Dim drReader As SqlDataReader

                Using scCommand As New SqlCommand(sSQL, scConnection)

                    drReader = scCommand.ExecuteReader
                    Do While drReader.Read
                        Result.Add(CInt(drReader(FieldNamefldOperatorCode)), CStr(drReader(FieldNamefldOperatorName)))
                    Loop
                    ' The reader is closed before returning, because an open reader blocks further
                    ' commands on this shared connection unless that connection allows multiple
                    ' active result sets.
                    drReader.Close()
                    drReader = Nothing
                End Using

            Catch thex As Threading.ThreadAbortException
                poTrace.Exception(thex)
                Throw

            Catch ex As Exception
                poTrace.Exception(ex)
                Throw

            End Try

            Return Result
        End Using

    End Function

#Region " Operator Data Table "

    ''' <summary>
    ''' Typed DataTable for operator records. Every row it creates is a clsDrOperator, and the
    ''' cached column fields give those rows direct column access without looking up names.
    ''' </summary>
    Public Class clsDtOperator
        Inherits Global.System.Data.TypedTableBase(Of clsDrOperator)

        ''' <summary>
        ''' These fields are set either by InitClass, for a new table, or by InitVars, for a
        ''' deserialized or cloned table. Rows read their columns through these fields, so the
        ''' fields must be set before any row property is used.
        ''' </summary>
        Private m_dcfldOperatorCode As Global.System.Data.DataColumn

        Private m_dcfldOperatorName As Global.System.Data.DataColumn

        Private m_dcfldOperatorPassword As Global.System.Data.DataColumn

        Private m_dcfldOperatorMaster As Global.System.Data.DataColumn

        Private m_dcfldOperatorActive As Global.System.Data.DataColumn

        Private m_dcfldOperatorDomainUser As Global.System.Data.DataColumn

        Private m_dcfldOperatorMSAGraderCode As Global.System.Data.DataColumn

        Private m_dcfldOperatorDomainIdentifier As Global.System.Data.DataColumn

        Private m_dcfldOperatorTimeoutMinutes As Global.System.Data.DataColumn

        Private m_dcOperatorPreviledge As Global.System.Data.DataColumn

        Private m_dcOperatorBarcode As Global.System.Data.DataColumn

        ''' <summary>
        ''' The schema is built between BeginInit and EndInit, so the columns are added as one
        ''' initialization batch.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Me.TableName = "Operator"
            Me.BeginInit()
            Me.InitClass()
            Me.EndInit()
        End Sub

        ''' <summary>
        ''' Copies only table-level settings from an existing table, not its columns or rows, and
        ''' leaves the column fields unset. Case sensitivity, locale and namespace are copied only
        ''' when they differ from the owning DataSet's, so otherwise the new table keeps following
        ''' its own DataSet. table.DataSet must not be Nothing, or these comparisons throw
        ''' NullReferenceException.
        ''' </summary>
        Friend Sub New(ByVal table As Global.System.Data.DataTable)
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
        ''' The base constructor restores the columns from the serialized data. InitClass does not
        ''' run on this path, so InitVars looks the columns up by name to refill the column fields.
        ''' </summary>
        Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
            Me.InitVars()
        End Sub

        Public ReadOnly Property fldOperatorCodeColumn() As Global.System.Data.DataColumn
            Get
                Return Me.m_dcfldOperatorCode
            End Get
        End Property

        Public ReadOnly Property fldOperatorNameColumn() As Global.System.Data.DataColumn
            Get
                Return Me.m_dcfldOperatorName
            End Get
        End Property

        Public ReadOnly Property fldOperatorPasswordColumn() As Global.System.Data.DataColumn
            Get
                Return Me.m_dcfldOperatorPassword
            End Get
        End Property

        Public ReadOnly Property fldOperatorMasterColumn() As Global.System.Data.DataColumn
            Get
                Return Me.m_dcfldOperatorMaster

            End Get
        End Property

        Public ReadOnly Property fldOperatorActiveColumn() As Global.System.Data.DataColumn
            Get
                Return Me.m_dcfldOperatorActive

            End Get
        End Property

        Public ReadOnly Property fldOperatorDomainUserColumn() As Global.System.Data.DataColumn
            Get
                Return Me.m_dcfldOperatorDomainUser

            End Get
        End Property

        Public ReadOnly Property fldOperatorMSAGraderCodeColumn() As Global.System.Data.DataColumn
            Get
                Return Me.m_dcfldOperatorMSAGraderCode

            End Get
        End Property

        Public ReadOnly Property fldOperatorDomainIdentifierColumn() As Global.System.Data.DataColumn
            Get
                Return Me.m_dcfldOperatorDomainIdentifier

            End Get
        End Property

        Public ReadOnly Property fldOperatorTimeoutMinutesColumn() As Global.System.Data.DataColumn
            Get
                Return Me.m_dcfldOperatorTimeoutMinutes

            End Get
        End Property

        Public ReadOnly Property OperatorPreviledgeColumn() As Global.System.Data.DataColumn
            Get
                Return Me.m_dcOperatorPreviledge

            End Get
        End Property

        Public ReadOnly Property OperatorBarcodeColumn() As Global.System.Data.DataColumn
            Get
                Return Me.m_dcOperatorBarcode

            End Get
        End Property

        ''' <summary>
        ''' Shadows the base Count so it reports the number of rows. This includes rows marked
        ''' Deleted whose changes have not yet been accepted.
        ''' </summary>
        Public Shadows ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property

        ''' <summary>
        ''' Casts the row at index back to clsDrOperator, which succeeds because NewRowFromBuilder
        ''' makes every row of this table that type. An index outside 0 to Count-1 throws from the
        ''' Rows collection.
        ''' </summary>
        Public Default ReadOnly Property Item(ByVal index As Integer) As clsDrOperator
            Get
                Return CType(Me.Rows(index), clsDrOperator)
            End Get
        End Property

        ''' <summary>
        ''' These are typed counterparts of the base RowChanging, RowChanged, RowDeleting and
        ''' RowDeleted events. The overrides below raise them after the base handlers have run.
        ''' </summary>
        Public Event OperatorRowChanging As OperatorRowChangeEventHandler

        Public Event OperatorRowChanged As OperatorRowChangeEventHandler

        Public Event OperatorRowDeleting As OperatorRowChangeEventHandler

        Public Event OperatorRowDeleted As OperatorRowChangeEventHandler

        Public Overloads Sub AddOperatorRow(ByVal row As clsDrOperator)
            Me.Rows.Add(row)
        End Sub

        ''' <summary>
        ''' Values are assigned by position through ItemArray, so their order must match the order
        ''' in which InitClass adds columns: code, name, password, master, active, domain user,
        ''' grader code, domain identifier, timeout, privilege, barcode. A Nothing element lets that
        ''' column take its default, which is DBNull here. Nothing for the name therefore fails when
        ''' Rows.Add enforces the non-null columns.
        ''' </summary>
        Public Overloads Function AddOperatorRow(ByVal fldOperatorCode As Short, ByVal fldOperatorName As String, _
                    ByVal fldOperatorPassword As String, _
                    ByVal fldOperatorMaster As Boolean, ByVal fldOperatorActive As Boolean, _
                    ByVal fldOperatorDomainUser As String, ByVal fldOperatorMSAGraderCode As String, _
                    ByVal fldOperatorDomainIdentifier As String, ByVal fldOperatorTimeoutMinutes As Integer, _
                    ByVal OperatorPreviledge As Guid, ByVal OperatorBarcode As String) As clsDrOperator

            Dim rowOperatorRow As clsDrOperator = CType(Me.NewRow, clsDrOperator)
            Dim columnValuesArray() As Object = New Object() {fldOperatorCode, fldOperatorName, fldOperatorPassword, _
                        fldOperatorMaster, fldOperatorActive, fldOperatorDomainUser, fldOperatorMSAGraderCode, _
                        fldOperatorDomainIdentifier, fldOperatorTimeoutMinutes, OperatorPreviledge, OperatorBarcode}
            rowOperatorRow.ItemArray = columnValuesArray
            ' Rows.Add enforces AllowDBNull and raises the changing and changed events. If it
            ' throws, the new row stays detached.
            Me.Rows.Add(rowOperatorRow)
            Return rowOperatorRow
        End Function

        ''' <summary>
        ''' MyBase.Clone copies the schema into an instance obtained from CreateInstance. InitVars
        ''' then points the column fields at the clone's own columns rather than this table's.
        ''' </summary>
        Public Overrides Function Clone() As Global.System.Data.DataTable
            Dim cln As clsDtOperator = CType(MyBase.Clone, clsDtOperator)
            cln.InitVars()
            Return cln
        End Function

        ''' <summary>
        ''' Lets base operations such as Clone produce a clsDtOperator rather than a plain
        ''' DataTable.
        ''' </summary>
        Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
            Return New clsDtOperator()
        End Function

        ''' <summary>
        ''' Each field is rebound by column name. A name missing from Columns leaves that field
        ''' Nothing, and any row property that reads the field then throws.
        ''' </summary>
        Friend Sub InitVars()
            Me.m_dcfldOperatorCode = MyBase.Columns(clsDbOperator.FieldNamefldOperatorCode)
            Me.m_dcfldOperatorName = MyBase.Columns(clsDbOperator.FieldNamefldOperatorName)
            Me.m_dcfldOperatorPassword = MyBase.Columns(clsDbOperator.FieldNamefldOperatorPassword)
            Me.m_dcfldOperatorMaster = MyBase.Columns(clsDbOperator.FieldNamefldOperatorMaster)
            Me.m_dcfldOperatorActive = MyBase.Columns(clsDbOperator.FieldNamefldOperatorActive)
            Me.m_dcfldOperatorDomainUser = MyBase.Columns(clsDbOperator.FieldNamefldOperatorDomainUser)
            Me.m_dcfldOperatorMSAGraderCode = MyBase.Columns(clsDbOperator.FieldNamefldOperatorMSAGraderCode)
            Me.m_dcfldOperatorDomainIdentifier = MyBase.Columns(clsDbOperator.FieldNamefldOperatorDomainIdentifier)
            Me.m_dcfldOperatorTimeoutMinutes = MyBase.Columns(clsDbOperator.FieldNamefldOperatorTimeoutMinutes)
            Me.m_dcOperatorPreviledge = MyBase.Columns(clsDbOperator.FieldNameOperatorPreviledge)
            Me.m_dcOperatorBarcode = MyBase.Columns(clsDbOperator.FieldNameOperatorBarcode)
        End Sub

        ''' <summary>
        ''' Columns are added in the order that AddOperatorRow's value array expects. Code, name,
        ''' master and active have AllowDBNull False, so a row lacking any of them is rejected when
        ''' it is added. Password, domain user, grader code, domain identifier and timeout accept
        ''' DBNull and have Is...Null and Set...Null helpers on clsDrOperator.
        ''' </summary>
        Private Sub InitClass()
            Me.m_dcfldOperatorCode = New Global.System.Data.DataColumn(clsDbOperator.FieldNamefldOperatorCode, GetType(Short), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcfldOperatorCode.AllowDBNull = false
            MyBase.Columns.Add(Me.m_dcfldOperatorCode)
            Me.m_dcfldOperatorName = New Global.System.Data.DataColumn(clsDbOperator.FieldNamefldOperatorName, GetType(String), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcfldOperatorName.AllowDBNull = false
            MyBase.Columns.Add(Me.m_dcfldOperatorName)
            Me.m_dcfldOperatorPassword = New Global.System.Data.DataColumn(clsDbOperator.FieldNamefldOperatorPassword, GetType(String), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcfldOperatorPassword.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcfldOperatorPassword)
            Me.m_dcfldOperatorMaster = New Global.System.Data.DataColumn(clsDbOperator.FieldNamefldOperatorMaster, GetType(Boolean), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcfldOperatorMaster.AllowDBNull = false
            MyBase.Columns.Add(Me.m_dcfldOperatorMaster)
            Me.m_dcfldOperatorActive = New Global.System.Data.DataColumn(clsDbOperator.FieldNamefldOperatorActive, GetType(Boolean), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcfldOperatorActive.AllowDBNull = false
            MyBase.Columns.Add(Me.m_dcfldOperatorActive)
            Me.m_dcfldOperatorDomainUser = New Global.System.Data.DataColumn(clsDbOperator.FieldNamefldOperatorDomainUser, GetType(String), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcfldOperatorDomainUser.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcfldOperatorDomainUser)
            Me.m_dcfldOperatorMSAGraderCode = New Global.System.Data.DataColumn(clsDbOperator.FieldNamefldOperatorMSAGraderCode, GetType(String), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcfldOperatorMSAGraderCode.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcfldOperatorMSAGraderCode)
            Me.m_dcfldOperatorDomainIdentifier = New Global.System.Data.DataColumn(clsDbOperator.FieldNamefldOperatorDomainIdentifier, GetType(String), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcfldOperatorDomainIdentifier.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcfldOperatorDomainIdentifier)
            Me.m_dcfldOperatorTimeoutMinutes = New Global.System.Data.DataColumn(clsDbOperator.FieldNamefldOperatorTimeoutMinutes, GetType(Integer), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcfldOperatorTimeoutMinutes.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcfldOperatorTimeoutMinutes)
            Me.m_dcOperatorPreviledge = New Global.System.Data.DataColumn(clsDbOperator.FieldNameOperatorPreviledge, GetType(Global.System.Guid), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcOperatorPreviledge.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcOperatorPreviledge)
            Me.m_dcOperatorBarcode = New Global.System.Data.DataColumn(clsDbOperator.FieldNameOperatorBarcode, GetType(String), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcOperatorBarcode.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcOperatorBarcode)
        End Sub

        ''' <summary>
        ''' Returns a detached row with this table's schema, whose columns hold DBNull until they
        ''' are set. It becomes part of Rows only after it is passed to AddOperatorRow.
        ''' </summary>
        Public Function NewOperatorRow() As clsDrOperator
            Return CType(Me.NewRow, clsDrOperator)
        End Function

        ''' <summary>
        ''' The base NewRow calls this method. That is why every row of this table is a
        ''' clsDrOperator and why the casts in Item, NewOperatorRow and AddOperatorRow succeed.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
            Return New clsDrOperator(builder)
        End Function

        ''' <summary>
        ''' Reports clsDrOperator as the row type, so base operations that create arrays of rows use
        ''' the typed class.
        ''' </summary>
        Protected Overrides Function GetRowType() As Global.System.Type
            Return GetType(clsDrOperator)
        End Function

        ''' <summary>
        ''' The base method runs first, so handlers of the untyped RowChanged event see the change
        ''' before OperatorRowChanged handlers do. OperatorRowChangedEvent is the hidden field VB
        ''' keeps behind the event. Checking it skips building event args when nobody is listening.
        ''' </summary>
        Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            If (Not (Me.OperatorRowChangedEvent) Is Nothing) Then
                RaiseEvent OperatorRowChanged(Me, New clsDtOperatorRowChangeEventArgs(CType(e.Row, clsDrOperator), e.Action))
            End If
        End Sub

        Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            If (Not (Me.OperatorRowChangingEvent) Is Nothing) Then
                RaiseEvent OperatorRowChanging(Me, New clsDtOperatorRowChangeEventArgs(CType(e.Row, clsDrOperator), e.Action))
            End If
        End Sub

        ''' <summary>
        ''' By the time OperatorRowDeleted fires, the row is Deleted and its current values can no
        ''' longer be read, so handlers that need the values should read them in
        ''' OperatorRowDeleting.
        ''' </summary>
        Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            If (Not (Me.OperatorRowDeletedEvent) Is Nothing) Then
                RaiseEvent OperatorRowDeleted(Me, New clsDtOperatorRowChangeEventArgs(CType(e.Row, clsDrOperator), e.Action))
            End If
        End Sub

        Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            If (Not (Me.OperatorRowDeletingEvent) Is Nothing) Then
                RaiseEvent OperatorRowDeleting(Me, New clsDtOperatorRowChangeEventArgs(CType(e.Row, clsDrOperator), e.Action))
            End If
        End Sub

        ''' <summary>
        ''' Rows.Remove deletes the row and accepts that change at once. The row leaves the table
        ''' immediately instead of staying marked Deleted for a later update.
        ''' </summary>
        Public Sub RemoveOperatorRow(ByVal row As clsDrOperator)
            Me.Rows.Remove(row)
        End Sub

        ''' <summary>
        ''' Signature shared by the four typed events. The args carry the row, already cast to
        ''' clsDrOperator, together with the DataRowAction.
        ''' </summary>
        Public Delegate Sub OperatorRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDtOperatorRowChangeEventArgs)

    End Class

#End Region

#Region " Operator Data Row "

    Partial Public Class clsDrOperator
        Inherits Global.System.Data.DataRow

        ''' <summary>
        ''' Set once from the row's table in the constructor. Every property reads its column
        ''' through this table's column fields.
        ''' </summary>
        Private m_dtOperator As clsDtOperator

        ''' <summary>
        ''' When the row is created by NewRowFromBuilder, Me.Table is a clsDtOperator, so this cast
        ''' succeeds.
        ''' </summary>
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.m_dtOperator = CType(Me.Table, clsDtOperator)
        End Sub

        Public Property fldOperatorCode() As Short
            Get
                ' The non-nullable columns have no null handling. Reading a row from
                ' NewOperatorRow before its code is set casts DBNull and throws a plain
                ' InvalidCastException.
                Return CType(Me(Me.m_dtOperator.fldOperatorCodeColumn), Short)
            End Get
            Set(ByVal value As Short)
                Me(Me.m_dtOperator.fldOperatorCodeColumn) = value
            End Set
        End Property

        Public Property fldOperatorName() As String
            Get
                Return CType(Me(Me.m_dtOperator.fldOperatorNameColumn), String)
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtOperator.fldOperatorNameColumn) = value
            End Set
        End Property

        Public Property fldOperatorPassword() As String
            Get
                Try
                    ' Casting DBNull to String throws InvalidCastException, which is rethrown as
                    ' StrongTypingException. Calling IsfldOperatorPasswordNull first avoids it,
                    ' and the domain user, grader code, domain identifier and timeout properties
                    ' below follow the same pattern.
                    Return CType(Me(Me.m_dtOperator.fldOperatorPasswordColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'fldOperatorPassword' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtOperator.fldOperatorPasswordColumn) = value
            End Set
        End Property

        Public Function IsfldOperatorPasswordNull() As Boolean
            Return Me.IsNull(Me.m_dtOperator.fldOperatorPasswordColumn)
        End Function

        Public Sub SetfldOperatorPasswordNull()
            ' Convert.DBNull is DBNull.Value. After this call, IsfldOperatorPasswordNull returns
            ' True and the getter throws.
            Me(Me.m_dtOperator.fldOperatorPasswordColumn) = Global.System.Convert.DBNull
        End Sub

        Public Property fldOperatorMaster() As Boolean
            Get
                Return CType(Me(Me.m_dtOperator.fldOperatorMasterColumn), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me(Me.m_dtOperator.fldOperatorMasterColumn) = value
            End Set
        End Property

        Public Property fldOperatorActive() As Boolean
            Get
                Return CType(Me(Me.m_dtOperator.fldOperatorActiveColumn), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me(Me.m_dtOperator.fldOperatorActiveColumn) = value
            End Set
        End Property

        Public Property fldOperatorDomainUser() As String
            Get
                Try
                    Return CType(Me(Me.m_dtOperator.fldOperatorDomainUserColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'fldOperatorDomainUser' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtOperator.fldOperatorDomainUserColumn) = value
            End Set
        End Property

        Public Function IsfldOperatorDomainUserNull() As Boolean
            Return Me.IsNull(Me.m_dtOperator.fldOperatorDomainUserColumn)
        End Function

        Public Sub SetfldOperatorDomainUserNull()
            Me(Me.m_dtOperator.fldOperatorDomainUserColumn) = Global.System.Convert.DBNull
        End Sub

        Public Property fldOperatorMSAGraderCode() As String
            Get
                Try
                    Return CType(Me(Me.m_dtOperator.fldOperatorMSAGraderCodeColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'fldOperatorMSAGraderCode' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtOperator.fldOperatorMSAGraderCodeColumn) = value
            End Set
        End Property

        Public Function IsfldOperatorMSAGraderCodeNull() As Boolean
            Return Me.IsNull(Me.m_dtOperator.fldOperatorMSAGraderCodeColumn)
        End Function

        Public Sub SetfldOperatorMSAGraderCodeNull()
            Me(Me.m_dtOperator.fldOperatorMSAGraderCodeColumn) = Global.System.Convert.DBNull
        End Sub

        Public Property fldOperatorDomainIdentifier() As String
            Get
                Try
                    Return CType(Me(Me.m_dtOperator.fldOperatorDomainIdentifierColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'fldOperatorDomainIdentifier' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtOperator.fldOperatorDomainIdentifierColumn) = value
            End Set
        End Property

        Public Function IsfldOperatorDomainIdentifierNull() As Boolean
            Return Me.IsNull(Me.m_dtOperator.fldOperatorDomainIdentifierColumn)
        End Function

        Public Sub SetfldOperatorDomainIdentifierNull()
            Me(Me.m_dtOperator.fldOperatorDomainIdentifierColumn) = Global.System.Convert.DBNull
        End Sub

        Public Property fldOperatorTimeoutMinutes() As Integer
            Get
                Try
                    ' A stored 0 is distinct from NULL here. IsfldOperatorTimeoutMinutesNull is
                    ' what tells an unset timeout apart from a zero one, because the getter throws
                    ' on NULL instead of returning 0.
                    Return CType(Me(Me.m_dtOperator.fldOperatorTimeoutMinutesColumn), Integer)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'fldOperatorTimeoutMinutes' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Integer)
                Me(Me.m_dtOperator.fldOperatorTimeoutMinutesColumn) = value
            End Set
        End Property

        Public Function IsfldOperatorTimeoutMinutesNull() As Boolean
            Return Me.IsNull(Me.m_dtOperator.fldOperatorTimeoutMinutesColumn)
        End Function

        Public Sub SetfldOperatorTimeoutMinutesNull()
            Me(Me.m_dtOperator.fldOperatorTimeoutMinutesColumn) = Global.System.Convert.DBNull
        End Sub

    End Class

#End Region

End Class
