' Defines a typed DataTable for PosKit rows and shared helpers that build the SQL parameters used
' against those same columns. Column fields are filled either by InitClass, which creates the
' columns in a fixed order, or by InitVars, which rebinds them by name after deserialization or
' cloning. LookupDataTableFromTable turns a list of those parameters into a DataTable.Select
' filter and copies the matching rows into a fresh table, so one parameter list can drive both a
' database query and an in-memory lookup. The Param helpers map Nothing to DBNull for nullable
' columns, and the LikeParam helpers wrap and escape text for a contains-style LIKE match.
Imports System.Data.SqlClient
Imports Valtatia.Logging.Performance

Partial Public NotInheritable Class clsDbPosKit

    Partial Public Class clsDtPosKit
        Inherits TypedTableBase(Of clsDrPosKit)
#Region "Columns"
        ''' <summary>
        ''' Each column field stays Nothing until InitClass creates the column or InitVars looks it
        ''' up, so the Column properties below return Nothing before either has run.
        ''' </summary>
        Private m_dcPosKitID As DataColumn
        Public ReadOnly Property PosKitIDColumn() As DataColumn
            Get
                Return m_dcPosKitID
            End Get
        End Property
        Private m_dcProductCode As DataColumn
        Public ReadOnly Property ProductCodeColumn() As DataColumn
            Get
                Return m_dcProductCode
            End Get
        End Property
        Private m_dcPosKitDescription As DataColumn
        Public ReadOnly Property PosKitDescriptionColumn() As DataColumn
            Get
                Return m_dcPosKitDescription
            End Get
        End Property
        Private m_dcPosKitAltDescription As DataColumn
        Public ReadOnly Property PosKitAltDescriptionColumn() As DataColumn
            Get
                Return m_dcPosKitAltDescription
            End Get
        End Property
        Private m_dcPosKitStartDate As DataColumn
        Public ReadOnly Property PosKitStartDateColumn() As DataColumn
            Get
                Return m_dcPosKitStartDate
            End Get
        End Property
        Private m_dcPosKitEndDate As DataColumn
        Public ReadOnly Property PosKitEndDateColumn() As DataColumn
            Get
                Return m_dcPosKitEndDate
            End Get
        End Property
        Private m_dcPosKitDateDependent As DataColumn
        Public ReadOnly Property PosKitDateDependentColumn() As DataColumn
            Get
                Return m_dcPosKitDateDependent
            End Get
        End Property
        Private m_dcPosKitCost As DataColumn
        Public ReadOnly Property PosKitCostColumn() As DataColumn
            Get
                Return m_dcPosKitCost
            End Get
        End Property
        Private m_dcPosKitAllowInterchange As DataColumn
        Public ReadOnly Property PosKitAllowInterchangeColumn() As DataColumn
            Get
                Return m_dcPosKitAllowInterchange
            End Get
        End Property
        Private m_dcPosKitIsActive As DataColumn
        Public ReadOnly Property PosKitIsActiveColumn() As DataColumn
            Get
                Return m_dcPosKitIsActive
            End Get
        End Property
        Private m_dcPosKitCreated As DataColumn
        Public ReadOnly Property PosKitCreatedColumn() As DataColumn
            Get
                Return m_dcPosKitCreated
            End Get
        End Property
        Private m_dcPosKitModified As DataColumn
        Public ReadOnly Property PosKitModifiedColumn() As DataColumn
            Get
                Return m_dcPosKitModified
            End Get
        End Property
        Private m_dcPosKitForeColor As DataColumn
        Public ReadOnly Property PosKitForeColorColumn() As DataColumn
            Get
                Return m_dcPosKitForeColor
            End Get
        End Property
        Private m_dcPosKitBackColor As DataColumn
        Public ReadOnly Property PosKitBackColorColumn() As DataColumn
            Get
                Return m_dcPosKitBackColor
            End Get
        End Property
        Private m_dcPosKitSortOrder As DataColumn
        Public ReadOnly Property PosKitSortOrderColumn() As DataColumn
            Get
                Return m_dcPosKitSortOrder
            End Get
        End Property
