' Defines the typed POSKit table (columns, row access, row creation, cloning) and, on the outer
' class, helpers that build one SqlParameter per column, plus two lookups that turn such
' parameters into a DataTable.Select filter over a table already in memory. A caller builds
' parameters with the Param functions. It then passes them to LookupDataRowFromTable for the first
' match, or to LookupDataTableFromTable for a copy of all matches. Each parameter name without its
' '@' must equal a column name. The column fields behind the ...Column properties are bound by
' InitVars, which the serialization constructor and Clone both call. CultureInfo supplies the
' invariant formatting for dates and numbers in the filters.
Imports System.Globalization
Partial Public NotInheritable Class clsDbPOSKit
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>
    Partial Public Class clsDtPOSKit
        Inherits Global.System.Data.TypedTableBase(Of clsDrPOSKit)

        ''' <summary>
        ''' Builds an empty table named POSKit; InitClass runs between BeginInit and EndInit, so the
        ''' table is in initialization mode while it is set up.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Me.TableName = "POSKit"
            Me.BeginInit()
            Me.InitClass()
            Me.EndInit()
        End Sub

        ''' <summary>
        ''' Copies table-level settings from another DataTable, not its columns or rows.
        ''' CaseSensitive, Locale and Namespace are copied only when they differ from the owning
        ''' DataSet's, so values that merely match the DataSet stay inherited. The source must
        ''' belong to a DataSet: table.DataSet is read without a check, and a table with none throws
        ''' NullReferenceException here.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Friend Sub New(ByVal table As Global.System.Data.DataTable)
            MyBase.New()
            Me.TableName = table.TableName
            If (table.CaseSensitive <> table.DataSet.CaseSensitive) Then
                Me.CaseSensitive = table.CaseSensitive
            End If
            ' Locales are compared by name through ToString, so two CultureInfo objects for the
            ' same culture count as equal and nothing is copied.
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
        ''' Deserialization path: the base constructor restores schema and data from info. InitVars
        ''' then binds the typed column fields to the restored columns. Without that call the fields
        ''' stay Nothing, because InitClass does not run on this path.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
            Me.InitVars()
        End Sub

        ''' <summary>
        ''' This and every ...Column property below return the field that InitVars resolves by
        ''' column name, so callers can address a column without repeating its name string.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Public ReadOnly Property POSKitIDColumn() As Global.System.Data.DataColumn
            Get
                Return Me.m_dcPOSKitID
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Public ReadOnly Property ProductCodeColumn() As Global.System.Data.DataColumn
            Get
                Return Me.m_dcProductCode
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Public ReadOnly Property POSKitDescriptionColumn() As Global.System.Data.DataColumn
            Get
                Return Me.m_dcPOSKitDescription
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Public ReadOnly Property POSKitAltDescriptionColumn() As Global.System.Data.DataColumn
            Get
                Return Me.m_dcPOSKitAltDescription
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Public ReadOnly Property POSKitStartDateColumn() As Global.System.Data.DataColumn
            Get
                Return Me.m_dcPOSKitStartDate
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Public ReadOnly Property POSKitEndDateColumn() As Global.System.Data.DataColumn
            Get
                Return Me.m_dcPOSKitEndDate
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Public ReadOnly Property POSKitDateDependentColumn() As Global.System.Data.DataColumn
            Get
                Return Me.m_dcPOSKitDateDependent
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Public ReadOnly Property POSKitCostColumn() As Global.System.Data.DataColumn
            Get
                Return Me.m_dcPOSKitCost
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Public ReadOnly Property POSKitAllowInterchangeColumn() As Global.System.Data.DataColumn
            Get
                Return Me.m_dcPOSKitAllowInterchange
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Public ReadOnly Property POSKitIsActiveColumn() As Global.System.Data.DataColumn
            Get
                Return Me.m_dcPOSKitIsActive
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Public ReadOnly Property POSKitCreatedColumn() As Global.System.Data.DataColumn
            Get
                Return Me.m_dcPOSKitCreated
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Public ReadOnly Property POSKitModifiedColumn() As Global.System.Data.DataColumn
            Get
                Return Me.m_dcPOSKitModified
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Public ReadOnly Property PosKitForeColorColumn() As Global.System.Data.DataColumn
            Get
                Return Me.m_dcPosKitForeColor
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Public ReadOnly Property PosKitBackColorColumn() As Global.System.Data.DataColumn
            Get
                Return Me.m_dcPosKitBackColor
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Public ReadOnly Property PosKitSortOrderColumn() As Global.System.Data.DataColumn
            Get
                Return Me.m_dcPosKitSortOrder
            End Get
        End Property

        ''' <summary>
        ''' Equals Rows.Count, so rows in the Deleted state still count until AcceptChanges removes
        ''' them.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property

        ''' <summary>
        ''' Position is zero-based in Rows; an index outside 0 to Count - 1 throws from the
        ''' underlying collection.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Default Public ReadOnly Property Item(ByVal index As Integer) As clsDrPOSKit
            Get
                Return CType(Me.Rows(index), clsDrPOSKit)
            End Get
        End Property

        ''' <summary>
        ''' The row must come from this table's NewRow and must not already be attached; otherwise
        ''' Rows.Add throws.
        ''' </summary>
        Public Overloads Sub AddPOSKitRow(ByVal row As clsDrPOSKit)
            Me.Rows.Add(CType(row, Global.System.Data.DataRow))
        End Sub

        ''' <summary>
        ''' Creates a row through NewRow and fills it by position through ItemArray, so the argument
        ''' order must match the table's column order. A value of the wrong type for its column
        ''' throws on assignment, and then the row is not added.
        ''' </summary>
        Public Overloads Function AddPOSKitRow(ByVal POSKitID As Global.System.Guid, ByVal ProductCode As String, ByVal POSKitDescription As String, ByVal POSKitAltDescription As String, ByVal POSKitStartDate As Date, ByVal POSKitEndDate As Date, ByVal POSKitDateDependent As Boolean, ByVal POSKitCost As Decimal, ByVal POSKitAllowInterchange As Boolean, ByVal POSKitIsActive As Boolean, ByVal POSKitCreated As Date, ByVal POSKitModified As Date, ByVal PosKitForeColor As String, ByVal PosKitBackColor As String, ByVal PosKitSortOrder As Integer) As clsDrPOSKit
            Dim rowclsDrPOSKit As clsDrPOSKit = CType(Me.NewRow, clsDrPOSKit)
            ' Fifteen values in the same order as InitVars binds the columns: ID, product code,
            ' two descriptions, start and end dates, date-dependent flag, cost, interchange and
            ' active flags, created and modified stamps, two colours, sort order.
            Dim columnValuesArray() As Object = New Object() {POSKitID, ProductCode, POSKitDescription, POSKitAltDescription, POSKitStartDate, POSKitEndDate, POSKitDateDependent, POSKitCost, POSKitAllowInterchange, POSKitIsActive, POSKitCreated, POSKitModified, PosKitForeColor, PosKitBackColor, PosKitSortOrder}
            rowclsDrPOSKit.ItemArray = columnValuesArray
            ' The row is added only after all values are set, so constraint checks on Add see the
            ' complete row.
            Me.Rows.Add(rowclsDrPOSKit)
            Return rowclsDrPOSKit
        End Function

        ''' <summary>
        ''' Clone copies the schema without rows. The base creates the new instance through
        ''' CreateInstance, and InitVars then binds the clone's column fields to its own columns, so
        ''' its ...Column properties work.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Public Overrides Function Clone() As Global.System.Data.DataTable
            Dim cln As clsDtPOSKit = CType(MyBase.Clone, clsDtPOSKit)
            cln.InitVars()
            Return cln
        End Function

        ''' <summary>
        ''' The DataTable base calls this when it needs a fresh instance, as in Clone, so the copy
        ''' is a clsDtPOSKit; the CType in Clone depends on it.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
            Return New clsDtPOSKit()
        End Function

        ''' <summary>
        ''' Each column is found by its FieldName constant. If a name is not in Columns, the string
        ''' indexer returns Nothing, and the matching ...Column property then returns Nothing.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Friend Sub InitVars()
            Me.m_dcPOSKitID = MyBase.Columns(FieldNamePOSKitID)
            Me.m_dcProductCode = MyBase.Columns(FieldNameProductCode)
            Me.m_dcPOSKitDescription = MyBase.Columns(FieldNamePOSKitDescription)
            Me.m_dcPOSKitAltDescription = MyBase.Columns(FieldNamePOSKitAltDescription)
            Me.m_dcPOSKitStartDate = MyBase.Columns(FieldNamePOSKitStartDate)
            Me.m_dcPOSKitEndDate = MyBase.Columns(FieldNamePOSKitEndDate)
            Me.m_dcPOSKitDateDependent = MyBase.Columns(FieldNamePOSKitDateDependent)
            Me.m_dcPOSKitCost = MyBase.Columns(FieldNamePOSKitCost)
            Me.m_dcPOSKitAllowInterchange = MyBase.Columns(FieldNamePOSKitAllowInterchange)
            Me.m_dcPOSKitIsActive = MyBase.Columns(FieldNamePOSKitIsActive)
            Me.m_dcPOSKitCreated = MyBase.Columns(FieldNamePOSKitCreated)
            Me.m_dcPOSKitModified = MyBase.Columns(FieldNamePOSKitModified)
            Me.m_dcPosKitForeColor = MyBase.Columns(FieldNamePosKitForeColor)
            Me.m_dcPosKitBackColor = MyBase.Columns(FieldNamePosKitBackColor)
            Me.m_dcPosKitSortOrder = MyBase.Columns(FieldNamePosKitSortOrder)
        End Sub

    End Class

    ''' <summary>
    ''' Returns the first row of dtTable whose columns equal every parameter's value, or Nothing
    ''' when none match. Each parameter becomes a "Column = literal" term named after the parameter
    ''' without its '@'. The terms are joined with AND for DataTable.Select, so three parameters
    ''' give three terms and two ANDs. With no parameters the filter is empty; Select then matches
    ''' every row, and the first one comes back.
    ''' </summary>
    Friend Shared Function LookupDataRowFromTable(ByVal dtTable As clsDtPOSKit, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDrPOSKit

        ' The TraceObject is disposed on every exit from the Using block, including returns and
        ' thrown exceptions, and receives any caught exception through tot.Exception.
        Using tot As New TraceObject

            ' Terms are collected in parameter order, which is also their order in the filter
            ' text.
            Dim strFilter As New List(Of String)
            Try
                For Each spParam As SqlClient.SqlParameter In aspParams
                    ' Substring(1) later strips exactly one leading character, so @ProductCode
                    ' maps to column ProductCode. This guard throws when the '@' is missing, and
                    ' the catch below wraps that error.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' Order matters: String is tested before IsNumeric because IsNumeric also
                    ' accepts numeric-looking text, so a code such as 00123 keeps its quotes.
                    ' Embedded quotes are doubled, so a'b becomes 'a''b'. Dates use the invariant
                    ' pattern MM/dd/yyyy HH:mm:ss.fffffff. Numbers use the invariant '.'
                    ' separator, so a cost of 12.5 gives POSKitCost = 12.5 under any UI culture
                    ' instead of 12,5. Guids are quoted in their default hyphenated form.
                    If TypeOf (spParam.Value) Is String Then
                        'string value fields must be single-quoted in SQL
                        strFilter.Add(spParam.ParameterName.Substring(1) & " = '" & CStr(spParam.Value).Replace("'", "''") & "'")
                    ElseIf TypeOf (spParam.Value) Is Boolean Then
                        'boolean value fields must not be quoted in SQL
                        strFilter.Add(spParam.ParameterName.Substring(1) & " = " & CStr(CBool(spParam.Value)))
                    ElseIf TypeOf (spParam.Value) Is Date Then
                        'datetime values in the filter must be enclosed in # 
                        'date format must be American date style of mm/dd/yyyy 
                        strFilter.Add(String.Format(CultureInfo.InvariantCulture.DateTimeFormat, spParam.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", spParam.Value))
                    ElseIf IsNumeric(spParam.Value) Then
                        'numeric fields must not be quoted in SQL (we shouldn't have any auto increment values in the class, 
                        ' and if it's a foreign key reference the related's PK is Long... ergo there should be no auto-increment Integer values here).
                        strFilter.Add(String.Format(CultureInfo.InvariantCulture.NumberFormat, spParam.ParameterName.Substring(1) & " = {0}", spParam.Value))
                    ElseIf TypeOf (spParam.Value) Is Guid Then
                        'GUID fields in sql must be single quoted
                        strFilter.Add(spParam.ParameterName.Substring(1) & " = '" & spParam.Value.ToString() & "'")
                    Else
                        ' Any value not matched above ends here, including DBNull.Value. The Param
                        ' functions store DBNull for Nothing or unset nullable input, so such
                        ' parameters cannot be used in a lookup. The message names the .NET type
                        ' and the field.
                        Throw New ApplicationException("Cannot select by data type '" & spParam.Value.GetType.ToString & "' on field [" & spParam.ParameterName.Substring(1) & "]")
                    End If
                Next

                ' Select returns rows of this typed table, cast to clsDrPOSKit(). A column name
                ' that does not exist, or a literal that cannot convert to the column's type,
                ' throws here and is wrapped below.
                Dim adrResult() As clsDrPOSKit = CType(dtTable.Select(String.Join(" AND ", strFilter.ToArray)), clsDrPOSKit())


                ' An empty match gives Nothing rather than an exception, so callers must test the
                ' result before using it.
                If (adrResult Is Nothing) OrElse (adrResult.Length = 0) Then
                    Return Nothing
                End If

                ' Only the first match is returned. When the parameters do not single out one row,
                ' such as by POSKitID, the row that comes back depends on Select's default order.
                Return adrResult(0)

            Catch exThreadAbort As System.Threading.ThreadAbortException
                ' ThreadAbortException is caught before the general handler and rethrown
                ' untouched, so an abort is neither logged nor wrapped.
                Throw
            Catch ex As Exception
                ' Every other failure is logged and rewrapped, including the ApplicationExceptions
                ' raised above. Callers see one message prefixed with the method and table name,
                ' with the original as InnerException. For example, a missing '@' on ProductCode
                ' surfaces as the prefix followed by "Parameter name missing leading '@'.
                ' Parameter: ProductCode".
                tot.Exception(ex)
                Throw New ApplicationException("clsDbPOSKit.LookupDataRowFromTable: Error filtering data in table ""POSKit"": " & ex.Message, ex)
            End Try

        End Using
    End Function

    ''' <summary>
    ''' Uses the same filter rules as LookupDataRowFromTable, but copies every matching row into a
    ''' new, separate clsDtPOSKit and returns it. Zero matches give an empty table, not Nothing, and
    ''' dtTable itself is not changed.
    ''' </summary>
    Friend Shared Function LookupDataTableFromTable(ByVal dtTable As clsDtPOSKit, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtPOSKit

        Using tot As New TraceObject

            Dim strFilter As New List(Of String)
            Try

                ' Created before the loop with the schema from the parameterless constructor;
                ' ImportRow places the copied values into these same-named columns.
                Dim dtTableNew As New clsDtPOSKit

                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' The type dispatch matches the row lookup. Boolean values render through CStr
                    ' as True or False, which DataColumn expression syntax reads as boolean
                    ' literals without quotes.
                    If TypeOf (spParam.Value) Is String _
                    Then
                        'string value fields must be single-quoted in SQL
                        strFilter.Add(spParam.ParameterName.Substring(1) & " = '" & CStr(spParam.Value).Replace("'", "''") & "'")

                    ElseIf TypeOf (spParam.Value) Is Boolean Then
                        'boolean value fields must not be quoted in SQL
                        strFilter.Add(spParam.ParameterName.Substring(1) & " = " & CStr(CBool(spParam.Value)))

                    ElseIf TypeOf (spParam.Value) Is Date Then
                        'datetime values in the filter must be enclosed in # 
                        'date format must be American date style of mm/dd/yyyy 
                        strFilter.Add(String.Format(CultureInfo.InvariantCulture.DateTimeFormat, spParam.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", spParam.Value))
                    ElseIf IsNumeric(spParam.Value) Then
                        'numeric fields must not be quoted in SQL (we shouldn't have any auto increment values in the class, 
                        ' and if it's a foreign key reference the related's PK is Long... ergo there should be no auto-increment Integer values here).
                        strFilter.Add(String.Format(CultureInfo.InvariantCulture.NumberFormat, spParam.ParameterName.Substring(1) & " = {0}", spParam.Value))
                    ElseIf TypeOf (spParam.Value) Is Guid Then
                        'GUID fields in sql must be single quoted
                        strFilter.Add(spParam.ParameterName.Substring(1) & " = '" & spParam.Value.ToString() & "'")
                    Else
                        ' The messages match the row lookup's and are wrapped below in the same
                        ' way, but under this method's name.
                        Throw New ApplicationException("Cannot select by data type '" & spParam.Value.GetType.ToString & "' on field [" & spParam.ParameterName.Substring(1) & "]")
                    End If
                Next

                ' The filter text is built exactly as in the row lookup, so the same parameters
                ' select the same rows in both methods.
                Dim adrResult() As clsDrPOSKit = CType(dtTable.Select(String.Join(" AND ", strFilter.ToArray())), clsDrPOSKit())

                If Not (adrResult Is Nothing) Then
                    For Each drItem As clsDrPOSKit In adrResult
                        ' ImportRow copies both the values and the row state (Added, Modified,
                        ' Unchanged), so pending changes travel with the copy while the original
                        ' rows stay in dtTable.
                        dtTableNew.ImportRow(drItem)
                    Next
                End If


                Return dtTableNew

            Catch exThreadAbort As System.Threading.ThreadAbortException
                ' Aborts pass through unwrapped, as in the row lookup.
                Throw
            Catch ex As Exception
                ' Logged and wrapped under this method's name, so a caller can tell which lookup
                ' failed.
                tot.Exception(ex)
                Throw New ApplicationException("clsDbPOSKit.LookupDataTableFromTable: Error filtering data in table ""POSKit"": " & ex.Message, ex)
            End Try

        End Using

    End Function


    ''' <summary>
    ''' Builds the key parameter. The Guid argument is not nullable, so this is the only Param
    ''' function that never yields DBNull. Its boxed Guid takes the Guid branch of the lookups and
    ''' becomes a quoted, hyphenated literal.
    ''' </summary>
    Friend Shared Function ParamPOSKitID(ByVal guidPOSKitID As Guid) As SqlClient.SqlParameter
        Return New SqlClient.SqlParameter With {.ParameterName = "@POSKitID", .SqlDbType = SqlDbType.UniqueIdentifier, .Value = guidPOSKitID}
    End Function

    ''' <summary>
    ''' Nothing becomes DBNull.Value, which sends SQL NULL, while an empty string stays an empty
    ''' string. In a lookup, the DBNull form is rejected by the type check, and text takes the
    ''' String branch with its quotes doubled. VarChar is the non-Unicode type, unlike the NVarChar
    ''' descriptions.
    ''' </summary>
    Friend Shared Function ParamProductCode(ByVal strProductCode As String) As SqlClient.SqlParameter
        Dim spParam As New SqlClient.SqlParameter
        spParam.ParameterName = "@ProductCode"
        spParam.SqlDbType = SqlDbType.VarChar

        If (strProductCode Is Nothing) Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = strProductCode
        End If

        Return spParam
    End Function

    ''' <summary>
    ''' Builds a contains-pattern: the text is wrapped in % and each literal % is bracketed so it
    ''' matches itself, so 10% gives %10[%]%. There is no DBNull path, so Nothing input throws
    ''' NullReferenceException at Replace.
    ''' </summary>
    Friend Shared Function LikeParamProductCode(ByVal strProductCode As String) As SqlClient.SqlParameter
        Return New SqlClient.SqlParameter With {.ParameterName = "@ProductCode", .SqlDbType = SqlDbType.VarChar, .Value = "%" & strProductCode.Replace("%", "[%]") & "%"}
    End Function


    ''' <summary>
    ''' Uses the same Nothing-to-DBNull rule as ParamProductCode, typed NVarChar so Unicode text is
    ''' kept.
    ''' </summary>
    Friend Shared Function ParamPOSKitDescription(ByVal strPOSKitDescription As String) As SqlClient.SqlParameter
        Dim spParam As New SqlClient.SqlParameter
        spParam.ParameterName = "@POSKitDescription"
        spParam.SqlDbType = SqlDbType.NVarChar

        If (strPOSKitDescription Is Nothing) Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = strPOSKitDescription
        End If

        Return spParam
    End Function

    ''' <summary>
    ''' Uses the same wrapping and [%] escaping as LikeParamProductCode, so "50% off" becomes %50[%]
    ''' off%; Nothing input throws at Replace.
    ''' </summary>
    Friend Shared Function LikeParamPOSKitDescription(ByVal strPOSKitDescription As String) As SqlClient.SqlParameter
        Return New SqlClient.SqlParameter With {.ParameterName = "@POSKitDescription", .SqlDbType = SqlDbType.NVarChar, .Value = "%" & strPOSKitDescription.Replace("%", "[%]") & "%"}
    End Function


    ''' <summary>
    ''' Uses the same Nothing-to-DBNull rule and NVarChar type as the main description parameter.
    ''' </summary>
    Friend Shared Function ParamPOSKitAltDescription(ByVal strPOSKitAltDescription As String) As SqlClient.SqlParameter
        Dim spParam As New SqlClient.SqlParameter
        spParam.ParameterName = "@POSKitAltDescription"
        spParam.SqlDbType = SqlDbType.NVarChar

        If (strPOSKitAltDescription Is Nothing) Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = strPOSKitAltDescription
        End If

        Return spParam
    End Function

    ''' <summary>
    ''' Builds the same contains-pattern as the other Like functions, for the alternative
    ''' description.
    ''' </summary>
    Friend Shared Function LikeParamPOSKitAltDescription(ByVal strPOSKitAltDescription As String) As SqlClient.SqlParameter
        Return New SqlClient.SqlParameter With {.ParameterName = "@POSKitAltDescription", .SqlDbType = SqlDbType.NVarChar, .Value = "%" & strPOSKitAltDescription.Replace("%", "[%]") & "%"}
    End Function


    ''' <summary>
    ''' A Date? without a value becomes DBNull. With a value, assigning the nullable to Value boxes
    ''' the underlying Date, so the lookups' Date test matches and the value is written as a #
    ''' literal.
    ''' </summary>
    Friend Shared Function ParamPOSKitStartDate(ByVal dtPOSKitStartDate As Date?) As SqlClient.SqlParameter
        Dim spParam As New SqlClient.SqlParameter
        spParam.ParameterName = "@POSKitStartDate"
        spParam.SqlDbType = SqlDbType.DateTime

        If Not dtPOSKitStartDate.HasValue Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = dtPOSKitStartDate
        End If

        Return spParam
    End Function


    ''' <summary>
    ''' Follows the same nullable rule as ParamPOSKitStartDate, boxing to a plain Date when set.
    ''' </summary>
    Friend Shared Function ParamPOSKitEndDate(ByVal dtPOSKitEndDate As Date?) As SqlClient.SqlParameter
        Dim spParam As New SqlClient.SqlParameter
        spParam.ParameterName = "@POSKitEndDate"
        spParam.SqlDbType = SqlDbType.DateTime

        If Not dtPOSKitEndDate.HasValue Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = dtPOSKitEndDate
        End If

        Return spParam
    End Function


    ''' <summary>
    ''' A set value boxes to a plain Boolean, which the lookups write unquoted as True or False; an
    ''' unset value gives DBNull, which they reject.
    ''' </summary>
    Friend Shared Function ParamPOSKitDateDependent(ByVal blnPOSKitDateDependent As Boolean?) As SqlClient.SqlParameter
        Dim spParam As New SqlClient.SqlParameter
        spParam.ParameterName = "@POSKitDateDependent"
        spParam.SqlDbType = SqlDbType.Bit

        If Not blnPOSKitDateDependent.HasValue Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = blnPOSKitDateDependent
        End If

        Return spParam
    End Function


    ''' <summary>
    ''' A set Decimal passes IsNumeric and is written with the invariant '.' separator, keeping its
    ''' scale, so 12.50 is written as 12.50; unset gives DBNull.
    ''' </summary>
    Friend Shared Function ParamPOSKitCost(ByVal decPOSKitCost As Decimal?) As SqlClient.SqlParameter
        Dim spParam As New SqlClient.SqlParameter
        spParam.ParameterName = "@POSKitCost"
        spParam.SqlDbType = SqlDbType.Decimal

        If Not decPOSKitCost.HasValue Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = decPOSKitCost
        End If

        Return spParam
    End Function


    ''' <summary>
    ''' Follows the same Bit rule as ParamPOSKitDateDependent: unset becomes DBNull, set becomes a
    ''' plain Boolean.
    ''' </summary>
    Friend Shared Function ParamPOSKitAllowInterchange(ByVal blnPOSKitAllowInterchange As Boolean?) As SqlClient.SqlParameter
        Dim spParam As New SqlClient.SqlParameter
        spParam.ParameterName = "@POSKitAllowInterchange"
        spParam.SqlDbType = SqlDbType.Bit

        If Not blnPOSKitAllowInterchange.HasValue Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = blnPOSKitAllowInterchange
        End If

        Return spParam
    End Function


    ''' <summary>
    ''' Follows the same Bit rule; a set value lets a lookup filter on POSKitIsActive = True or
    ''' False.
    ''' </summary>
    Friend Shared Function ParamPOSKitIsActive(ByVal blnPOSKitIsActive As Boolean?) As SqlClient.SqlParameter
        Dim spParam As New SqlClient.SqlParameter
        spParam.ParameterName = "@POSKitIsActive"
        spParam.SqlDbType = SqlDbType.Bit

        If Not blnPOSKitIsActive.HasValue Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = blnPOSKitIsActive
        End If

        Return spParam
    End Function


    ''' <summary>
    ''' Follows the same nullable Date rule as the start and end dates, typed DateTime.
    ''' </summary>
    Friend Shared Function ParamPOSKitCreated(ByVal dtPOSKitCreated As Date?) As SqlClient.SqlParameter
        Dim spParam As New SqlClient.SqlParameter
        spParam.ParameterName = "@POSKitCreated"
        spParam.SqlDbType = SqlDbType.DateTime

        If Not dtPOSKitCreated.HasValue Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = dtPOSKitCreated
        End If

        Return spParam
    End Function


    ''' <summary>
    ''' Follows the same nullable Date rule, typed DateTime.
    ''' </summary>
    Friend Shared Function ParamPOSKitModified(ByVal dtPOSKitModified As Date?) As SqlClient.SqlParameter
        Dim spParam As New SqlClient.SqlParameter
        spParam.ParameterName = "@POSKitModified"
        spParam.SqlDbType = SqlDbType.DateTime

        If Not dtPOSKitModified.HasValue Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = dtPOSKitModified
        End If

        Return spParam
    End Function


    ''' <summary>
    ''' Typed Char, a fixed-length type, unlike the VarChar and NVarChar text parameters; Nothing
    ''' becomes DBNull.
    ''' </summary>
    Friend Shared Function ParamPosKitForeColor(ByVal strPosKitForeColor As String) As SqlClient.SqlParameter
        Dim spParam As New SqlClient.SqlParameter
        spParam.ParameterName = "@PosKitForeColor"
        spParam.SqlDbType = SqlDbType.Char

        If (strPosKitForeColor Is Nothing) Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = strPosKitForeColor
        End If

        Return spParam
    End Function

    ''' <summary>
    ''' Builds the same contains-pattern with [%] escaping and keeps the Char type; Nothing input
    ''' throws at Replace.
    ''' </summary>
    Friend Shared Function LikeParamPosKitForeColor(ByVal strPosKitForeColor As String) As SqlClient.SqlParameter
        Return New SqlClient.SqlParameter With {.ParameterName = "@PosKitForeColor", .SqlDbType = SqlDbType.Char, .Value = "%" & strPosKitForeColor.Replace("%", "[%]") & "%"}
    End Function


    ''' <summary>
    ''' Follows the same Char typing and Nothing-to-DBNull rule as ParamPosKitForeColor.
    ''' </summary>
    Friend Shared Function ParamPosKitBackColor(ByVal strPosKitBackColor As String) As SqlClient.SqlParameter
        Dim spParam As New SqlClient.SqlParameter
        spParam.ParameterName = "@PosKitBackColor"
        spParam.SqlDbType = SqlDbType.Char

        If (strPosKitBackColor Is Nothing) Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = strPosKitBackColor
        End If

        Return spParam
    End Function

    ''' <summary>
    ''' Builds the same contains-pattern as LikeParamPosKitForeColor, for the back colour.
    ''' </summary>
    Friend Shared Function LikeParamPosKitBackColor(ByVal strPosKitBackColor As String) As SqlClient.SqlParameter
        Return New SqlClient.SqlParameter With {.ParameterName = "@PosKitBackColor", .SqlDbType = SqlDbType.Char, .Value = "%" & strPosKitBackColor.Replace("%", "[%]") & "%"}
    End Function


    ''' <summary>
    ''' A set value boxes to Integer, which passes IsNumeric and is written unquoted, so 3 gives
    ''' PosKitSortOrder = 3; unset gives DBNull.
    ''' </summary>
    Friend Shared Function ParamPosKitSortOrder(ByVal intPosKitSortOrder As Integer?) As SqlClient.SqlParameter
        Dim spParam As New SqlClient.SqlParameter
        spParam.ParameterName = "@PosKitSortOrder"
        spParam.SqlDbType = SqlDbType.Int

        If Not intPosKitSortOrder.HasValue Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = intPosKitSortOrder
        End If

        Return spParam
    End Function

End Class
