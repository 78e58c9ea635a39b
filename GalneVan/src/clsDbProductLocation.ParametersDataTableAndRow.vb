' Deletes rows from the ProductLocation table in SQL Server, filters rows of an already loaded
' typed table in memory, and defines the typed DataTable, DataRow and event-args classes for that
' table. The Param functions build SqlParameters whose names, without the leading '@', are column
' names. Delete turns each parameter into a "[column] = @name" condition that SQL Server
' evaluates, while the two lookups copy each parameter's Value into a DataTable.Select filter
' expression. The typed table binds its three column fields when it builds its schema, or by
' looking the columns up by name after cloning or deserialization. Each typed row reads and writes
' its values through those fields.
Option Explicit On
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbProductLocation


    ' ----------------------------------------------------------------------
    ' Internal methods
    ' ----------------------------------------------------------------------

    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
        ' The trace object wraps the whole call, so both catch blocks can report the exception to
        ' it before rethrowing.
        Using trcObject As New modPerformance.TraceObject()

            Try
                Dim strName As String
                Dim spParam As SqlParameter
                Dim astrClause As New List(Of String)()

                ' Called with no parameters, no WHERE clause is appended, and the statement
                ' deletes every row of the table.
                strName = "DELETE FROM [ProductLocation]"

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Trim removes '@' from both ends of the name, so "@fldProductLocationID"
                    ' becomes the condition "[fldProductLocationID] = @fldProductLocationID". The
                    ' parameter's value reaches SQL Server only through the command's parameter
                    ' collection, never through the statement text.
                    astrClause.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If astrClause.Count > 0 Then
                    ' Conditions are joined with AND, so a row is deleted only if it matches every
                    ' parameter.
                    strName += " WHERE " + Join(astrClause.ToArray(), " AND ")
                End If

                ' The command joins the caller's transaction, so the delete commits or rolls back
                ' together with the caller's other work on that connection.
                Using scCommand As New SqlCommand(strName, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    scCommand.ExecuteNonQuery()
                End Using

            Catch exThreadAbort As Threading.ThreadAbortException
                trcObject.Exception(exThreadAbort)
                ' A thread abort is rethrown unchanged rather than wrapped, so callers still see
                ' it as a ThreadAbortException.
                Throw

            Catch exError As Exception
                trcObject.Exception(exError)
                ' Every other failure is wrapped with the method and table name, and the original
                ' exception is kept as the inner exception.
                Throw New ApplicationException("clsDbProductLocation.Delete: Error deleting data from table ""ProductLocation"": " & exError.Message, exError)
            End Try

        End Using
    End Sub

    ''' <param name="dtTable">Data table to look into.</param>
    ''' <param name="aspParams">Parameters to query data.</param>
    ''' <returns>Return first row found or Nothing</returns>
    Friend Shared Function LookupDataRowFromTable(ByVal dtTable As clsDtProductLocation, ByVal ParamArray aspParams() As SqlParameter) As clsDrProductLocation

        ' Builds a DataTable.Select filter from the parameter values and returns the first
        ' matching row of the given table; the database is not queried.
        Using trcObject As New modPerformance.TraceObject

            ' Lookup parameters
            Dim asClauses As New List(Of String)

            Try

                For Each spParam As SqlParameter In aspParams
                    ' The checks run in order, so a String value is quoted even if it looks
                    ' numeric: a Value of "42" becomes fldX = '42', not fldX = 42. Substring(1)
                    ' removes only the first character, unlike the Trim in Delete.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

                    ElseIf TypeOf(spParam.Value) Is String Then
                        ' Single quotes are doubled for the filter syntax, so the value O'Neil
                        ' becomes fldProductLocationDescription = 'O''Neil'.
                        asClauses.Add(spParam.ParameterName.Substring(1) & " = '" & CStr(spParam.Value).Replace("'", "''") & "'")

                    ElseIf TypeOf(spParam.Value) Is Boolean Then
                        ' Concatenating a Boolean yields "True" or "False", which the filter
                        ' expression accepts as literals.
                        asClauses.Add(spParam.ParameterName.Substring(1) & " = " & CBool(spParam.Value))

                    ElseIf TypeOf(spParam.Value) Is DateTime Then
                        ' Dates use the invariant culture and the #...# literal form, so the
                        ' filter text is the same whatever the thread culture is.
                        asClauses.Add(String.Format(
                           System.Globalization.CultureInfo.InvariantCulture.DateTimeFormat,
                           spParam.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#",
                           spParam.Value))

                    ElseIf IsNumeric(spParam.Value) Then
                        ' Numbers are formatted with the invariant culture, so a decimal point is
                        ' written as "." even where the culture uses a comma, for example
                        ' fldProductLocationID = 42.
                        asClauses.Add(String.Format(
                           System.Globalization.CultureInfo.InvariantCulture.NumberFormat,
                           spParam.ParameterName.Substring(1) & " = {0}",
                           spParam.Value))
                    ElseIf TypeOf (spParam.Value) Is Guid Then
                        asClauses.Add(spParam.ParameterName.Substring(1) & " = '" & spParam.Value.ToString() & "'")
                    Else
                        ' A DBNull value ends up here and throws with type System.DBNull. A Value
                        ' of Nothing fails on GetType with a NullReferenceException, which the
                        ' outer catch wraps.
                        Throw New ApplicationException("Cannot select by data type '" & spParam.Value.GetType().ToString() & "' on field [" & spParam.ParameterName.Substring(1) & "]")
                    End If
                Next

                ' With no parameters the filter is empty and Select returns all rows, so the
                ' result is simply the first row of the table. The array assignment works because
                ' GetRowType makes Select create an array of the typed row class.
                Dim adrSelection() As clsDrProductLocation = dtTable.Select(String.Join(" AND ", asClauses.ToArray()))

                ' No match returns Nothing rather than throwing, so callers must test for Nothing.
                If (adrSelection Is Nothing) OrElse (adrSelection.Length = 0) Then
                    Return Nothing
                End If

                Return adrSelection(0)

            Catch exThreadAbort As Threading.ThreadAbortException
                Throw

            Catch exError As Exception
                trcObject.Exception(exError)
                Throw New ApplicationException("clsDbProductLocation.LookupDataRowFromTable: Error filtering data in table ""ProductLocation"": " & exError.Message, exError)
            End Try

        End Using
    End Function

    Friend Shared Function LookupDataTableFromTable(ByVal dtTable As clsDtProductLocation,
                                                    ByVal ParamArray aspParams() As SqlParameter) As clsDtProductLocation

        ' Uses the same filter building as LookupDataRowFromTable, but copies all matching rows
        ' into a new typed table instead of returning the first one.
        Using trcObject As New modPerformance.TraceObject

            ' Lookup parameters
            Dim asClauses As New List(Of String)
            Dim spParam As SqlParameter
            Dim adrSelection() As clsDrProductLocation
            Dim drRow As clsDrProductLocation
            Dim dtResult As clsDtProductLocation

            Try
                ' Create result table
                dtResult = New clsDtProductLocation

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

                    ElseIf TypeOf (spParam.Value) Is String Then
                        asClauses.Add(spParam.ParameterName.Substring(1) & " = '" & CStr(spParam.Value).Replace("'", "''") & "'")

                    ElseIf TypeOf (spParam.Value) Is Boolean Then
                        asClauses.Add(spParam.ParameterName.Substring(1) & " = " & CBool(spParam.Value))

                    ElseIf TypeOf (spParam.Value) Is DateTime Then
                        asClauses.Add(String.Format(
                           System.Globalization.CultureInfo.InvariantCulture.DateTimeFormat,
                           spParam.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#",
                           spParam.Value))

                    ElseIf IsNumeric(spParam.Value) Then
                        asClauses.Add(String.Format(
                           System.Globalization.CultureInfo.InvariantCulture.NumberFormat,
                           spParam.ParameterName.Substring(1) & " = {0}",
                           spParam.Value))
                    ElseIf TypeOf (spParam.Value) Is Guid Then
                        asClauses.Add(spParam.ParameterName.Substring(1) & " = '" & spParam.Value.ToString() & "'")
                    Else
                        Throw New ApplicationException("Cannot select by data type '" & spParam.Value.GetType().ToString() & "' on field [" & spParam.ParameterName.Substring(1) & "]")
                    End If
                Next

                adrSelection = dtTable.Select(String.Join(" AND ", asClauses.ToArray()))

                If Not (adrSelection Is Nothing) Then
                    For Each drRow In adrSelection
                        ' ImportRow copies each row's values and row state into the result, so the
                        ' source table is left unchanged and edits to the result do not affect it.
                        dtResult.ImportRow(drRow)
                    Next
                End If

            Catch exThreadAbort As Threading.ThreadAbortException
                Throw

            Catch exError As Exception
                trcObject.Exception(exError)
                Throw New ApplicationException("clsDbProductLocation.LookupDataTableFromTable: Error filtering data in table ""ProductLocation"": " & exError.Message, exError)

            End Try

            ' This is reached only when filtering succeeds; every failure leaves the method
            ' through one of the catch blocks.
            Return dtResult

        End Using
    End Function

    '''Parameter definition for field [fldProductLocationID]'''
    Friend Shared Function ParamfldProductLocationID(ByVal lngfldProductLocationID As Long) As SqlParameter
        ' The name without '@' must match the column name, because Delete and the lookups derive
        ' the column from it.
        Return New SqlParameter With {.ParameterName = "@fldProductLocationID", .SqlDbType = SqlDbType.BigInt, .Value = lngfldProductLocationID}
    End Function

    '''Parameter definition for field [fldProductLocationDescription]'''
    Friend Shared Function ParamfldProductLocationDescription(ByVal strfldProductLocationDescription As String) As SqlParameter
        ' A Nothing argument gives a parameter with a Nothing Value, which makes either lookup
        ' throw.
        Return New SqlParameter With {.ParameterName = "@fldProductLocationDescription", .SqlDbType = SqlDbType.VarChar, .Value = strfldProductLocationDescription}
    End Function

    '''LIKE Parameter definition for field [fldProductLocationDescription]'''
    Friend Shared Function LikeParamfldProductLocationDescription(ByVal strfldProductLocationDescription As String) As SqlParameter
        ' '[', '%' and '_' are escaped, so "50%" becomes "%50[%]%". The parameter name
        ' is the same as the exact-match one, so the wildcards only work where a query compares
        ' with LIKE; Delete and the lookups use "=". A Nothing argument throws on Replace.
        Return New SqlParameter With {.ParameterName = "@fldProductLocationDescription", .SqlDbType = SqlDbType.VarChar, .Value = "%" & strfldProductLocationDescription.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"}
    End Function

    '''Parameter definition for field [fldProductLocationActive]'''
    Friend Shared Function ParamfldProductLocationActive(ByVal blnfldProductLocationActive As Boolean) As SqlParameter
        ' The Boolean value maps to a SQL bit column and, in the lookups, to a True or False
        ' literal.
        Return New SqlParameter With {.ParameterName = "@fldProductLocationActive", .SqlDbType = SqlDbType.Bit, .Value = blnfldProductLocationActive}
    End Function


#Region "Data table"

    ''' <summary>
    ''' A typed table with three non-null columns, whose rows are created as clsDrProductLocation
    ''' through NewRowFromBuilder.
    ''' </summary>
    Public Class clsDtProductLocation
        Inherits TypedTableBase(Of clsDrProductLocation)

        Public Sub New()
            TableName = "ProductLocation"
            ' BeginInit and EndInit surround InitClass, so the table treats the column setup as
            ' one initialization step.
            BeginInit()
            InitClass()
            EndInit()
        End Sub

        ''' <summary>
        ''' Copies the table name, prefix and capacity, and copies case sensitivity, locale and
        ''' namespace only where the source differs from its DataSet. The source must belong to a
        ''' DataSet, because table.DataSet is read without a check. This constructor neither creates
        ''' the columns nor binds the column fields.
        ''' </summary>
        Friend Sub New(ByVal table As DataTable)
            TableName = table.TableName

            If table.CaseSensitive <> table.DataSet.CaseSensitive Then
                CaseSensitive = table.CaseSensitive
            End If

            If table.Locale.ToString() <> table.DataSet.Locale.ToString() Then
                Locale = table.Locale
            End If

            If table.Namespace <> table.DataSet.Namespace Then
                [Namespace] = table.Namespace
            End If

            Prefix = table.Prefix
            MinimumCapacity = table.MinimumCapacity
        End Sub

        Protected Sub New(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
            ' The base constructor restores the columns from the serialized data, and InitVars
            ' then binds the column fields to them by name.
            InitVars()
        End Sub

        ''' <summary>
        ''' The column fields are set by InitClass for new tables and by InitVars for clones and
        ''' deserialized tables. The row properties read through these fields, so they throw while
        ''' the fields are unset.
        ''' </summary>
        Private m_dcfldProductLocationID As DataColumn
        Public ReadOnly Property fldProductLocationIDColumn() As DataColumn
            Get
                Return m_dcfldProductLocationID
            End Get
        End Property
        Private m_dcfldProductLocationDescription As DataColumn
        Public ReadOnly Property fldProductLocationDescriptionColumn() As DataColumn
            Get
                Return m_dcfldProductLocationDescription
            End Get
        End Property
        Private m_dcfldProductLocationActive As DataColumn
        Public ReadOnly Property fldProductLocationActiveColumn() As DataColumn
            Get
                Return m_dcfldProductLocationActive
            End Get
        End Property

        Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property

        ''' <summary>
        ''' An index outside 0 to Count - 1 throws, because the Rows collection does the lookup.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal index As Integer) As clsDrProductLocation
            Get
                Return CType(Me.Rows(index), clsDrProductLocation)
            End Get
        End Property

        Public Event ProductLocationRowChanging As ProductLocationRowChangeEventHandler

        Public Event ProductLocationRowChanged As ProductLocationRowChangeEventHandler

        Public Event ProductLocationRowDeleting As ProductLocationRowChangeEventHandler

        Public Event ProductLocationRowDeleted As ProductLocationRowChangeEventHandler

        Public Overloads Sub AddProductLocationRow(ByVal row As clsDrProductLocation)
            Me.Rows.Add(row)
        End Sub

        Public Overloads Function AddProductLocationRow(ByVal fldProductLocationID As Long, ByVal fldProductLocationDescription As String, ByVal fldProductLocationActive As Boolean) As clsDrProductLocation
            Dim drRow As clsDrProductLocation = CType(Me.NewRow, clsDrProductLocation)
            ' The values must follow the column order set in InitClass, which is ID, description,
            ' active; for example (7, "Shelf A", True).
            Dim columnValuesArray() As Object = New Object() {fldProductLocationID, fldProductLocationDescription, fldProductLocationActive}
            drRow.ItemArray = columnValuesArray
            Me.Rows.Add(drRow)
            Return drRow
        End Function

        Public Overrides Function Clone() As DataTable
            ' The base Clone creates the copy through CreateInstance and copies the schema, but
            ' not the column fields, so InitVars must rebind them to the copied columns.
            Dim cln As clsDtProductLocation = CType(MyBase.Clone, clsDtProductLocation)
            cln.InitVars()
            Return cln
        End Function

        Protected Overrides Function CreateInstance() As DataTable
            ' Used by the base class when it clones the table, so clones are typed tables rather
            ' than plain DataTables.
            Return New clsDtProductLocation()
        End Function

        Friend Sub InitVars()
            ' Columns are found by name, so these names must match the ones InitClass uses; a
            ' missing column leaves its field as Nothing.
            m_dcfldProductLocationID = Me.Columns(FieldNamefldProductLocationID)
            m_dcfldProductLocationDescription = Me.Columns(FieldNamefldProductLocationDescription)
            m_dcfldProductLocationActive = Me.Columns(FieldNamefldProductLocationActive)
        End Sub

        Private Sub InitClass()
            m_dcfldProductLocationID = New DataColumn(FieldNamefldProductLocationID, GetType(Long), Nothing, MappingType.Element)
            ' None of the three columns allow DBNull, so adding a row in which any value is still
            ' unset throws when the row is added.
            m_dcfldProductLocationID.AllowDBNull = False
            Me.Columns.Add(m_dcfldProductLocationID)
            m_dcfldProductLocationDescription = New DataColumn(FieldNamefldProductLocationDescription, GetType(String), Nothing, MappingType.Element)
            m_dcfldProductLocationDescription.AllowDBNull = False
            Me.Columns.Add(m_dcfldProductLocationDescription)
            m_dcfldProductLocationActive = New DataColumn(FieldNamefldProductLocationActive, GetType(Boolean), Nothing, MappingType.Element)
            m_dcfldProductLocationActive.AllowDBNull = False
            Me.Columns.Add(m_dcfldProductLocationActive)
        End Sub

        Public Function NewProductLocationRow() As clsDrProductLocation
            Return CType(Me.NewRow, clsDrProductLocation)
        End Function

        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            ' Makes NewRow and NewProductLocationRow return clsDrProductLocation, so the CType
            ' casts in this class succeed.
            Return New clsDrProductLocation(builder)
        End Function

        Protected Overrides Function GetRowType() As Global.System.Type
            ' DataTable uses this type to create the arrays that Select returns, which is why
            ' those arrays can be assigned to clsDrProductLocation().
            Return GetType(clsDrProductLocation)
        End Function

        Protected Overrides Sub OnRowChanged(ByVal e As DataRowChangeEventArgs)
            ' The base notification runs first, then the typed event, and only if a handler is
            ' attached, so no event-args object is created when nobody is listening.
            MyBase.OnRowChanged(e)

            If (Not (Me.ProductLocationRowChangedEvent) Is Nothing) Then
                ' e.Row can be cast to the typed row because every row of this table is created by
                ' NewRowFromBuilder.
                RaiseEvent ProductLocationRowChanged(Me, New clsDtProductLocationRowChangeEventArgs(CType(e.Row, clsDrProductLocation), e.Action))
            End If
        End Sub

        Protected Overrides Sub OnRowChanging(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)

            If (Not (Me.ProductLocationRowChangingEvent) Is Nothing) Then
                RaiseEvent ProductLocationRowChanging(Me, New clsDtProductLocationRowChangeEventArgs(CType(e.Row, clsDrProductLocation), e.Action))
            End If
        End Sub

        Protected Overrides Sub OnRowDeleted(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)

            If (Not (Me.ProductLocationRowDeletedEvent) Is Nothing) Then
                RaiseEvent ProductLocationRowDeleted(Me, New clsDtProductLocationRowChangeEventArgs(CType(e.Row, clsDrProductLocation), e.Action))
            End If
        End Sub

        Protected Overrides Sub OnRowDeleting(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)

            If (Not (Me.ProductLocationRowDeletingEvent) Is Nothing) Then
                ' The typed deleting and deleted events carry the same row and action that the
                ' base table passes to its own handlers.
                RaiseEvent ProductLocationRowDeleting(Me, New clsDtProductLocationRowChangeEventArgs(CType(e.Row, clsDrProductLocation), e.Action))
            End If
        End Sub

        Public Sub RemoveProductLocationRow(ByVal row As clsDrProductLocation)
            Me.Rows.Remove(row)
        End Sub

        Public Delegate Sub ProductLocationRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDtProductLocationRowChangeEventArgs)

    End Class