#End Region

        ''' <summary>
        ''' BeginInit and EndInit bracket the column creation in InitClass, so the table finishes
        ''' its initialisation only once all fifteen columns exist.
        ''' </summary>
        Public Sub New()
            TableName = "PosKit"
            BeginInit()
            InitClass()
            EndInit()
        End Sub

        ''' <summary>
        ''' Copies only table-level settings from another table; no columns are created and InitVars
        ''' is not called here. The source table must belong to a DataSet, because its DataSet's
        ''' settings are read for comparison.
        ''' </summary>
        Friend Sub New(ByVal table As DataTable)
            TableName = table.TableName
            ' CaseSensitive, Locale and Namespace are set only when they differ from the owning
            ' DataSet, so a table that matches its DataSet keeps following the DataSet's values.
            If (table.CaseSensitive <> table.DataSet.CaseSensitive) Then
                CaseSensitive = table.CaseSensitive
            End If
            ' Locales are compared by their culture name string, not by object identity.
            If (table.Locale.ToString <> table.DataSet.Locale.ToString) Then
                Locale = table.Locale
            End If
            If (table.Namespace <> table.DataSet.Namespace) Then
                [Namespace] = table.Namespace
            End If
            Prefix = table.Prefix
            MinimumCapacity = table.MinimumCapacity
        End Sub

        ''' <summary>
        ''' The base constructor rebuilds the columns from the serialized stream, so InitVars binds
        ''' the fields to those existing columns rather than InitClass adding a second set.
        ''' </summary>
        Protected Sub New(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
            InitVars()
        End Sub

#Region "Other properties"
        ''' <summary>
        ''' Mirrors Rows.Count, so it counts rows of every state that are still in the collection.
        ''' </summary>
        Public ReadOnly Property Count() As Integer
            Get
                Return Rows.Count
            End Get
        End Property

        ''' <summary>
        ''' The index follows Rows order and an out-of-range index throws from the Rows collection;
        ''' the cast holds because NewRowFromBuilder creates every row as clsDrPosKit.
        ''' </summary>
        Public Default ReadOnly Property Item(ByVal index As Integer) As clsDrPosKit
            Get
                Return CType(Rows(index), clsDrPosKit)
            End Get
        End Property
#End Region

#Region "Events"
        ''' <summary>
        ''' PosKitRowChanging and PosKitRowChanged are raised from the OnRowChanging and
        ''' OnRowChanged overrides below, with the row already cast to clsDrPosKit.
        ''' </summary>
        Public Event PosKitRowChanging As PosKitRowChangeEventHandler
        Public Event PosKitRowChanged As PosKitRowChangeEventHandler
        Public Event PosKitRowDeleting As PosKitRowChangeEventHandler
        Public Event PosKitRowDeleted As PosKitRowChangeEventHandler
#End Region

#Region "Add Rows"
        ''' <summary>
        ''' The row should come from NewPosKitRow on this table; DataRowCollection.Add throws if the
        ''' row already belongs to a table.
        ''' </summary>
        Public Overloads Sub AddPosKitRow(ByVal row As clsDrPosKit)
            Rows.Add(row)
        End Sub

        ''' <summary>
        ''' Builds, fills and adds the row in one call. Because the date parameters are plain Date,
        ''' this overload always writes a date into the nullable PosKitStartDate and PosKitEndDate
        ''' columns.
        ''' </summary>
        Public Overloads Function AddPosKitRow(ByVal PosKitID As Guid, ByVal ProductCode As String, ByVal PosKitDescription As String, ByVal PosKitAltDescription As String, ByVal PosKitStartDate As Date, ByVal PosKitEndDate As Date, ByVal PosKitDateDependent As Boolean, ByVal PosKitCost As Decimal, ByVal PosKitAllowInterchange As Boolean, ByVal PosKitIsActive As Boolean, ByVal PosKitCreated As Date, ByVal PosKitModified As Date, ByVal PosKitForeColor As String, ByVal PosKitBackColor As String, ByVal PosKitSortOrder As Integer) As clsDrPosKit
            Dim rowPosKitRow As clsDrPosKit = CType(NewRow, clsDrPosKit)
            ' The array is assigned by position, so its order must match the order in which
            ' InitClass adds columns; for example ProductCode is at index 1 and PosKitSortOrder at
            ' index 14.
            Dim columnValuesArray() As Object = New Object() {PosKitID, ProductCode, PosKitDescription, PosKitAltDescription, PosKitStartDate, PosKitEndDate, PosKitDateDependent, PosKitCost, PosKitAllowInterchange, PosKitIsActive, PosKitCreated, PosKitModified, PosKitForeColor, PosKitBackColor, PosKitSortOrder}
            rowPosKitRow.ItemArray = columnValuesArray
            Rows.Add(rowPosKitRow)
            Return rowPosKitRow
        End Function
#End Region

#Region "Cloning"
        ''' <summary>
        ''' The base Clone copies the schema into a new instance from CreateInstance, whose fields
        ''' still point nowhere. InitVars then binds them to the clone's own columns so the Column
        ''' properties work on the copy.
        ''' </summary>
        Public Overrides Function Clone() As DataTable
            Dim cln As clsDtPosKit = CType(MyBase.Clone(), clsDtPosKit)
            cln.InitVars()
            Return cln
        End Function

        ''' <summary>
        ''' The base Clone and Copy use this factory, so their results are clsDtPosKit rather than a
        ''' plain DataTable.
        ''' </summary>
        Protected Overrides Function CreateInstance() As DataTable
            Return New clsDtPosKit()
        End Function
