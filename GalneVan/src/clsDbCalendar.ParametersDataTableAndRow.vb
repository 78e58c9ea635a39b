' Defines a typed in-memory table for calendar rows (an integer ID, a date, a name and a
' public-holiday flag) and helpers that build SqlParameter objects for those columns. The same
' parameters can filter an already loaded table: the lookup functions turn each parameter into a
' DataTable.Select expression, joining them with AND. One lookup returns the first matching row
' and the other returns a new table holding copies of every match. The table's overrides make
' every row it creates a clsDrCalendar, which the lookups' array casts and the row properties
' depend on. The table also re-raises row change and delete notifications as typed events.
Option Strict On
Option Explicit On

Imports System
Imports System.Data
Imports System.Data.SqlTypes
Imports System.Data.SqlClient
Imports System.Collections.Generic
Imports System.Linq
Imports System.Xml.Linq
Imports System.Globalization

Partial Public NotInheritable Class clsDbCalendar

#Region "Filter methods"

    ''' <summary>
    ''' Returns the first row of dtTable that matches every parameter, or Nothing if no row matches.
    ''' Each parameter name minus its leading "@" is used as the column name, so parameters from the
    ''' Param functions below filter the matching columns. With no parameters the joined filter is
    ''' an empty string, which Select treats as "all rows", so the first row of the table is
    ''' returned.
    ''' </summary>
    Friend Shared Function LookupDataRowFromTable(ByVal dtTable As clsDtCalendar, ByVal ParamArray aspParams() As SqlParameter) As clsDrCalendar
        Using tcTraceObject As New TraceObject
            Dim astrFilters As New List(Of String)
            Try
                ' Create a selection clause
                For Each spParam As SqlParameter In aspParams
                    ' The "@" is required because Substring(1) below removes the first character
                    ' to get the column name; without the check a name like "Name" would silently
                    ' filter on "ame".
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' String is tested before IsNumeric, so a numeric-looking string such as "42"
                    ' is still quoted as text. Apostrophes are doubled so that O'Brien becomes
                    ' Name = 'O''Brien', which stays a single literal in the filter syntax.
                    If TypeOf (spParam.Value) Is String Then
                        astrFilters.Add(spParam.ParameterName.Substring(1) & " = '" & (CStr(spParam.Value).Replace("'", "''")) & "'")
                    ElseIf TypeOf (spParam.Value) Is Boolean Then
                        ' CStr of a Boolean gives "True" or "False", which the filter syntax
                        ' accepts as boolean literals.
                        astrFilters.Add(spParam.ParameterName.Substring(1) & " = " & CStr(CBool(spParam.Value)))
                    ElseIf TypeOf (spParam.Value) Is Date Then
                        ' Dates use the filter syntax's #...# literal in a fixed month-first
                        ' invariant form down to seven fractional digits. The match is therefore
                        ' exact to the tick: a stored value with a time of day will not equal a
                        ' midnight date.
                        astrFilters.Add(String.Format(CultureInfo.InvariantCulture.DateTimeFormat, spParam.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", spParam.Value))
                    ElseIf IsNumeric(spParam.Value) Then
                        ' Invariant number formatting keeps a decimal point rather than a
                        ' culture's comma, so 1.5 is written as "1.5" on every machine.
                        astrFilters.Add(String.Format(CultureInfo.InvariantCulture.NumberFormat, spParam.ParameterName.Substring(1) & " = {0}", spParam.Value))
                    ElseIf TypeOf (spParam.Value) Is Guid Then
                        astrFilters.Add(spParam.ParameterName.Substring(1) & " = '" & spParam.Value.ToString & "'")
                    Else
                        ' Any other value type, including DBNull, stops the whole lookup here; the
                        ' message is then wrapped by the general Catch below.
                        Throw New ApplicationException("Cannot select by data type '" & spParam.Value.GetType().ToString & "' on field [" & spParam.ParameterName.Substring(1) & "]")
                    End If
                Next
                ' The cast to a clsDrCalendar array succeeds because Select sizes its result array
                ' from GetRowType, which this table overrides. Without that override Select would
                ' return a plain DataRow array and this DirectCast would fail.
                Dim adrResults() As clsDrCalendar = DirectCast(dtTable.Select(String.Join(" AND ", astrFilters.ToArray)), clsDrCalendar())
                If adrResults Is Nothing OrElse adrResults.Length = 0 Then
                    Return Nothing
                Else
                    Return adrResults(0)
                End If
            Catch ex As Threading.ThreadAbortException
                Throw
            Catch ex As Exception
                tcTraceObject.Exception(ex)
                ' The original exception is kept as InnerException, and its message is appended so
                ' callers see the cause without unwrapping.
                Throw New ApplicationException("clsDbCalendar.LookupDataRowFromTable: Error filtering data in table ""Calendar"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Builds the same AND-joined filter as LookupDataRowFromTable and returns a new clsDtCalendar
    ''' containing a copy of every matching row. No match gives an empty table that still has the
    ''' full column set. Any failure is traced and wrapped, so a caller never receives a partly
    ''' filled table.
    ''' </summary>
    Friend Shared Function LookupDataTableFromTable(ByVal dtTable As clsDtCalendar, ByVal ParamArray aspParams() As SqlParameter) As clsDtCalendar
        Using tcTraceObject As New TraceObject
            Dim astrFilters As New List(Of String)

            Dim dtResults As clsDtCalendar
            Try
                dtResults = New clsDtCalendar
                ' Create a selection clause
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    If TypeOf (spParam.Value) Is String Then
                        astrFilters.Add(spParam.ParameterName.Substring(1) & " = '" & (CStr(spParam.Value).Replace("'", "''")) & "'")
                    ElseIf TypeOf (spParam.Value) Is Boolean Then
                        astrFilters.Add(spParam.ParameterName.Substring(1) & " = " & CStr(CBool(spParam.Value)))
                    ElseIf TypeOf (spParam.Value) Is Date Then
                        astrFilters.Add(String.Format(CultureInfo.InvariantCulture.DateTimeFormat, spParam.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", spParam.Value))
                    ElseIf IsNumeric(spParam.Value) Then
                        astrFilters.Add(String.Format(CultureInfo.InvariantCulture.NumberFormat, spParam.ParameterName.Substring(1) & " = {0}", spParam.Value))
                    ElseIf TypeOf (spParam.Value) Is Guid Then
                        astrFilters.Add(spParam.ParameterName.Substring(1) & " = '" & spParam.Value.ToString & "'")
                    Else
                        Throw New ApplicationException("Cannot select by data type '" & spParam.Value.GetType().ToString & "' on field [" & spParam.ParameterName.Substring(1) & "]")
                    End If
                Next
                Dim adrResults() As clsDrCalendar = DirectCast(dtTable.Select(String.Join(" AND ", astrFilters.ToArray)), clsDrCalendar())
                If adrResults IsNot Nothing Then
                    For Each drCurrent As clsDrCalendar In adrResults
                        ' ImportRow copies the row's values and row state into dtResults. The rows
                        ' in dtTable are left untouched, so editing the returned rows does not
                        ' change the source table.
                        dtResults.ImportRow(drCurrent)
                    Next
                End If
            Catch ex As Threading.ThreadAbortException
                Throw
            Catch ex As Exception
                tcTraceObject.Exception(ex)
                Throw New ApplicationException("clsDbCalendar.LookupDataTableFromTable: Error filtering data in table ""Calendar"": " & ex.Message, ex)
            End Try

            Return dtResults
        End Using
    End Function
#End Region

#Region "Param methods"

    Friend Shared Function ParamCalendarID(ByVal intCalendarID As Integer) As SqlParameter
        Return New SqlParameter With {.ParameterName = "@CalendarID", .SqlDbType = SqlDbType.Int, .Value = intCalendarID}
    End Function

    Friend Shared Function ParamCalendarDate(ByVal dtCalendarDate As Date) As SqlParameter
        ' The Date SQL type carries no time of day, whereas the filter built by the lookups
        ' compares the full Date value including its time.
        Return New SqlParameter With {.ParameterName = "@CalendarDate", .SqlDbType = SqlDbType.Date, .Value = dtCalendarDate}
    End Function

    Friend Shared Function ParamName(ByVal strName As String) As SqlParameter
        Return New SqlParameter With {.ParameterName = "@Name", .SqlDbType = SqlDbType.NVarChar, .Value = strName}
    End Function

    Friend Shared Function LikeParamName(ByVal strName As String) As SqlParameter
        ' Wraps the text in % wildcards for a SQL LIKE "contains" match and escapes LIKE's special
        ' characters by enclosing them in brackets. "[" is replaced first so the brackets added
        ' for % and _ are not escaped again. For example, "50%_off" becomes "%50[%][_]off%".
        Return New SqlParameter With {.ParameterName = "@Name", .SqlDbType = SqlDbType.NVarChar, .Value = "%" & strName.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"}
    End Function

    Friend Shared Function ParamIsPublicHoliday(ByVal blnIsPublicHoliday As Boolean) As SqlParameter
        Return New SqlParameter With {.ParameterName = "@IsPublicHoliday", .SqlDbType = SqlDbType.Bit, .Value = blnIsPublicHoliday}
    End Function

#End Region

#Region "clsDtCalendar"

    ''' <summary>
    ''' Strongly typed DataTable for the Calendar table; its columns are created by InitClass, and
    ''' its column fields are refreshed by InitVars whenever the columns may have been replaced.
    ''' </summary>
    Public Class clsDtCalendar
        Inherits TypedTableBase(Of clsDrCalendar)

#Region "Variables"
        Private m_dcCalendarID As DataColumn
        Private m_dcCalendarDate As DataColumn
        Private m_dcName As DataColumn
        Private m_dcIsPublicHoliday As DataColumn

#End Region

#Region "Constructors"

        Public Sub New()
            MyBase.New()
            Me.TableName = "Calendar"

            ' BeginInit and EndInit bracket the column setup so the table is treated as being
            ' initialised while InitClass adds its columns.
            BeginInit()
            InitClass()
            EndInit()
        End Sub

        ''' <summary>
        ''' Copies table-level settings from an existing table. CaseSensitive, Locale and Namespace
        ''' are copied only when they differ from the owning DataSet's values, so settings the table
        ''' merely inherits from its DataSet are not fixed on the new table. No columns are created
        ''' here and the column fields stay unset.
        ''' </summary>
        Friend Sub New(ByVal table As DataTable)
            MyBase.New()
            TableName = table.TableName
            If (table.CaseSensitive <> table.DataSet.CaseSensitive) Then
                CaseSensitive = table.CaseSensitive
            End If
            If (table.Locale.ToString() <> table.DataSet.Locale.ToString()) Then
                Locale = table.Locale
            End If
            If (table.Namespace <> table.DataSet.Namespace) Then
                [Namespace] = table.Namespace
            End If
            Prefix = table.Prefix
            MinimumCapacity = table.MinimumCapacity
        End Sub

        Protected Sub New(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
            ' Deserialization restores the columns from the serialized data rather than through
            ' InitClass, so the column fields must be looked up by name afterwards.
            InitVars()
        End Sub
#End Region

#Region "ReadOnly Properties"
        Public ReadOnly Property CalendarIDColumn() As DataColumn
            Get
                Return m_dcCalendarID
            End Get
        End Property

        Public ReadOnly Property CalendarDateColumn() As DataColumn
            Get
                Return m_dcCalendarDate
            End Get
        End Property

        Public ReadOnly Property NameColumn() As DataColumn
            Get
                Return m_dcName
            End Get
        End Property

        Public ReadOnly Property IsPublicHolidayColumn() As DataColumn
            Get
                Return m_dcIsPublicHoliday
            End Get
        End Property

        Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As clsDrCalendar
            Get
                ' Rows created by this table are always clsDrCalendar (see NewRowFromBuilder), so
                ' this cast holds for any valid index; an index out of range fails in Rows itself.
                Return CType(Me.Rows(index), clsDrCalendar)
            End Get
        End Property
#End Region

#Region "Events"

        Public Event CalendarRowChanging As CalendarRowChangeEventHandler
        Public Event CalendarRowChanged As CalendarRowChangeEventHandler
        Public Event CalendarRowDeleting As CalendarRowChangeEventHandler
        Public Event CalendarRowDeleted As CalendarRowChangeEventHandler

        Public Delegate Sub CalendarRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDtCalendarRowChangeEventArgs)
#End Region

#Region "Overloaded Public functions"

        Public Overloads Sub AddCalendarRow(ByVal row As clsDrCalendar)
            Me.Rows.Add(row)
        End Sub

        Public Overloads Function AddCalendarRow(ByVal CalendarID As Integer, ByVal CalendarDate As Date, ByVal Name As String, ByVal IsPublicHoliday As Boolean) As clsDrCalendar
            Dim rowclsDrCalendar As clsDrCalendar = CType(Me.NewRow, clsDrCalendar)
            ' The value order must match the column order InitClass creates: CalendarID,
            ' CalendarDate, Name, IsPublicHoliday.
            Dim columnValuesArray() As Object = New Object() {CalendarID, CalendarDate, Name, IsPublicHoliday}
            rowclsDrCalendar.ItemArray = columnValuesArray
            Me.Rows.Add(rowclsDrCalendar)
            Return rowclsDrCalendar
        End Function
#End Region

#Region "Overridden Public Functions"
        Public Overrides Function Clone() As DataTable
            Dim cln As clsDtCalendar = CType(MyBase.Clone, clsDtCalendar)
            ' The base Clone builds the copy through CreateInstance and then copies the schema
            ' into it. InitVars rebinds the column fields by name so the typed column properties
            ' refer to the clone's own columns.
            cln.InitVars()
            Return cln
        End Function

        Protected Overrides Function CreateInstance() As DataTable
            Return New clsDtCalendar()
        End Function
#End Region

#Region "Private functions"

        '''<summary>Connect the data table columns to member variables</summary>
        Friend Sub InitVars()
            m_dcCalendarID = MyBase.Columns(FieldNameCalendarID)
            m_dcCalendarDate = MyBase.Columns(FieldNameCalendarDate)
            m_dcName = MyBase.Columns(FieldNameName)
            m_dcIsPublicHoliday = MyBase.Columns(FieldNameIsPublicHoliday)
        End Sub

        Private Sub InitClass()

            ' Every column disallows DBNull, so each row needs all four values before it is added.
            ' That is also why the typed getters on clsDrCalendar can cast without checking for
            ' DBNull.
            m_dcCalendarID = New DataColumn(FieldNameCalendarID, GetType(Integer), Nothing, MappingType.Element)
            m_dcCalendarID.AllowDBNull = False
            MyBase.Columns.Add(m_dcCalendarID)

            m_dcCalendarDate = New DataColumn(FieldNameCalendarDate, GetType(Date), Nothing, MappingType.Element)
            m_dcCalendarDate.AllowDBNull = False
            MyBase.Columns.Add(m_dcCalendarDate)

            m_dcName = New DataColumn(FieldNameName, GetType(String), Nothing, MappingType.Element)
            m_dcName.AllowDBNull = False
            MyBase.Columns.Add(m_dcName)

            m_dcIsPublicHoliday = New DataColumn(FieldNameIsPublicHoliday, GetType(Boolean), Nothing, MappingType.Element)
            m_dcIsPublicHoliday.AllowDBNull = False
            MyBase.Columns.Add(m_dcIsPublicHoliday)

        End Sub

        Public Function NewCalendarRow() As clsDrCalendar
            Return CType(Me.NewRow, clsDrCalendar)
        End Function

        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            ' DataTable.NewRow builds rows through this method, which is what makes every row of
            ' this table a clsDrCalendar and keeps the CType casts in NewCalendarRow and
            ' AddCalendarRow valid.
            Return New clsDrCalendar(builder)
        End Function

        Protected Overrides Function GetRowType() As System.Type
            Return GetType(clsDrCalendar)
        End Function

        Protected Overrides Sub OnRowChanged(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            ' The base handler runs first. The typed event is raised only when something has
            ' subscribed, so no argument object is created otherwise; the same pattern applies to
            ' the three overrides below.
            If (Not (Me.CalendarRowChangedEvent) Is Nothing) Then
                RaiseEvent CalendarRowChanged(Me, New clsDtCalendarRowChangeEventArgs(CType(e.Row, clsDrCalendar), e.Action))
            End If
        End Sub

        Protected Overrides Sub OnRowChanging(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            If (Not (Me.CalendarRowChangingEvent) Is Nothing) Then
                RaiseEvent CalendarRowChanging(Me, New clsDtCalendarRowChangeEventArgs(CType(e.Row, clsDrCalendar), e.Action))
            End If
        End Sub

        Protected Overrides Sub OnRowDeleted(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            If (Not (Me.CalendarRowDeletedEvent) Is Nothing) Then
                RaiseEvent CalendarRowDeleted(Me, New clsDtCalendarRowChangeEventArgs(CType(e.Row, clsDrCalendar), e.Action))
            End If
        End Sub

        Protected Overrides Sub OnRowDeleting(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            If (Not (Me.CalendarRowDeletingEvent) Is Nothing) Then
                RaiseEvent CalendarRowDeleting(Me, New clsDtCalendarRowChangeEventArgs(CType(e.Row, clsDrCalendar), e.Action))
            End If
        End Sub

        Public Sub RemoveCalendarRow(ByVal row As clsDrCalendar)
            Me.Rows.Remove(row)
        End Sub
#End Region

    End Class
#End Region

#Region "clsDrCalendar"

    Public Class clsDrCalendar
        Inherits DataRow

#Region "Variables"
        Private m_dtCalendar As clsDtCalendar
#End Region

#Region "Constructors"
        Friend Sub New(ByVal rb As DataRowBuilder)
            MyBase.New(rb)
            ' The owning table is cached as its typed class so the property accessors can reach
            ' its column objects directly instead of looking columns up by name on each access.
            Me.m_dtCalendar = CType(Me.Table, clsDtCalendar)
        End Sub
#End Region

#Region "Properties - Getters and Setters"

        Public Property CalendarID() As Integer
            Get
                ' The column is read through its DataColumn object. Because the column disallows
                ' DBNull, the Integer cast only meets stored integers once the row has been
                ' filled.
                Return CType(Me(Me.m_dtCalendar.CalendarIDColumn), Integer)
            End Get
            Set(ByVal value As Integer)
                Me(Me.m_dtCalendar.CalendarIDColumn) = value
            End Set
        End Property

        Public Property CalendarDate() As Date
            Get
                Return CType(Me(Me.m_dtCalendar.CalendarDateColumn), Date)
            End Get
            Set(ByVal value As Date)
                Me(Me.m_dtCalendar.CalendarDateColumn) = value
            End Set
        End Property

        Public Property Name() As String
            Get
                Return CType(Me(Me.m_dtCalendar.NameColumn), String)
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtCalendar.NameColumn) = value
            End Set
        End Property

        Public Property IsPublicHoliday() As Boolean
            Get
                Return CType(Me(Me.m_dtCalendar.IsPublicHolidayColumn), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me(Me.m_dtCalendar.IsPublicHolidayColumn) = value
            End Set
        End Property

#End Region


    End Class
#End Region

#Region "clsDtCalendarRowChangeEventArgs"

    ''' <summary>
    ''' Carries the typed row and the DataRowAction to the handlers of the table's four row events.
    ''' Both values are fixed at construction and exposed read-only.
    ''' </summary>
    Public Class clsDtCalendarRowChangeEventArgs
        Inherits EventArgs

#Region "Variables"
        Private eventRow As clsDrCalendar
        Private eventAction As DataRowAction
#End Region

#Region "Constructors"

        Public Sub New(ByVal row As clsDrCalendar, ByVal action As DataRowAction)
            Me.eventRow = row
            Me.eventAction = action
        End Sub
#End Region

#Region "ReadOnly Properties"
        Public ReadOnly Property Row() As clsDrCalendar
            Get
                Return Me.eventRow
            End Get
        End Property

        Public ReadOnly Property Action() As DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
#End Region

    End Class
#End Region

End Class