#End Region
#Region "Data row"

    ''' <summary>
    ''' A typed row that reads and writes the three columns through the column fields of the table
    ''' that created it.
    ''' </summary>
    Public Class clsDrProductLocation
        Inherits DataRow

        Private m_dtProductLocation As clsDtProductLocation

        Friend Sub New(ByVal rb As DataRowBuilder)
            MyBase.New(rb)
            ' The owning table is cached once at construction, so the properties do not have to
            ' cast Table on every access.
            m_dtProductLocation = CType(Table, clsDtProductLocation)
        End Sub

        Public Property fldProductLocationID() As Long
            Get
                ' A row created by NewRow but not yet filled still holds DBNull, and reading it
                ' here throws an InvalidCastException.
                Return CType(Me(m_dtProductLocation.fldProductLocationIDColumn), Long)
            End Get
            Set(ByVal value As Long)
                Me(m_dtProductLocation.fldProductLocationIDColumn) = value
            End Set
        End Property
        Public Property fldProductLocationDescription() As String
            Get
                Return CType(Me(m_dtProductLocation.fldProductLocationDescriptionColumn), String)
            End Get
            Set(ByVal value As String)
                Me(m_dtProductLocation.fldProductLocationDescriptionColumn) = value
            End Set
        End Property
        Public Property fldProductLocationActive() As Boolean
            Get
                Return CType(Me(m_dtProductLocation.fldProductLocationActiveColumn), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me(m_dtProductLocation.fldProductLocationActiveColumn) = value
            End Set
        End Property
    End Class

#End Region
#Region "RowChanged Event Info"

    ''' <summary>
    ''' Holds the typed row and the action passed to the typed change and delete events. Both are
    ''' set only by the constructor and cannot be changed afterwards.
    ''' </summary>
    Public Class clsDtProductLocationRowChangeEventArgs
        Inherits EventArgs

        Private eventRow As clsDrProductLocation
        Private eventAction As DataRowAction

        Public Sub New(ByVal row As clsDrProductLocation, ByVal action As DataRowAction)
            eventRow = row
            eventAction = action
        End Sub

        Public ReadOnly Property Row() As clsDrProductLocation
            Get
                Return eventRow
            End Get
        End Property
        Public ReadOnly Property Action() As DataRowAction
            Get
                Return eventAction
            End Get
        End Property
    End Class
#End Region

End Class