#End Region

#Region "Runtime Setups"
        ''' <summary>
        ''' Looks columns up by name, using the same FieldName constants as InitClass; a name
        ''' missing from Columns leaves that field Nothing.
        ''' </summary>
        Friend Sub InitVars()
            m_dcPosKitID = Columns(FieldNamePosKitID)
            m_dcProductCode = Columns(FieldNameProductCode)
            m_dcPosKitDescription = Columns(FieldNamePosKitDescription)
            m_dcPosKitAltDescription = Columns(FieldNamePosKitAltDescription)
            m_dcPosKitStartDate = Columns(FieldNamePosKitStartDate)
            m_dcPosKitEndDate = Columns(FieldNamePosKitEndDate)
            m_dcPosKitDateDependent = Columns(FieldNamePosKitDateDependent)
            m_dcPosKitCost = Columns(FieldNamePosKitCost)
            m_dcPosKitAllowInterchange = Columns(FieldNamePosKitAllowInterchange)
            m_dcPosKitIsActive = Columns(FieldNamePosKitIsActive)
            m_dcPosKitCreated = Columns(FieldNamePosKitCreated)
            m_dcPosKitModified = Columns(FieldNamePosKitModified)
            m_dcPosKitForeColor = Columns(FieldNamePosKitForeColor)
            m_dcPosKitBackColor = Columns(FieldNamePosKitBackColor)
            m_dcPosKitSortOrder = Columns(FieldNamePosKitSortOrder)
        End Sub

        ''' <summary>
        ''' The Columns.Add order sets each column's ordinal, which AddPosKitRow relies on.
        ''' ProductCode, the start and end dates, both colours and PosKitSortOrder accept DBNull,
        ''' matching the Param helpers that turn Nothing into DBNull.
        ''' </summary>
        Private Sub InitClass()
            m_dcPosKitID = New DataColumn(FieldNamePosKitID, GetType(Guid), Nothing, MappingType.Element)
            m_dcPosKitID.AllowDBNull = False
            Columns.Add(m_dcPosKitID)
            m_dcProductCode = New DataColumn(FieldNameProductCode, GetType(String), Nothing, MappingType.Element)
            m_dcProductCode.AllowDBNull = True
            Columns.Add(m_dcProductCode)
            m_dcPosKitDescription = New DataColumn(FieldNamePosKitDescription, GetType(String), Nothing, MappingType.Element)
            m_dcPosKitDescription.AllowDBNull = False
            Columns.Add(m_dcPosKitDescription)
            m_dcPosKitAltDescription = New DataColumn(FieldNamePosKitAltDescription, GetType(String), Nothing, MappingType.Element)
            m_dcPosKitAltDescription.AllowDBNull = False
            Columns.Add(m_dcPosKitAltDescription)
            m_dcPosKitStartDate = New DataColumn(FieldNamePosKitStartDate, GetType(Date), Nothing, MappingType.Element)
            m_dcPosKitStartDate.AllowDBNull = True
            Columns.Add(m_dcPosKitStartDate)
            m_dcPosKitEndDate = New DataColumn(FieldNamePosKitEndDate, GetType(Date), Nothing, MappingType.Element)
            m_dcPosKitEndDate.AllowDBNull = True
            Columns.Add(m_dcPosKitEndDate)
            m_dcPosKitDateDependent = New DataColumn(FieldNamePosKitDateDependent, GetType(Boolean), Nothing, MappingType.Element)
            m_dcPosKitDateDependent.AllowDBNull = False
            Columns.Add(m_dcPosKitDateDependent)
            m_dcPosKitCost = New DataColumn(FieldNamePosKitCost, GetType(Decimal), Nothing, MappingType.Element)
            m_dcPosKitCost.AllowDBNull = False
            Columns.Add(m_dcPosKitCost)
            m_dcPosKitAllowInterchange = New DataColumn(FieldNamePosKitAllowInterchange, GetType(Boolean), Nothing, MappingType.Element)
            m_dcPosKitAllowInterchange.AllowDBNull = False
            Columns.Add(m_dcPosKitAllowInterchange)
            m_dcPosKitIsActive = New DataColumn(FieldNamePosKitIsActive, GetType(Boolean), Nothing, MappingType.Element)
            m_dcPosKitIsActive.AllowDBNull = False
            Columns.Add(m_dcPosKitIsActive)
            m_dcPosKitCreated = New DataColumn(FieldNamePosKitCreated, GetType(Date), Nothing, MappingType.Element)
            m_dcPosKitCreated.AllowDBNull = False
            Columns.Add(m_dcPosKitCreated)
            m_dcPosKitModified = New DataColumn(FieldNamePosKitModified, GetType(Date), Nothing, MappingType.Element)
            m_dcPosKitModified.AllowDBNull = False
            Columns.Add(m_dcPosKitModified)
            m_dcPosKitForeColor = New DataColumn(FieldNamePosKitForeColor, GetType(String), Nothing, MappingType.Element)
            m_dcPosKitForeColor.AllowDBNull = True
            Columns.Add(m_dcPosKitForeColor)
            m_dcPosKitBackColor = New DataColumn(FieldNamePosKitBackColor, GetType(String), Nothing, MappingType.Element)
            m_dcPosKitBackColor.AllowDBNull = True
            Columns.Add(m_dcPosKitBackColor)
            m_dcPosKitSortOrder = New DataColumn(FieldNamePosKitSortOrder, GetType(Integer), Nothing, MappingType.Element)
            m_dcPosKitSortOrder.AllowDBNull = True
            Columns.Add(m_dcPosKitSortOrder)
        End Sub
#End Region

        ''' <summary>
        ''' Returns a detached typed row carrying the column defaults; it is not in Rows until
        ''' passed to AddPosKitRow.
        ''' </summary>
        Public Function NewPosKitRow() As clsDrPosKit
            Return CType(NewRow, clsDrPosKit)
        End Function

        ''' <summary>
        ''' Every row this table creates, including those from NewRow and ImportRow, goes through
        ''' this builder, which is why casts to clsDrPosKit elsewhere hold.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            Return New clsDrPosKit(builder)
        End Function
        ''' <summary>
        ''' DataTable.Select uses the row type to allocate its result array, which lets
        ''' LookupDataTableFromTable cast that array to clsDrPosKit().
        ''' </summary>
        Protected Overrides Function GetRowType() As System.Type
            Return GetType(clsDrPosKit)
        End Function
        ''' <summary>
        ''' The base handler runs first, so untyped RowChanged subscribers are notified before typed
        ''' ones. The null check skips building the event arguments when nobody has subscribed.
        ''' </summary>
        Protected Overrides Sub OnRowChanged(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            If (Not (PosKitRowChangedEvent) Is Nothing) Then
                RaiseEvent PosKitRowChanged(Me, New clsDtPosKitRowChangeEventArgs(CType(e.Row, clsDrPosKit), e.Action))
            End If
        End Sub

        ''' <summary>
        ''' Same pattern as OnRowChanged: base RowChanging handlers run first, and an exception
        ''' thrown by a typed handler still propagates and can cancel the change.
        ''' </summary>
        Protected Overrides Sub OnRowChanging(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            If (Not (PosKitRowChangingEvent) Is Nothing) Then
                RaiseEvent PosKitRowChanging(Me, New clsDtPosKitRowChangeEventArgs(CType(e.Row, clsDrPosKit), e.Action))
            End If
        End Sub
    End Class


#Region "Helper functions"
    ''' <summary>
    ''' Filters rows already loaded in dtTable instead of querying the database. Each parameter
    ''' becomes a "column = literal" condition, the conditions are joined with AND, and the matching
    ''' rows are copied into a new table, leaving dtTable unchanged. For example,
    ''' ParamProductCode("AB") and ParamPosKitIsActive(True) give ProductCode = 'AB' AND
    ''' PosKitIsActive = 'True'.
    ''' </summary>
    Friend Shared Function LookupDataTableFromTable(ByVal dtTable As clsDtPosKit, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosKit
        Using trace As New TraceObject()

            Dim Conditions As New List(Of String)
            Dim param As SqlParameter
            Dim adrSelected() As clsDrPosKit
            Dim adrItem As clsDrPosKit

            Dim dtFilter As clsDtPosKit

            Try
                ' Create filter data table
                dtFilter = New clsDtPosKit()

                ' Condition parameters
                For Each param In aspParams
                    ' The leading "@" is required because Substring(1) strips it to obtain the
                    ' column name; for example "@PosKitID" filters on PosKitID.
                    If Not param.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & param.ParameterName)
                    ElseIf TypeOf param.Value Is String Then
                        ' Doubling single quotes keeps the value inside the string literal; a
                        ' value of O'Neil becomes ProductCode = 'O''Neil'.
                        Conditions.Add(param.ParameterName.Substring(1) & " = '" & CStr(param.Value).Replace("'", "''") & "'")
                    ElseIf TypeOf param.Value Is Boolean Then
                        ' Booleans are tested before IsNumeric because VB's IsNumeric returns True
                        ' for a Boolean. CStr yields "True" or "False", which the filter converts
                        ' to the Boolean column's type.
                        Conditions.Add(param.ParameterName.Substring(1) & " = '" & CStr(CBool(param.Value)) & "'")
                    ElseIf TypeOf param.Value Is Date Then
                        ' The invariant culture and the seven-digit fraction write the full tick
                        ' precision between # delimiters, so a stored DateTime matches only if it
                        ' is exactly equal.
                        Conditions.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.DateTimeFormat, param.ParameterName.Substring(1) & " = #{0:yyyy-MM-dd HH:mm:ss.fffffff}#", param.Value))
                    ElseIf IsNumeric(param.Value) Then
                        ' The invariant number format always uses "." as the decimal separator;
                        ' for example 12.5 becomes PosKitCost = 12.5 whatever the thread culture.
                        ' Strings never reach this branch because they are handled first.
                        Conditions.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.NumberFormat, param.ParameterName.Substring(1) & " = {0}", param.Value))
                    ElseIf TypeOf param.Value Is Guid Then
                        ' The Guid is written as a quoted string, which the filter converts to the
                        ' Guid column type for comparison.
                        Conditions.Add(param.ParameterName.Substring(1) & " = '" & param.Value.ToString() & "'")
                    Else
                        ' A DBNull value, as produced by a Param helper given Nothing, ends up
                        ' here and throws, so this lookup cannot match null columns. A value of
                        ' Nothing fails at GetType instead; both failures are wrapped by the Catch
                        ' below.
                        Throw New ApplicationException("Cannot select by data type '" & param.Value.GetType().ToString() & "' on field [" & param.ParameterName.Substring(1) & "]")
                    End If
                Next

                ' Filter the data table
                adrSelected = CType(dtTable.Select(String.Join(" AND ", Conditions.ToArray)), clsDrPosKit())
                ' With no parameters the joined filter is an empty string, and Select then returns
                ' every row, so the copy holds the whole table.
                If Not adrSelected Is Nothing Then
                    For Each adrItem In adrSelected
                        ' ImportRow copies the values and the row state into dtFilter; both tables
                        ' are clsDtPosKit, so the columns match by name.
                        dtFilter.ImportRow(adrItem)
                    Next
                End If

            Catch exThreadAbort As System.Threading.ThreadAbortException
                ' A thread abort is rethrown unchanged so it is not wrapped in an
                ' ApplicationException.
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                ' Both validation errors from the loop and filter-syntax errors from Select are
                ' logged and rewrapped here, with the original kept as the inner exception.
                Throw New ApplicationException("clsDbPosKit.LookupDataTableFromTable: Error filtering data in table ""PosKit"": " & ex.Message, ex)
            End Try

            ' When no row matches, the result is an empty table that still has the full schema.
            Return dtFilter
        End Using
    End Function

    Friend Shared Function ParamPosKitID( _
                            ByVal guidPosKitID As Guid _
                            ) As SqlParameter

        ' PosKitID cannot be null, so the Guid is passed straight through without a DBNull check.
        Return New SqlParameter With {
               .ParameterName = "@PosKitID",
               .SqlDbType = SqlDbType.UniqueIdentifier,
               .Value = guidPosKitID
           }
    End Function

    Friend Shared Function ParamProductCode( _
                            ByVal strProductCode As String _
                            ) As SqlParameter

        Dim param As New SqlParameter

        param.ParameterName = "@ProductCode"
        param.SqlDbType = SqlDbType.VarChar
        ' Only Nothing becomes DBNull; an empty string is sent as an empty string.
        If strProductCode Is Nothing Then
            param.Value = DBNull.Value
        Else
            param.Value = strProductCode
        End If

        Return param
    End Function

    Friend Shared Function LikeParamProductCode( _
                           ByVal strProductCode As String _
                           ) As SqlParameter

        ' Builds a contains-match pattern for LIKE. "[" is escaped first so the brackets added for
        ' "%" and "_" are not escaped again; for example a_b% becomes a[_]b[%] and is sent as
        ' %a[_]b[%]%. A Nothing argument throws at the first Replace.
        Return New SqlParameter With {
               .ParameterName = "@ProductCode",
               .SqlDbType = SqlDbType.VarChar,
               .Value = "%" & strProductCode.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"
           }
    End Function


    Friend Shared Function ParamPosKitDescription( _
                            ByVal strPosKitDescription As String _
                            ) As SqlParameter

        ' No DBNull mapping is done here, matching the description column that does not allow
        ' nulls.
        Return New SqlParameter With {
               .ParameterName = "@PosKitDescription",
               .SqlDbType = SqlDbType.NVarChar,
               .Value = strPosKitDescription
           }
    End Function

    Friend Shared Function LikeParamPosKitDescription( _
                           ByVal strPosKitDescription As String _
                           ) As SqlParameter

        ' Uses the same escaping as LikeParamProductCode but with NVarChar, so Unicode text in the
        ' pattern is preserved.
        Return New SqlParameter With {
               .ParameterName = "@PosKitDescription",
               .SqlDbType = SqlDbType.NVarChar,
               .Value = "%" & strPosKitDescription.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"
           }
    End Function


    Friend Shared Function ParamPosKitAltDescription( _
                            ByVal strPosKitAltDescription As String _
                            ) As SqlParameter

        ' Same as ParamPosKitDescription for the alternate description, which is likewise declared
        ' non-nullable.
        Return New SqlParameter With {
               .ParameterName = "@PosKitAltDescription",
               .SqlDbType = SqlDbType.NVarChar,
               .Value = strPosKitAltDescription
           }
    End Function

    Friend Shared Function LikeParamPosKitAltDescription( _
                           ByVal strPosKitAltDescription As String _
                           ) As SqlParameter

        Return New SqlParameter With {
               .ParameterName = "@PosKitAltDescription",
               .SqlDbType = SqlDbType.NVarChar,
               .Value = "%" & strPosKitAltDescription.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"
           }
    End Function


    ''' <summary>
    ''' A nullable Date lets callers send a database null; HasValue False is sent as DBNull.
    ''' </summary>
    Friend Shared Function ParamPosKitStartDate( _
                            ByVal dtPosKitStartDate As Date? _
                            ) As SqlParameter

        Dim param As New SqlParameter

        param.ParameterName = "@PosKitStartDate"
        param.SqlDbType = SqlDbType.DateTime
        If dtPosKitStartDate Is Nothing Then
            param.Value = DBNull.Value
        Else
            param.Value = dtPosKitStartDate
        End If

        Return param
    End Function

    ''' <summary>
    ''' Same null handling as ParamPosKitStartDate, for the end date.
    ''' </summary>
    Friend Shared Function ParamPosKitEndDate( _
                            ByVal dtPosKitEndDate As Date? _
                            ) As SqlParameter

        Dim param As New SqlParameter

        param.ParameterName = "@PosKitEndDate"
        param.SqlDbType = SqlDbType.DateTime
        If dtPosKitEndDate Is Nothing Then
            param.Value = DBNull.Value
        Else
            param.Value = dtPosKitEndDate
        End If

        Return param
    End Function

    ''' <summary>
    ''' Non-nullable Boolean sent as a bit, matching the column's AllowDBNull = False.
    ''' </summary>
    Friend Shared Function ParamPosKitDateDependent( _
                            ByVal blnPosKitDateDependent As Boolean _
                            ) As SqlParameter

        Return New SqlParameter With {
               .ParameterName = "@PosKitDateDependent",
               .SqlDbType = SqlDbType.Bit,
               .Value = blnPosKitDateDependent
           }
    End Function

    Friend Shared Function ParamPosKitCost( _
                            ByVal decPosKitCost As Decimal _
                            ) As SqlParameter

        Return New SqlParameter With {
               .ParameterName = "@PosKitCost",
               .SqlDbType = SqlDbType.Decimal,
               .Value = decPosKitCost
           }
    End Function

    Friend Shared Function ParamPosKitAllowInterchange( _
                            ByVal blnPosKitAllowInterchange As Boolean _
                            ) As SqlParameter

        Return New SqlParameter With {
               .ParameterName = "@PosKitAllowInterchange",
               .SqlDbType = SqlDbType.Bit,
               .Value = blnPosKitAllowInterchange
           }
    End Function

    Friend Shared Function ParamPosKitIsActive( _
                            ByVal blnPosKitIsActive As Boolean _
                            ) As SqlParameter

        Return New SqlParameter With {
               .ParameterName = "@PosKitIsActive",
               .SqlDbType = SqlDbType.Bit,
               .Value = blnPosKitIsActive
           }
    End Function

    ''' <summary>
    ''' Created and Modified take a plain Date because both columns disallow nulls.
    ''' </summary>
    Friend Shared Function ParamPosKitCreated( _
                            ByVal dtPosKitCreated As Date _
                            ) As SqlParameter

        Return New SqlParameter With {
               .ParameterName = "@PosKitCreated",
               .SqlDbType = SqlDbType.DateTime,
               .Value = dtPosKitCreated
           }
    End Function

    Friend Shared Function ParamPosKitModified( _
                            ByVal dtPosKitModified As Date _
                            ) As SqlParameter

        Return New SqlParameter With {
               .ParameterName = "@PosKitModified",
               .SqlDbType = SqlDbType.DateTime,
               .Value = dtPosKitModified
           }
    End Function

    Friend Shared Function ParamPosKitForeColor( _
                            ByVal strPosKitForeColor As String _
                            ) As SqlParameter

        Dim param As New SqlParameter

        param.ParameterName = "@PosKitForeColor"
        ' The colour columns are sent as Char, not VarChar, so the server pads values to the
        ' column's fixed length.
        param.SqlDbType = SqlDbType.Char
        If strPosKitForeColor Is Nothing Then
            param.Value = DBNull.Value
        Else
            param.Value = strPosKitForeColor
        End If

        Return param
    End Function

    Friend Shared Function LikeParamPosKitForeColor( _
                           ByVal strPosKitForeColor As String _
                           ) As SqlParameter

        ' Escapes like the other LikeParam helpers; because the column is fixed-length Char,
        ' stored values carry trailing spaces that the trailing "%" still matches.
        Return New SqlParameter With {
               .ParameterName = "@PosKitForeColor",
               .SqlDbType = SqlDbType.Char,
               .Value = "%" & strPosKitForeColor.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"
           }
    End Function

    Friend Shared Function ParamPosKitBackColor( _
                            ByVal strPosKitBackColor As String _
                            ) As SqlParameter

        Dim param As New SqlParameter

        param.ParameterName = "@PosKitBackColor"
        param.SqlDbType = SqlDbType.Char
        If strPosKitBackColor Is Nothing Then
            param.Value = DBNull.Value
        Else
            param.Value = strPosKitBackColor
        End If

        Return param
    End Function

    Friend Shared Function LikeParamPosKitBackColor( _
                           ByVal strPosKitBackColor As String _
                           ) As SqlParameter

        Return New SqlParameter With {
               .ParameterName = "@PosKitBackColor",
               .SqlDbType = SqlDbType.Char,
               .Value = "%" & strPosKitBackColor.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"
           }
    End Function

    ''' <summary>
    ''' A nullable Integer maps HasValue False to DBNull, matching the nullable PosKitSortOrder
    ''' column.
    ''' </summary>
    Friend Shared Function ParamPosKitSortOrder( _
                            ByVal intPosKitSortOrder As Integer? _
                            ) As SqlParameter

        Dim param As New SqlParameter

        param.ParameterName = "@PosKitSortOrder"
        param.SqlDbType = SqlDbType.Int
        If intPosKitSortOrder Is Nothing Then
            param.Value = DBNull.Value
        Else
            param.Value = intPosKitSortOrder
        End If

        Return param
    End Function


#End Region

End Class 'clsDbPosKit
