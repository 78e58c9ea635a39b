Option Explicit On
Option Strict On
Imports System.Data.SqlClient
Imports System.Runtime.Serialization

Partial Public NotInheritable Class clsDbPosPriceBreak

#Region "Data table"

    Partial Public Class clsDtPosPriceBreak
        Inherits TypedTableBase(Of clsDrPosPriceBreak)

        ''' <summary>
        ''' Cached column references that the Column properties return; InitVars fills them by
        ''' looking up the field-name constants, so they point at whichever columns the table holds
        ''' when it runs.
        ''' </summary>
        Private m_dcPriceBreakID As DataColumn
        Private m_dcName As DataColumn
        Private m_dcCategoryID As DataColumn
        Private m_dcTypeID As DataColumn
        Private m_dcLocationID As DataColumn
        Private m_dcGrade As DataColumn
        Private m_dcPackage As DataColumn
        Private m_dcShelfSize As DataColumn
        Private m_dcStartDate As DataColumn
        Private m_dcEndDate As DataColumn
        Private m_dcAvailableDays As DataColumn
        Private m_dcActive As DataColumn

        Public Sub New()
            ' The same name the Fill methods pass to SqlDataAdapter.Fill, so an adapter filling a
            ' DataSet that already holds this table loads rows into it rather than into a new
            ' untyped table.
            Me.TableName = "PosPriceBreak"
            ' BeginInit/EndInit let the columns and constraints added by InitClass be completed
            ' together at EndInit.
            Me.BeginInit()
            Me.InitClass()
            Me.EndInit()
        End Sub

        ''' <summary>
        ''' Requires the table to belong to a DataSet. CaseSensitive, Locale and Namespace are
        ''' copied only when they differ from the DataSet's, so values inherited from the DataSet
        ''' are not pinned on this table.
        ''' </summary>
        Friend Sub New(ByVal table As DataTable)
            ' Reads table.DataSet three times below, so a table without a DataSet fails here with
            ' a NullReferenceException before any setting is copied.
            Me.TableName = table.TableName
            If table.CaseSensitive <> table.DataSet.CaseSensitive Then
                Me.CaseSensitive = table.CaseSensitive
            End If
            ' Locales are compared by their ToString names, so two CultureInfo objects for the
            ' same culture count as equal and leave Locale untouched.
            If table.Locale.ToString <> table.DataSet.Locale.ToString Then
                Me.Locale = table.Locale
            End If
            If table.Namespace <> table.DataSet.Namespace Then
                Me.Namespace = table.Namespace
            End If
            ' Prefix and MinimumCapacity are copied as they stand; only table-level settings are
            ' taken from table, not its columns or rows.
            Me.Prefix = table.Prefix
            Me.MinimumCapacity = table.MinimumCapacity
        End Sub

        ''' <summary>
        ''' Base deserialization recreates the columns. InitVars then rebinds the column fields,
        ''' which would otherwise return Nothing.
        ''' </summary>
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
            InitVars()
        End Sub

        Public ReadOnly Property PriceBreakIDColumn() As DataColumn
            Get
                Return m_dcPriceBreakID
            End Get
        End Property

        Public ReadOnly Property NameColumn() As DataColumn
            Get
                Return m_dcName
            End Get
        End Property

        Public ReadOnly Property CategoryIDColumn() As DataColumn
            Get
                Return m_dcCategoryID
            End Get
        End Property

        Public ReadOnly Property TypeIDColumn() As DataColumn
            Get
                Return m_dcTypeID
            End Get
        End Property

        Public ReadOnly Property LocationIDColumn() As DataColumn
            Get
                Return m_dcLocationID
            End Get
        End Property

        Public ReadOnly Property GradeColumn() As DataColumn
            Get
                Return m_dcGrade
            End Get
        End Property

        Public ReadOnly Property PackageColumn() As DataColumn
            Get
                Return m_dcPackage
            End Get
        End Property

        Public ReadOnly Property ShelfSizeColumn() As DataColumn
            Get
                Return m_dcShelfSize
            End Get
        End Property

        Public ReadOnly Property StartDateColumn() As DataColumn
            Get
                Return m_dcStartDate
            End Get
        End Property

        Public ReadOnly Property EndDateColumn() As DataColumn
            Get
                Return m_dcEndDate
            End Get
        End Property

        Public ReadOnly Property AvailableDaysColumn() As DataColumn
            Get
                Return m_dcAvailableDays
            End Get
        End Property

        Public ReadOnly Property ActiveColumn() As DataColumn
            Get
                Return m_dcActive
            End Get
        End Property

        ''' <summary>
        ''' Rows.Count includes rows marked Deleted until AcceptChanges removes them, so this can
        ''' exceed the number of live rows.
        ''' </summary>
        Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property

        ''' <summary>
        ''' Zero-based over Rows, so deleted but unaccepted rows keep their positions; an index
        ''' outside 0 to Count - 1 throws from the Rows collection.
        ''' </summary>
        Public Default ReadOnly Property Item(ByVal index As Integer) As clsDrPosPriceBreak
            Get
                Return DirectCast(Me.Rows(index), clsDrPosPriceBreak)
            End Get
        End Property

        Public Event PosPriceBreakRowChanging As PosPriceBreakRowChangeEventHandler

        Public Event PosPriceBreakRowChanged As PosPriceBreakRowChangeEventHandler

        Public Event PosPriceBreakRowDeleting As PosPriceBreakRowChangeEventHandler

        Public Event PosPriceBreakRowDeleted As PosPriceBreakRowChangeEventHandler

        ''' <summary>
        ''' The row should come from this table's NewRow and not have been added yet; Rows.Add
        ''' throws for a row that already belongs to a table.
        ''' </summary>
        Public Overloads Sub AddPosPriceBreakRow(ByVal row As clsDrPosPriceBreak)
            Me.Rows.Add(row)
        End Sub

        Public Overloads Function AddPosPriceBreakRow(ByVal PriceBreakID As System.Guid, ByVal Name As String, ByVal CategoryID As Integer, ByVal TypeID As Integer, ByVal LocationID As Integer, ByVal Grade As String, ByVal Package As String, ByVal ShelfSize As Integer, ByVal StartDate As Date, ByVal EndDate As Date, ByVal AvailableDays As String, ByVal Active As Boolean) As clsDrPosPriceBreak
            ' NewRow gives a detached row with this table's columns and defaults; it joins Rows
            ' only at the Add below.
            Dim rowClsDtPosPriceBreak As clsDrPosPriceBreak = DirectCast(Me.NewRow, clsDrPosPriceBreak)
            ' ItemArray is positional, so this order must match the column order of the table.
            Dim columnValuesArray() As Object = New Object() {PriceBreakID, Name, CategoryID, TypeID, LocationID, Grade, Package, ShelfSize, StartDate, EndDate, AvailableDays, Active}
            ' Each element is converted to its column's DataType, so a value that cannot be
            ' converted throws here and the row is never added.
            rowClsDtPosPriceBreak.ItemArray = columnValuesArray
            ' After Add the row's RowState is Added, and the same instance is returned so the
            ' caller can keep editing it.
            Me.Rows.Add(rowClsDtPosPriceBreak)
            Return rowClsDtPosPriceBreak
        End Function

        Public Overrides Function Clone() As DataTable
            ' InitVars points the clone's column properties at the clone's own columns.
            Dim cln As clsDtPosPriceBreak = CType(MyBase.Clone, clsDtPosPriceBreak)
            cln.InitVars()
            Return cln
        End Function

        ''' <summary>
        ''' DataTable.Clone builds the copy through CreateInstance, so this override makes the copy
        ''' a clsDtPosPriceBreak and lets the CType in Clone succeed; the copy has the schema but no
        ''' rows.
        ''' </summary>
        Protected Overrides Function CreateInstance() As DataTable
            Return New clsDtPosPriceBreak()
        End Function

        ''' <summary>
        ''' Columns are looked up by their field-name constants; a name absent from the table leaves
        ''' the matching column property Nothing.
        ''' </summary>
        Friend Sub InitVars()
            ' Columns(name) finds columns by name, and an absent name gives Nothing instead of
            ' throwing.
            m_dcPriceBreakID = MyBase.Columns(FieldNamePriceBreakID)
            m_dcName = MyBase.Columns(FieldNameName)
            m_dcCategoryID = MyBase.Columns(FieldNameCategoryID)
            m_dcTypeID = MyBase.Columns(FieldNameTypeID)
            m_dcLocationID = MyBase.Columns(FieldNameLocationID)
            m_dcGrade = MyBase.Columns(FieldNameGrade)
            m_dcPackage = MyBase.Columns(FieldNamePackage)
            m_dcShelfSize = MyBase.Columns(FieldNameShelfSize)
            m_dcStartDate = MyBase.Columns(FieldNameStartDate)
            m_dcEndDate = MyBase.Columns(FieldNameEndDate)
            m_dcAvailableDays = MyBase.Columns(FieldNameAvailableDays)
            m_dcActive = MyBase.Columns(FieldNameActive)
        End Sub

    End Class

#End Region

#Region "Data access methods"

    ''' <summary>
    ''' Runs on the caller's connection inside stTransaction. The connection must already be open,
    ''' and the transaction must belong to it, so the delete commits or rolls back with the caller's
    ''' other work.
    ''' </summary>
    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter)
        Using tpTracing As New TraceObject
            Try
                ' build sql
                Dim strSql As String
                Dim lstWhere As New List(Of String)
                ' Each parameter becomes one "[column] = @name" condition; for example
                ' ParamCategoryID(4) and ParamActive(True) give "DELETE FROM [PosPriceBreak] WHERE
                ' [CategoryID] = @CategoryID AND [Active] = @Active".
                strSql = "DELETE FROM [PosPriceBreak]"
                ' build where clause based on supplied parameters
                For Each spCurrent As SqlParameter In aspParams
                    ' StartsWith is the only check on the name before the part after "@" is placed
                    ' between brackets as the column name.
                    If Not spCurrent.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrent.ParameterName)
                    Else
                        ' Trim removes '@' from both ends of the name to form the bracketed column
                        ' name.
                        lstWhere.Add("[" & spCurrent.ParameterName.Trim("@"c) & "] = " & spCurrent.ParameterName)
                    End If
                Next
                ' Zero parameters skip the WHERE clause here, so the statement deletes the whole
                ' table.
                If lstWhere.Count > 0 Then
                    strSql &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If
                ' delete data
                Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    ' Sixty seconds, double the SqlCommand default of 30, so large deletes are not
                    ' cut short.
                    scCommand.CommandTimeout = 60
                    ' The values come from the same parameter objects whose names built the WHERE
                    ' text, so each placeholder has a matching parameter; these instances now
                    ' belong to this command's collection.
                    scCommand.Parameters.AddRange(aspParams)
                    ' The affected-row count is discarded, so a filter that matches nothing
                    ' completes silently.
                    scCommand.ExecuteNonQuery()
                End Using
            Catch x As Threading.ThreadAbortException
                ' Logged and rethrown unchanged, so the abort is not wrapped as an
                ' ApplicationException by the general handler below.
                tpTracing.Exception(x)
                Throw
            Catch x As Exception
                ' Every other failure, including the missing-"@" check above, reaches the caller
                ' as an ApplicationException that keeps the original as InnerException.
                tpTracing.Exception(x)
                Throw New ApplicationException("clsDbPosPriceBreak.Delete: Error deleting data from table ""PosPriceBreak"": " & x.Message, x)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Filters the in-memory table with a DataTable.Select expression built from the parameters and
    ''' returns only the first match, or Nothing when none match. With no parameters the filter is
    ''' empty, so the first row of the table is returned.
    ''' </summary>
    Friend Shared Function LookupDataRowFromTable(ByVal dtTable As clsDtPosPriceBreak, ByVal ParamArray aspParams() As SqlParameter) As clsDrPosPriceBreak
        Using tpTracing As New TraceObject

            ' Conditions here are DataTable.Select expression text, not SQL; values are written
            ' into the text as literals because Select takes no parameters.
            Dim lstWhere As New List(Of String)
            Dim adrMatches() As clsDrPosPriceBreak

            Try
                ' build where clause
                For Each spCurrent As SqlParameter In aspParams
                    ' Substring(1) drops only the first character, and the name goes into the
                    ' expression without brackets, so it must be a plain column name such as
                    ' "Grade".
                    If Not spCurrent.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrent.ParameterName)
                    ElseIf TypeOf spCurrent.Value Is String Then
                        ' Doubling single quotes keeps a value such as "O'Brien" inside its quoted
                        ' literal in the filter expression.
                        lstWhere.Add(spCurrent.ParameterName.Substring(1) & " = '" & CStr(spCurrent.Value).Replace("'", "''") & "'")
                    ElseIf TypeOf spCurrent.Value Is Boolean Then
                        ' CStr on a Boolean gives "True" or "False", which the expression parser
                        ' reads as Boolean literals, e.g. "Active = True".
                        lstWhere.Add(spCurrent.ParameterName.Substring(1) & " = " & CStr(CBool(spCurrent.Value)))
                    ElseIf TypeOf spCurrent.Value Is Date Then
                        ' Select expressions read #...# dates in invariant format, so a user
                        ' culture such as dd/MM cannot swap day and month.
                        lstWhere.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.DateTimeFormat, spCurrent.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", spCurrent.Value))
                    ElseIf IsNumeric(spCurrent.Value) Then
                        ' Invariant formatting keeps a decimal point, so 1.5 never becomes "1,5"
                        ' in the expression.
                        lstWhere.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.NumberFormat, spCurrent.ParameterName.Substring(1) & " = {0}", spCurrent.Value))
                    ElseIf TypeOf spCurrent.Value Is Guid Then
                        ' Guid.ToString gives the hyphenated form, written inside quotes like a
                        ' string value.
                        lstWhere.Add(spCurrent.ParameterName.Substring(1) & " = '" & spCurrent.Value.ToString & "'")
                    Else
                        ' Reached by DBNull and other unsupported types. Because String is tested
                        ' first, a numeric string such as "12" is quoted rather than treated as a
                        ' number. A Nothing Value fails at GetType, and the general catch wraps
                        ' that too.
                        Throw New ApplicationException("Cannot select by data type '" & spCurrent.Value.GetType.ToString & "' on field [" & spCurrent.ParameterName.Substring(1) & "]")
                    End If
                Next
                ' look up fields
                adrMatches = DirectCast(dtTable.Select(String.Join(" AND ", lstWhere.ToArray)), clsDrPosPriceBreak())
                ' Select returns rows in primary-key order when the table has a key, otherwise in
                ' the order they were added, so that order decides which match comes back.
                If adrMatches Is Nothing OrElse adrMatches.Length = 0 Then
                    Return Nothing
                Else
                    Return adrMatches(0)
                End If
            Catch x As Threading.ThreadAbortException
                ' Rethrown unchanged and, unlike the other catch, not passed to the trace object.
                Throw
            Catch x As Exception
                tpTracing.Exception(x)
                Throw New ApplicationException("clsDbPosPriceBreak.LookupDataRowFromTable: Error filtering data in table ""PosPriceBreak"": " & x.Message, x)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Works like LookupDataRowFromTable but returns every match, copied into a new table. It never
    ''' returns Nothing: no match gives an empty table, and no parameters copy every row.
    ''' </summary>
    Friend Shared Function LookupDataTableFromTable(ByVal dtTable As clsDtPosPriceBreak, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosPriceBreak
        ' Builds its filter exactly as LookupDataRowFromTable does, so the same type rules and
        ' rejections apply.
        Using tpTracing As New TraceObject
            Dim lstWhere As New List(Of String)
            Dim drCurrent As clsDrPosPriceBreak
            Dim adrMatches() As clsDrPosPriceBreak
            Dim dtResult As clsDtPosPriceBreak

            Try
                ' instantiate table
                dtResult = New clsDtPosPriceBreak()
                ' build where clause
                For Each spCurrent As SqlParameter In aspParams
                    If Not spCurrent.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrent.ParameterName)
                    ElseIf TypeOf spCurrent.Value Is String Then
                        lstWhere.Add(spCurrent.ParameterName.Substring(1) & " = '" & CStr(spCurrent.Value).Replace("'", "''") & "'")
                    ElseIf TypeOf spCurrent.Value Is Boolean Then
                        lstWhere.Add(spCurrent.ParameterName.Substring(1) & " = " & CStr(CBool(spCurrent.Value)))
                    ElseIf TypeOf spCurrent.Value Is Date Then
                        lstWhere.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.DateTimeFormat, spCurrent.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", spCurrent.Value))
                    ElseIf IsNumeric(spCurrent.Value) Then
                        lstWhere.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.NumberFormat, spCurrent.ParameterName.Substring(1) & " = {0}", spCurrent.Value))
                    ElseIf TypeOf spCurrent.Value Is Guid Then
                        lstWhere.Add(spCurrent.ParameterName.Substring(1) & " = '" & spCurrent.Value.ToString & "'")
                    Else
                        Throw New ApplicationException("Cannot select by data type '" & spCurrent.Value.GetType.ToString & "' on field [" & spCurrent.ParameterName.Substring(1) & "]")
                    End If
                Next
                ' look up fields
                adrMatches = DirectCast(dtTable.Select(String.Join(" AND ", lstWhere.ToArray)), clsDrPosPriceBreak())
                ' The result table is created before the filter is built, so it exists even when
                ' nothing matches and is returned empty.
                If Not adrMatches Is Nothing Then
                    For Each drCurrent In adrMatches
                        ' ImportRow copies the values and row state, so edits to the result do not
                        ' touch dtTable.
                        dtResult.ImportRow(drCurrent)
                    Next
                End If
            Catch x As Threading.ThreadAbortException
                Throw
            Catch x As Exception
                tpTracing.Exception(x)
                Throw New ApplicationException("clsDbPosPriceBreak.LookupDataTableFromTable: Error filtering data in table ""PosPriceBreak"": " & x.Message, x)
            End Try
            ' Reached only when no exception occurred; every failure leaves through the catch
            ' blocks instead.
            Return dtResult
        End Using
    End Function

#End Region

#Region "Data access methods - parameters"

    ''' <summary>
    ''' Sent as uniqueidentifier; in the in-memory lookups the Guid branch matches it as quoted
    ''' text.
    ''' </summary>
    Friend Shared Function ParamPriceBreakID(ByVal guidPriceBreakID As Guid) As SqlClient.SqlParameter
        Return New SqlClient.SqlParameter() With {.ParameterName = "@PriceBreakID", .SqlDbType = SqlDbType.UniqueIdentifier, .Value = guidPriceBreakID}
    End Function

    ''' <summary>
    ''' The value is assigned as given, with no DBNull mapping, so Nothing leaves Value empty;
    ''' SqlClient then treats the parameter as not supplied, and the lookups fail on it.
    ''' </summary>
    Friend Shared Function ParamName(ByVal strName As String) As SqlClient.SqlParameter
        Return New SqlClient.SqlParameter() With {.ParameterName = "@Name", .SqlDbType = SqlDbType.NVarChar, .Value = strName}
    End Function

    Friend Shared Function LikeParamName(ByVal strName As String) As SqlClient.SqlParameter
        ' Wraps the value for a contains match and escapes literal percent signs; for example,
        ' "50%" becomes "%50[%]%". strName must not be Nothing.
        Return New SqlClient.SqlParameter() With {.ParameterName = "@Name", .SqlDbType = SqlDbType.NVarChar, .Value = "%" & strName.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"}
    End Function

    ''' <summary>
    ''' Nothing becomes DBNull. With ANSI_NULLS on, a DBNull value in Delete's "=" comparison
    ''' matches no row.
    ''' </summary>
    Friend Shared Function ParamCategoryID(ByVal intCategoryID? As Integer) As SqlClient.SqlParameter
        ' Pattern shared by the Integer? builders: an empty Integer? becomes DBNull, anything else
        ' its number.
        Dim prmCategoryID As New SqlClient.SqlParameter
        prmCategoryID.ParameterName = "@CategoryID"
        prmCategoryID.SqlDbType = SqlDbType.Int
        If intCategoryID Is Nothing Then
            prmCategoryID.Value = DBNull.Value
        Else
            ' Boxing a non-empty Integer? stores a plain Integer, so the lookups' IsNumeric branch
            ' formats it, e.g. 7 gives "CategoryID = 7".
            prmCategoryID.Value = intCategoryID
        End If
        Return prmCategoryID
    End Function

    ''' <summary>
    ''' Same as ParamCategoryID for TypeID: Nothing gives DBNull, which Delete's "=" never matches
    ''' under ANSI_NULLS and the lookups reject.
    ''' </summary>
    Friend Shared Function ParamTypeID(ByVal intTypeID? As Integer) As SqlClient.SqlParameter
        Dim prmTypeID As New SqlClient.SqlParameter
        prmTypeID.ParameterName = "@TypeID"
        prmTypeID.SqlDbType = SqlDbType.Int
        If intTypeID Is Nothing Then
            prmTypeID.Value = DBNull.Value
        Else
            prmTypeID.Value = intTypeID
        End If
        Return prmTypeID
    End Function

    ''' <summary>
    ''' Same Integer? to DBNull mapping, for LocationID.
    ''' </summary>
    Friend Shared Function ParamLocationID(ByVal intLocationID? As Integer) As SqlClient.SqlParameter
        Dim prmLocationID As New SqlClient.SqlParameter
        prmLocationID.ParameterName = "@LocationID"
        prmLocationID.SqlDbType = SqlDbType.Int
        If intLocationID Is Nothing Then
            prmLocationID.Value = DBNull.Value
        Else
            prmLocationID.Value = intLocationID
        End If
        Return prmLocationID
    End Function

    ''' <summary>
    ''' Nothing becomes DBNull, which Delete never matches under ANSI_NULLS and the lookups reject.
    ''' </summary>
    Friend Shared Function ParamGrade(ByVal strGrade As String) As SqlClient.SqlParameter
        Dim prmGrade As New SqlClient.SqlParameter
        prmGrade.ParameterName = "@Grade"
        ' VarChar, unlike the NVarChar used for Name, so characters outside the server's code page
        ' may not survive the conversion.
        prmGrade.SqlDbType = SqlDbType.VarChar
        If strGrade Is Nothing Then
            prmGrade.Value = DBNull.Value
        Else
            prmGrade.Value = strGrade
        End If
        Return prmGrade
    End Function

    Friend Shared Function LikeParamGrade(ByVal strGrade As String) As SqlClient.SqlParameter
        ' Contains match with percent signs escaped; strGrade must not be Nothing.
        Return New SqlClient.SqlParameter() With {.ParameterName = "@Grade", .SqlDbType = SqlDbType.VarChar, .Value = "%" & strGrade.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"}
    End Function

    ''' <summary>
    ''' Same Nothing-to-DBNull mapping as ParamGrade, with the value sent as VarChar.
    ''' </summary>
    Friend Shared Function ParamPackage(ByVal strPackage As String) As SqlClient.SqlParameter
        Dim prmPackage As New SqlClient.SqlParameter
        prmPackage.ParameterName = "@Package"
        prmPackage.SqlDbType = SqlDbType.VarChar
        If strPackage Is Nothing Then
            prmPackage.Value = DBNull.Value
        Else
            prmPackage.Value = strPackage
        End If
        Return prmPackage
    End Function

    Friend Shared Function LikeParamPackage(ByVal strPackage As String) As SqlClient.SqlParameter
        ' Contains match with percent signs escaped; strPackage must not be Nothing.
        Return New SqlClient.SqlParameter() With {.ParameterName = "@Package", .SqlDbType = SqlDbType.VarChar, .Value = "%" & strPackage.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"}
    End Function

    ''' <summary>
    ''' An empty value gives DBNull; any value goes into the lookups as a number, e.g. 12 gives
    ''' "ShelfSize = 12".
    ''' </summary>
    Friend Shared Function ParamShelfSize(ByVal intShelfSize? As Integer) As SqlClient.SqlParameter
        Dim prmShelfSize As New SqlClient.SqlParameter
        prmShelfSize.ParameterName = "@ShelfSize"
        prmShelfSize.SqlDbType = SqlDbType.Int
        If intShelfSize Is Nothing Then
            prmShelfSize.Value = DBNull.Value
        Else
            prmShelfSize.Value = intShelfSize
        End If
        Return prmShelfSize
    End Function

    ''' <summary>
    ''' Nothing becomes DBNull. A Date value is passed through as DateTime.
    ''' </summary>
    Friend Shared Function ParamStartDate(ByVal dtStartDate? As Date) As SqlClient.SqlParameter
        Dim prmStartDate As New SqlClient.SqlParameter
        prmStartDate.ParameterName = "@StartDate"
        ' The SQL datetime type covers only years 1753 to 9999 and rounds to about 3 ms, so an
        ' early date such as Date.MinValue fails when the command runs.
        prmStartDate.SqlDbType = SqlDbType.DateTime
        If dtStartDate Is Nothing Then
            prmStartDate.Value = DBNull.Value
        Else
            ' Boxes to a plain Date, so the lookups take the Date branch and write it in invariant
            ' #MM/dd/yyyy ...# form.
            prmStartDate.Value = dtStartDate
        End If
        Return prmStartDate
    End Function

    ''' <summary>
    ''' Same Date? handling as ParamStartDate, including the datetime range limit.
    ''' </summary>
    Friend Shared Function ParamEndDate(ByVal dtEndDate? As Date) As SqlClient.SqlParameter
        Dim prmEndDate As New SqlClient.SqlParameter
        prmEndDate.ParameterName = "@EndDate"
        prmEndDate.SqlDbType = SqlDbType.DateTime
        If dtEndDate Is Nothing Then
            prmEndDate.Value = DBNull.Value
        Else
            prmEndDate.Value = dtEndDate
        End If
        Return prmEndDate
    End Function

    ''' <summary>
    ''' Like ParamName, Nothing is passed through as an empty Value rather than DBNull.
    ''' </summary>
    Friend Shared Function ParamAvailableDays(ByVal strAvailableDays As String) As SqlClient.SqlParameter
        Return New SqlClient.SqlParameter() With {.ParameterName = "@AvailableDays", .SqlDbType = SqlDbType.VarChar, .Value = strAvailableDays}
    End Function

    Friend Shared Function LikeParamAvailableDays(ByVal strAvailableDays As String) As SqlClient.SqlParameter
        ' Contains match with percent signs escaped; strAvailableDays must not be Nothing.
        Return New SqlClient.SqlParameter() With {.ParameterName = "@AvailableDays", .SqlDbType = SqlDbType.VarChar, .Value = "%" & strAvailableDays.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"}
    End Function

    ''' <summary>
    ''' Boolean cannot be Nothing, so this parameter always carries a value; Fill and Delete compare
    ''' it with "=", and the lookups write it as True or False.
    ''' </summary>
    Friend Shared Function ParamActive(ByVal blnActive As Boolean) As SqlClient.SqlParameter
        Return New SqlClient.SqlParameter() With {.ParameterName = "@Active", .SqlDbType = SqlDbType.Bit, .Value = blnActive}
    End Function

#End Region

End Class
