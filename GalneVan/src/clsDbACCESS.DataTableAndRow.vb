' Defines a typed in-memory table for access records (a long ID, a required description and a
' nullable active flag), its typed row class and its row-event argument class, plus shared helpers
' for filtering such a table and building matching SqlParameter objects. The table creates its
' three columns once and caches them in fields, and each row reads and writes through those cached
' columns via its owning table. The Lookup functions turn SqlParameter objects into a DataTable
' filter expression by taking each parameter's name without its "@" as the column name. The Param
' functions produce parameters in exactly that shape, so the same parameter can serve both a SQL
' command and an in-memory lookup.
Imports System.Data
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbACCESS

    ' Summary:
    '     Represents the strongly named DataTable class.
    Public Class clsDtACCESS
        Inherits TypedTableBase(Of clsDrACCESS)

        ''' <summary>
        ''' Cached column references, set by InitClass on normal construction and by InitVars after
        ''' cloning or deserialization; the row accessors depend on them being non-Nothing.
        ''' </summary>
        Private m_dcfldAccessID As DataColumn

        Private m_dcfldAccessDescription As DataColumn

        Private m_dcfldAccessActive As DataColumn

        ''' <summary>
        ''' Builds the schema from scratch, with the columns added between BeginInit and EndInit.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Me.TableName = "ACCESS"
            Me.BeginInit()
            Me.InitClass()
            Me.EndInit()
        End Sub

        ''' <summary>
        ''' Copies table-level settings from an existing table, but takes case sensitivity, locale
        ''' and namespace only when they differ from the owning DataSet's. No columns are created
        ''' and the cached column fields are not set here.
        ''' </summary>
        Friend Sub New(table As DataTable)
            MyBase.New()
            Me.TableName = table.TableName
            If table.CaseSensitive <> table.DataSet.CaseSensitive Then
                Me.CaseSensitive = table.CaseSensitive
            End If
            If table.Locale.ToString() <> table.DataSet.Locale.ToString() Then
                Me.Locale = table.Locale
            End If
            If table.Namespace <> table.DataSet.Namespace Then
                Me.Namespace = table.Namespace
            End If
            Me.Prefix = table.Prefix
            Me.MinimumCapacity = table.MinimumCapacity
        End Sub

        ' Summary:
        '     Initializes a new instance of the clsDtACCESS
        '     class with serialized data.
        '
        ' Parameters:
        '   info:
        '     The data necessary to serialize or deserialize an object.
        '
        '   context:
        '     Description of the source and destination of a given serialized stream.
        Protected Sub New(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
            ' The base constructor restores the columns from the serialized data, and InitVars
            ' then binds the cached fields to them by name.
            MyBase.New(info, context)
            'constructor for serialization
            Me.InitVars()
        End Sub

        ' Summary:
        '     Gets the strongly typed fldAccessIDColumn.
        Public ReadOnly Property fldAccessIDColumn As DataColumn
            Get
                Return Me.m_dcfldAccessID
            End Get
        End Property

        ' Summary:
        '     Gets the strongly typed fldAccessDescriptionColumn.
        Public ReadOnly Property fldAccessDescriptionColumn As DataColumn
            Get
                Return Me.m_dcfldAccessDescription
            End Get
        End Property
        Public ReadOnly Property fldAccessActiveColumn As DataColumn
            Get
                Return Me.m_dcfldAccessActive
            End Get
        End Property

        ' Summary:
        '     Gets the count of strongly typed rows in the table.
        <System.ComponentModel.Browsable(False)>
        Public ReadOnly Property Count As Integer
            Get
                ' Counts every row in the Rows collection, including rows marked deleted.
                Return Me.Rows.Count
            End Get
        End Property
        ' Summary:
        '     Gets the strongly typed row at the particular index.
        Default Public ReadOnly Property Item(index As Integer) As clsDrACCESS
            Get
                ' The cast holds because NewRowFromBuilder makes every row of this table a
                ' clsDrACCESS.
                Return CType(Me.Rows(index), clsDrACCESS)
            End Get
        End Property
        ' Summary:
        '     Declares the event handler for the ACCESSRowChanging event.
        Public Event ACCESSRowChanging As ACCESSRowChangeEventHandler

        ' Summary:
        '     Declares the event handler for the ACCESSRowChanged event.
        Public Event ACCESSRowChanged As ACCESSRowChangeEventHandler

        ' Summary:
        '     Declares the event handler for the ACCESSRowDeleting event.
        Public Event ACCESSRowDeleting As ACCESSRowChangeEventHandler

        ' Summary:
        '     Declares the event handler for the ACCESSRowDeleted event.
        Public Event ACCESSRowDeleted As ACCESSRowChangeEventHandler

        ' Summary:
        '     Adds the strongly typed row to the table.
        Public Overloads Sub AddACCESSRow(row As clsDrACCESS)
            Me.Rows.Add(row)
        End Sub
        ' Summary:
        '     Creates a strongly typed row by the provided values and adds to the table.
        Public Overloads Function AddACCESSRow(fldAccessID As Long, fldAccessDescription As String, fldAccessActive As Boolean) As clsDrACCESS
            ' NewRow goes through NewRowFromBuilder, so the new row is a clsDrACCESS bound to this
            ' table.
            Dim row As clsDrACCESS = DirectCast(Me.NewRow(), clsDrACCESS)

            ' Values must follow the column order set in InitClass: ID, description, active.
            Dim columnValuesArray As Object() = New Object() {fldAccessID, fldAccessDescription, fldAccessActive}
            row.ItemArray = columnValuesArray
            Me.Rows.Add(row)
            Return row
        End Function

        Public Overrides Function Clone() As DataTable
            ' The base Clone builds the new table through CreateInstance and copies the schema.
            Dim table1 As clsDtACCESS = CType(MyBase.Clone(), clsDtACCESS)

            ' Rebinds the cached fields to the clone's own columns, so the clone's rows do not
            ' read through column objects of another table.
            table1.InitVars()
            Return table1
        End Function

        Protected Overrides Function CreateInstance() As DataTable
            Return New clsDtACCESS()
        End Function

        ''' <summary>
        ''' Finds the columns by the same names InitClass gives them; a column missing from the
        ''' table leaves its field Nothing.
        ''' </summary>
        Friend Sub InitVars()
            Me.m_dcfldAccessID = Me.Columns(FieldNamefldAccessID)
            Me.m_dcfldAccessDescription = Me.Columns(FieldNamefldAccessDescription)
            Me.m_dcfldAccessActive = Me.Columns(FieldNamefldAccessActive)
        End Sub

        ''' <summary>
        ''' ID and description reject DBNull, but the active flag allows it, which is why only the
        ''' flag has IsNull/SetNull helpers on the row.
        ''' </summary>
        Private Sub InitClass()
            Me.m_dcfldAccessID = New DataColumn(FieldNamefldAccessID, GetType(Long), Nothing, System.Data.MappingType.Element)
            Me.m_dcfldAccessID.AllowDBNull = False
            Me.Columns.Add(Me.m_dcfldAccessID)
            Me.m_dcfldAccessDescription = New DataColumn(FieldNamefldAccessDescription, GetType(String), Nothing, System.Data.MappingType.Element)
            Me.m_dcfldAccessDescription.AllowDBNull = False
            Me.Columns.Add(Me.m_dcfldAccessDescription)
            Me.m_dcfldAccessActive = New DataColumn(FieldNamefldAccessActive, GetType(Boolean), Nothing, System.Data.MappingType.Element)
            Me.m_dcfldAccessActive.AllowDBNull = True
            Me.Columns.Add(Me.m_dcfldAccessActive)
        End Sub

        ' Summary:
        '     Gets a new strongly typed row.
        Public Function NewACCESSRow() As clsDrACCESS
            Return DirectCast(Me.NewRow(), clsDrACCESS)
        End Function

        Protected Overrides Function NewRowFromBuilder(builder As DataRowBuilder) As DataRow
            Return New clsDrACCESS(builder)
        End Function

        ''' <summary>
        ''' DataTable uses this type when it creates row arrays, so the array that Select returns
        ''' can be cast to clsDrACCESS() in the Lookup functions.
        ''' </summary>
        Protected Overrides Function GetRowType() As Type
            Return GetType(clsDrACCESS)
        End Function

        ''' <summary>
        ''' The base call raises the untyped RowChanged event first; the typed event is then raised
        ''' only when a handler is attached, which ACCESSRowChangedEvent (the event's hidden backing
        ''' field) shows.
        ''' </summary>
        Protected Overrides Sub OnRowChanged(e As System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)

            If Me.ACCESSRowChangedEvent IsNot Nothing Then
                RaiseEvent ACCESSRowChanged(Me, New clsDtACCESSRowChangeEventArgs(DirectCast(e.Row, clsDrACCESS), e.Action))
            End If
        End Sub

        ' Summary:
        '     Raises the ACCESSRowChanging event.
        Protected Overrides Sub OnRowChanging(e As System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)

            If Me.ACCESSRowChangingEvent IsNot Nothing Then
                RaiseEvent ACCESSRowChanging(Me, New clsDtACCESSRowChangeEventArgs(DirectCast(e.Row, clsDrACCESS), e.Action))
            End If
        End Sub

        ' Summary:
        '     Raises the ACCESSRowDeleted event.
        Protected Overrides Sub OnRowDeleted(e As System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)

            If Me.ACCESSRowDeletedEvent IsNot Nothing Then
                RaiseEvent ACCESSRowDeleted(Me, New clsDtACCESSRowChangeEventArgs(DirectCast(e.Row, clsDrACCESS), e.Action))
            End If
        End Sub

        ' Summary:
        '     Raises the ACCESSRowDeleting event.
        Protected Overrides Sub OnRowDeleting(e As System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)

            If Me.ACCESSRowDeletingEvent IsNot Nothing Then
                RaiseEvent ACCESSRowDeleting(Me, New clsDtACCESSRowChangeEventArgs(DirectCast(e.Row, clsDrACCESS), e.Action))
            End If
        End Sub

        ' Summary:
        '     Removes the row from the table.
        Public Sub RemoveACCESSRow(row As clsDrACCESS)
            Me.Rows.Remove(row)
        End Sub

        ' Summary:
        '     Represents the method to handle the RowChanging, RowChanged, RowDeleting, and
        '     RowDeleted events.
        Public Delegate Sub ACCESSRowChangeEventHandler(sender As Object, e As clsDtACCESSRowChangeEventArgs)

    End Class


    ' Summary:
    '     Represents strongly named DataRow class.
    Public Class clsDrACCESS
        Inherits DataRow
        ''' <summary>
        ''' The owning typed table, cached so that each property reaches the column objects without
        ''' casting Me.Table again.
        ''' </summary>
        Private m_dtACCESS As clsDtACCESS

        Friend Sub New(rb As DataRowBuilder)
            MyBase.New(rb)
            Me.m_dtACCESS = DirectCast(Me.Table, clsDtACCESS)
        End Sub

        Public Property fldAccessID As Long
            Get
                ' The column rejects DBNull, so a stored row always holds a Long here.
                Return CLng(Me(Me.m_dtACCESS.fldAccessIDColumn))
            End Get
            Set(value As Long)
                Me(Me.m_dtACCESS.fldAccessIDColumn) = value
            End Set
        End Property
        Public Property fldAccessDescription As String
            Get
                Return CStr(Me(Me.m_dtACCESS.fldAccessDescriptionColumn))
            End Get
            Set(value As String)
                Me(Me.m_dtACCESS.fldAccessDescriptionColumn) = value
            End Set
        End Property
        Public Property fldAccessActive As Boolean
            Get
                Try
                    ' A DBNull value makes CBool throw InvalidCastException, which is rethrown as
                    ' StrongTypingException; callers should check IsfldAccessActiveNull first.
                    Return CBool(Me(Me.m_dtACCESS.fldAccessActiveColumn))
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldAccessActive' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(value As Boolean)
                Me(Me.m_dtACCESS.fldAccessActiveColumn) = value
            End Set
        End Property
        Public Function IsfldAccessActiveNull() As Boolean
            Return Me.IsNull(Me.m_dtACCESS.fldAccessActiveColumn)
        End Function
        Public Sub SetfldAccessActiveNull()
            ' Stores DBNull, which the column allows because AllowDBNull is True.
            Me(Me.m_dtACCESS.fldAccessActiveColumn) = Global.System.Convert.DBNull
        End Sub
    End Class

    ' Summary:
    '     Row event argument class
    Public Class clsDtACCESSRowChangeEventArgs
        Inherits EventArgs

        ''' <summary>
        ''' Both values are set once in the constructor and only exposed read-only afterwards.
        ''' </summary>
        Private eventRow As clsDrACCESS
        Private eventAction As DataRowAction

        Public Sub New(row As clsDrACCESS, action As DataRowAction)
            MyBase.New()
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        ' Summary:
        '     Gets the row for which the event occured.
        Public ReadOnly Property Row As clsDrACCESS
            Get
                Return Me.eventRow
            End Get
        End Property

        ' Summary:
        '     Gets the action for the event.
        Public ReadOnly Property Action As DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class


    '============================================================================================================
    '============================================================================================================
    '============================================================================================================
    Friend Shared Function LookupDataRowFromTable(dtTable As clsDtACCESS, ParamArray aspParams() As SqlParameter) As clsDrACCESS
        ' The TraceObject is disposed when the Using block ends, on both the normal return and any
        ' throw.
        Using TI = New TraceObject()
            Dim lstCriteria As New List(Of String)
            Try
                For Each sp As SqlParameter In aspParams
                    ' The name minus its leading "@" becomes the column name in the filter, so a
                    ' name without "@" would name the wrong column.
                    If Not sp.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If
                    ' String is tested before IsNumeric, so a string such as "42" is compared as
                    ' quoted text; quotes are doubled, e.g. O'Neil becomes 'O''Neil'.
                    If TypeOf sp.Value Is String Then
                        lstCriteria.Add(sp.ParameterName.Substring(1) & " = '" & CStr(sp.Value).Replace("'", "''") & "'")
                    ElseIf TypeOf sp.Value Is Boolean Then
                        lstCriteria.Add(sp.ParameterName.Substring(1) & " = " & CStr(CBool(sp.Value)))
                    ElseIf TypeOf sp.Value Is Date Then
                        lstCriteria.Add(String.Format(Globalization.CultureInfo.InvariantCulture.DateTimeFormat, sp.ParameterName.Substring(1) & " = {0}", sp.Value))
                    ElseIf IsNumeric(sp.Value) Then
                        ' Invariant formatting keeps the decimal point culture-neutral, e.g. 1.5
                        ' stays "1.5" rather than "1,5".
                        lstCriteria.Add(String.Format(Globalization.CultureInfo.InvariantCulture.NumberFormat, sp.ParameterName.Substring(1) & " = {0}", sp.Value))
                    ElseIf TypeOf sp.Value Is Guid Then
                        lstCriteria.Add(sp.ParameterName.Substring(1) & " = '" & sp.Value.ToString & "'")
                    Else
                        ' DBNull.Value, which ParamfldAccessActive produces for Nothing, ends up
                        ' here and is rejected; a value of Nothing fails on GetType instead, and
                        ' that failure is wrapped by the outer Catch.
                        Throw New ApplicationException("Cannot select by data type '" & sp.Value.GetType.ToString & "' on field [" & sp.ParameterName.Substring(1) & "]")
                    End If
                Next
                Dim drFound() As clsDrACCESS
                ' Criteria are ANDed, e.g. "fldAccessID = 5 AND fldAccessActive = True". With no
                ' parameters the filter is empty, and Select then returns every row.
                drFound = CType(dtTable.Select(String.Join(" AND ", lstCriteria.ToArray)), clsDrACCESS())
                If (drFound Is Nothing) OrElse (drFound.Length = 0) Then
                    Return Nothing
                Else
                    ' Only the first match in Select's order is returned; any further matches are
                    ' ignored.
                    Return drFound(0)
                End If
            Catch thrx As Threading.ThreadAbortException
                ' Rethrown before the general Catch so that a thread abort is not wrapped in an
                ' ApplicationException.
                Throw
            Catch ex As Exception
                ' The exception is handed to the trace object and then rethrown, wrapped with the
                ' table name and the original as inner exception.
                TI.Exception(ex)
                Throw New ApplicationException("clsDbACCESS.LookupDataRowFromTable: Error filtering data in table """ & "ACCESS" & """: " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Builds the same filter as LookupDataRowFromTable but returns every match, copied into a new
    ''' table; an empty result gives an empty table, not Nothing.
    ''' </summary>
    Friend Shared Function LookupDataTableFromTable(dtTable As clsDtACCESS, ParamArray aspParams() As SqlParameter) As clsDtACCESS
        Using TI = New TraceObject()
            Dim lstCriteria As New List(Of String)
            Dim drFound() As clsDrACCESS, drFromOriginal As clsDrACCESS
            Dim dtFiltered As clsDtACCESS
            Try
                dtFiltered = New clsDtACCESS
                For Each sp As SqlParameter In aspParams
                    If Not sp.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If
                    If TypeOf sp.Value Is String Then
                        lstCriteria.Add(sp.ParameterName.Substring(1) & " = '" & CStr(sp.Value).Replace("'", "''") & "'")
                    ElseIf TypeOf sp.Value Is Boolean Then
                        lstCriteria.Add(sp.ParameterName.Substring(1) & " = " & CStr(CBool(sp.Value)))
                    ElseIf TypeOf sp.Value Is Date Then
                        lstCriteria.Add(String.Format(Globalization.CultureInfo.InvariantCulture.DateTimeFormat, sp.ParameterName.Substring(1) & " = {0}", sp.Value))
                    ElseIf IsNumeric(sp.Value) Then
                        lstCriteria.Add(String.Format(Globalization.CultureInfo.InvariantCulture.NumberFormat, sp.ParameterName.Substring(1) & " = {0}", sp.Value))
                    ElseIf TypeOf sp.Value Is Guid Then
                        lstCriteria.Add(sp.ParameterName.Substring(1) & " = '" & sp.Value.ToString & "'")
                    Else
                        Throw New ApplicationException("Cannot select by data type '" & sp.Value.GetType.ToString & "' on field [" & sp.ParameterName.Substring(1) & "]")
                    End If
                Next

                drFound = CType(dtTable.Select(String.Join(" AND ", lstCriteria.ToArray)), clsDrACCESS())
                If (drFound IsNot Nothing) Then
                    For Each drFromOriginal In drFound
                        ' ImportRow copies each row with its values and row state into the new
                        ' table, whose InitClass columns have the same names, leaving the source
                        ' table unchanged.
                        dtFiltered.ImportRow(drFromOriginal)
                    Next
                End If
            Catch thrx As Threading.ThreadAbortException
                Throw
            Catch ex As Exception
                TI.Exception(ex)
                Throw New ApplicationException("clsDbACCESS.LookupDataTableFromTable: Error filtering data in table """ & "ACCESS" & """: " & ex.Message, ex)
            End Try
            ' Reached only when no exception was thrown, since every failure above is rethrown.
            Return dtFiltered
        End Using
    End Function
    '============================================================================================================
    '============================================================================================================
    '============================================================================================================
    Friend Shared Function ParamfldAccessID(lngfldAccessID As Long) As SqlParameter
        ' The "@" prefix and column-matching name let this parameter feed both SQL commands and
        ' the Lookup functions.
        Return New SqlParameter With {.ParameterName = "@fldAccessID", .SqlDbType = SqlDbType.BigInt, .Value = lngfldAccessID}
    End Function

    Friend Shared Function ParamfldAccessDescription(strfldAccessDescription As String) As SqlParameter
        Return New SqlParameter With {.ParameterName = "@fldAccessDescription", .SqlDbType = SqlDbType.VarChar, .Value = strfldAccessDescription}
    End Function
    Friend Shared Function LikeParamfldAccessDescription(strfldAccessDescription As String) As SqlParameter
        ' Builds a contains pattern for SQL LIKE and escapes literal percent signs, e.g. "50%"
        ' becomes "%50[%]%". The Lookup functions compare with "=", so there the pattern is
        ' matched as literal text.
        Return New SqlParameter With {.ParameterName = "@fldAccessDescription", .SqlDbType = SqlDbType.VarChar, .Value = "%" & strfldAccessDescription.Replace("%", "[%]") & "%"}
    End Function
    Friend Shared Function ParamfldAccessActive(blnfldAccessActive As Boolean?) As SqlParameter
        Dim spParam As New SqlParameter With {.ParameterName = "@fldAccessActive", .SqlDbType = SqlDbType.Bit}
        ' Nothing maps to DBNull.Value, a SQL NULL for commands, but a value that the Lookup
        ' functions reject.
        If Not blnfldAccessActive.HasValue Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = blnfldAccessActive
        End If
        Return spParam
    End Function
End Class
