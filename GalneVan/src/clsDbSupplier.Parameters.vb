' Defines the typed "Supplier" DataTable nested in clsDbSupplier, plus shared helpers that search
' an in-memory copy of that table and build SqlParameters for its columns. The parameter factories
' name each parameter "@" plus the column name. The two Lookup functions rely on that naming: they
' strip the "@", format each value by its runtime type into a DataTable.Select filter joined with
' AND, and return either the first match or a new table of imported copies. Every failure inside a
' lookup leaves as an ApplicationException that wraps the cause, after it is reported to the trace
' object that the Using block owns.
Option Strict On
Option Explicit On

Imports Microsoft.VisualBasic
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports System.Runtime.Serialization
Imports System.Threading

Partial Public NotInheritable Class clsDbSupplier


	Partial Public Class clsDtSupplier
		Inherits TypedTableBase(Of clsDrSupplier)
		''' <summary>
		''' One field per column, read back through the matching fldSupplier...Column properties
		''' below; those properties return whatever these hold, so they are Nothing until something
		''' assigns them.
		''' </summary>
		Private m_dcfldSupplierCode As DataColumn
		Private m_dcfldSupplierName As DataColumn
		Private m_dcfldSupplierAddress As DataColumn
		Private m_dcfldSupplierCity As DataColumn
		Private m_dcfldSupplierPostCode As DataColumn
		Private m_dcfldSupplierTel As DataColumn
		Private m_dcfldSupplierFax As DataColumn
		Private m_dcfldSupplierEmail As DataColumn
		Private m_dcfldSupplierWeb As DataColumn
		Private m_dcfldSupplierABN As DataColumn
		Private m_dcfldSupplierContact1 As DataColumn
		Private m_dcfldSupplierContact2 As DataColumn
		Private m_dcfldSupplierActive As DataColumn
		Private m_dcfldSupplierState As DataColumn
		Private m_dcfldSupplierTerms As DataColumn
		Private m_dcfldSupplierExcludeExport As DataColumn

		''' <summary>
		''' Public construction path: names the table "Supplier" and runs InitClass inside
		''' BeginInit/EndInit, so the table's initialization finishes only after InitClass has run.
		''' </summary>
		Public Sub New()
			MyBase.New()
			Me.TableName = "Supplier"
			Me.BeginInit()
			Me.InitClass()
			Me.EndInit()
		End Sub

		''' <summary>
		''' Copies only table-level settings from an existing table; unlike the other two
		''' constructors it calls neither InitClass nor InitVars and copies no columns or rows.
		''' </summary>
		Friend Sub New(ByVal table As DataTable)
			MyBase.New()
			Me.TableName = table.TableName
			' table must belong to a DataSet because its DataSet settings are read here; each
			' setting is copied only when it differs from the DataSet's, and Locale is compared by
			' its culture name string.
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
		''' Serialization constructor: the base class restores the table, then InitVars runs, the
		''' same call that Clone makes after the base class copies the schema.
		''' </summary>
		Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
			MyBase.New(info, context)
			Me.InitVars()
		End Sub

		Public ReadOnly Property fldSupplierCodeColumn() As DataColumn
			Get
				Return Me.m_dcfldSupplierCode
			End Get
		End Property

		Public ReadOnly Property fldSupplierNameColumn() As DataColumn
			Get
				Return Me.m_dcfldSupplierName
			End Get
		End Property

		Public ReadOnly Property fldSupplierAddressColumn() As DataColumn
			Get
				Return Me.m_dcfldSupplierAddress
			End Get
		End Property

		Public ReadOnly Property fldSupplierCityColumn() As DataColumn
			Get
				Return Me.m_dcfldSupplierCity
			End Get
		End Property

		Public ReadOnly Property fldSupplierPostCodeColumn() As DataColumn
			Get
				Return Me.m_dcfldSupplierPostCode
			End Get
		End Property

		Public ReadOnly Property fldSupplierTelColumn() As DataColumn
			Get
				Return Me.m_dcfldSupplierTel
			End Get
		End Property

		Public ReadOnly Property fldSupplierFaxColumn() As DataColumn
			Get
				Return Me.m_dcfldSupplierFax
			End Get
		End Property

		Public ReadOnly Property fldSupplierEmailColumn() As DataColumn
			Get
				Return Me.m_dcfldSupplierEmail
			End Get
		End Property

		Public ReadOnly Property fldSupplierWebColumn() As DataColumn
			Get
				Return Me.m_dcfldSupplierWeb
			End Get
		End Property

		Public ReadOnly Property fldSupplierABNColumn() As DataColumn
			Get
				Return Me.m_dcfldSupplierABN
			End Get
		End Property

		Public ReadOnly Property fldSupplierContact1Column() As DataColumn
			Get
				Return Me.m_dcfldSupplierContact1
			End Get
		End Property

		Public ReadOnly Property fldSupplierContact2Column() As DataColumn
			Get
				Return Me.m_dcfldSupplierContact2
			End Get
		End Property

		Public ReadOnly Property fldSupplierActiveColumn() As DataColumn
			Get
				Return Me.m_dcfldSupplierActive
			End Get
		End Property

		Public ReadOnly Property fldSupplierStateColumn() As DataColumn
			Get
				Return Me.m_dcfldSupplierState
			End Get
		End Property

		Public ReadOnly Property fldSupplierTermsColumn() As DataColumn
			Get
				Return Me.m_dcfldSupplierTerms
			End Get
		End Property

		Public ReadOnly Property fldSupplierExcludeExportColumn() As DataColumn
			Get
				Return Me.m_dcfldSupplierExcludeExport
			End Get
		End Property

		''' <summary>
		''' Counts every entry in Rows, which includes rows marked Deleted until changes are
		''' accepted; the Lookup functions' Select calls skip those rows, so the two counts can
		''' differ.
		''' </summary>
		Public ReadOnly Property Count() As Integer
			Get
				Return Me.Rows.Count
			End Get
		End Property

		''' <summary>
		''' Casts the row at index to clsDrSupplier; an index outside 0 to Count - 1 throws from the
		''' Rows collection.
		''' </summary>
		Public Default ReadOnly Property Item(ByVal index As Integer) As clsDrSupplier
			Get
				Return CType(Me.Rows(index), clsDrSupplier)
			End Get
		End Property

		''' <summary>
		''' Four typed row events for changing, changed, deleting and deleted rows; they are only
		''' declared here.
		''' </summary>
		Public Event SupplierRowChanging As SupplierRowChangeEventHandler
		
		Public Event SupplierRowChanged As SupplierRowChangeEventHandler
		
		Public Event SupplierRowDeleting As SupplierRowChangeEventHandler
		
		Public Event SupplierRowDeleted As SupplierRowChangeEventHandler
		
		Public Overloads Sub AddSupplierRow(ByVal row As clsDrSupplier)
			Me.Rows.Add(row)
		End Sub

		Public Overloads Function AddSupplierRow(ByVal fldSupplierCode As String, ByVal fldSupplierName As String, ByVal fldSupplierAddress As String, _
					ByVal fldSupplierCity As String, ByVal fldSupplierPostCode As String, ByVal fldSupplierTel As String, _
					ByVal fldSupplierFax As String, ByVal fldSupplierEmail As String, ByVal fldSupplierWeb As String, _
					ByVal fldSupplierABN As String, ByVal fldSupplierContact1 As String, ByVal fldSupplierContact2 As String, _
					ByVal fldSupplierActive As Boolean, ByVal fldSupplierState As String, ByVal fldSupplierTerms As String, _
					ByVal fldSupplierExcludeExport As Boolean) As clsDrSupplier

			' NewRow gives a detached row with this table's schema; the cast expects it to be a
			' clsDrSupplier.
			Dim rowclsDrSupplier As clsDrSupplier = CType(Me.NewRow, clsDrSupplier)
			' The 16 values must be in the table's column order, because ItemArray assigns by
			' position: index 12 (fldSupplierActive) and index 15 (fldSupplierExcludeExport) are
			' the two Booleans. Reordering the columns or this list puts values in the wrong
			' fields.
			Dim columnValuesArray() As Object = New Object() {fldSupplierCode, fldSupplierName, fldSupplierAddress, fldSupplierCity, fldSupplierPostCode, fldSupplierTel, fldSupplierFax, fldSupplierEmail, fldSupplierWeb, fldSupplierABN, fldSupplierContact1, fldSupplierContact2, fldSupplierActive, fldSupplierState, fldSupplierTerms, fldSupplierExcludeExport}
			rowclsDrSupplier.ItemArray = columnValuesArray
			' Adding attaches the row; a constraint or type violation throws here, and the row is
			' then returned to the caller only on success.
			Me.Rows.Add(rowclsDrSupplier)
			Return rowclsDrSupplier
		End Function

		''' <summary>
		''' Returns a schema-only copy with no rows.
		''' </summary>
		Public Overrides Function Clone() As DataTable
			' The base class builds the copy through CreateInstance below, so the result really is
			' a clsDtSupplier and this cast holds.
			Dim cln As clsDtSupplier = CType(MyBase.Clone, clsDtSupplier)
			cln.InitVars()
			Return cln
		End Function

		Protected Overrides Function CreateInstance() As DataTable
			Return New clsDtSupplier
		End Function

	End Class

'
    ' Find the first record matching the supplied filter
    '
    ''' <summary>Query the table cache for the first row matching the supplied criteria.</summary>
    ''' <param name="dtTable">The datatable to query.</param>
    ''' <param name="aspParams">The criteria to query by.</param>
    ''' <returns>The first row matching the criteria, Nothing if no rows matched the criteria, or Nothing if the query resulted in an error.</returns>
    Friend Shared Function LookupDataRowFromTable(ByVal dtTable As clsDtSupplier, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDrSupplier
        ' The trace object is disposed on every exit from the function, whether it returns or
        ' throws.
        Using objPerformanceTrace As modPerformance.TraceObject = New modPerformance.TraceObject
            Dim aslConditions As New List(Of String)
            Try
                ' Each parameter becomes one "column = value" term, and all terms are later joined
                ' with AND. With no parameters, the filter is the empty string, Select returns
                ' every current row, and the first of them is returned.
                For Each arsParam As SqlParameter In aspParams
                    ' The name without its first character is used as the column name, so
                    ' "@fldSupplierCode" filters on fldSupplierCode; a name without "@" is
                    ' rejected before any term is built.
                    If Not arsParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & arsParam.ParameterName)
                    End If
                    ' The String test comes first, so a numeric-looking string such as "123" is
                    ' compared as the quoted text '123' and not as a number. Embedded quotes are
                    ' doubled: O'Neil becomes 'O''Neil'.
                    If TypeOf (arsParam.Value) Is String Then
                        aslConditions.Add(arsParam.ParameterName.Substring(1) & " = '" & CStr(arsParam.Value).Replace("'", "''") & "'")
                    ElseIf TypeOf (arsParam.Value) Is Boolean Then
                        ' Concatenating a Boolean yields True or False, which the Select
                        ' expression syntax reads as Boolean literals.
                        aslConditions.Add(arsParam.ParameterName.Substring(1) & " = " & CBool(arsParam.Value))
                    ElseIf TypeOf (arsParam.Value) Is Date Then
                        ' Dates are written with the invariant culture between # signs, down to
                        ' seven fractional digits. For example, 3 Feb 2010 at 14:05 becomes
                        ' #02/03/2010 14:05:00.0000000#, so the local date format cannot swap the
                        ' day and month.
                        aslConditions.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.DateTimeFormat, arsParam.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", arsParam.Value))
                    ElseIf IsNumeric(arsParam.Value) Then
                        aslConditions.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.NumberFormat, arsParam.ParameterName.Substring(1) & " = {0}", arsParam.Value))
                    ElseIf TypeOf (arsParam.Value) Is System.Guid Then
                        aslConditions.Add(arsParam.ParameterName.Substring(1) & " = '" & arsParam.Value.ToString & "'")
                    Else
                        ' Any other value type ends the lookup. A DBNull, such as the one produced
                        ' by ParamfldSupplierTerms(Nothing) or
                        ' ParamfldSupplierExcludeExport(Nothing), lands here as System.DBNull.
                        Throw New ApplicationException("Cannot select by data type '" & arsParam.Value.GetType.ToString & "' on field [" & arsParam.ParameterName.Substring(1) & "]")
                    End If
                Next
                ' The cast needs Select to hand back an array whose runtime type is
                ' clsDrSupplier(); a mistyped column name or bad expression throws here and is
                ' wrapped below.
                Dim arrrowMatchingRows As clsDrSupplier() = DirectCast(dtTable.Select(String.Join(" AND ", aslConditions.ToArray)), clsDrSupplier())
                ' With no match the result is Nothing; otherwise it is the first element of the
                ' array that Select returns.
                If arrrowMatchingRows Is Nothing OrElse arrrowMatchingRows.Length = 0 Then
                    Return Nothing
                Else
                    Return arrrowMatchingRows(0)
                End If
            Catch ex As ThreadAbortException
                Throw
            Catch ex As Exception
                objPerformanceTrace.Exception(ex)
                Throw New ApplicationException("clsDbSupplier.LookupDataRowFromTable: Error filtering data in table ""Supplier"": " & ex.Message, ex)
            End Try
        End Using
    End Function

#Region "Compound Keys"

#End Region
'
    ' Find all records in this data table matching the suppplied criteria
    '
    ''' <summary>Query the table cache for all rows matching the supplied criteria.</summary>
    ''' <param name="dtTable">The datatable to query.</param>
    ''' <param name="aspParams">The criteria to query by.</param>
    ''' <returns>The matching datatable. See remarks.</returns>
    ''' <remarks>If the query resulted in an error, this function returns Nothing. If no rows matched the criteria, this function returns an empty table with the same structure.</remarks>
    Friend Shared Function LookupDataTableFromTable(ByVal dtTable As clsDtSupplier, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDtSupplier
        ' The loop variable is declared up front and reused by the For Each below.
        Dim arsParam As SqlParameter
        Using objPerformanceTrace As modPerformance.TraceObject = New modPerformance.TraceObject
            Dim aslConditions As New List(Of String)
            Dim atblResults As clsDtSupplier
            Try
                ' Results go into a fresh table built by the public constructor, so callers get an
                ' empty table rather than Nothing when nothing matches.
                atblResults = New clsDtSupplier
                For Each arsParam In aspParams
                    If Not arsParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & arsParam.ParameterName)
                    End If
                    If TypeOf (arsParam.Value) Is String Then
                        aslConditions.Add(arsParam.ParameterName.Substring(1) & " = '" & CStr(arsParam.Value).Replace("'", "''") & "'")
                    ElseIf TypeOf (arsParam.Value) Is Boolean Then
                        aslConditions.Add(arsParam.ParameterName.Substring(1) & " = " & CBool(arsParam.Value))
                    ElseIf TypeOf (arsParam.Value) Is Date Then
                        aslConditions.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.DateTimeFormat, arsParam.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", arsParam.Value))
                    ElseIf IsNumeric(arsParam.Value) Then
                        aslConditions.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.NumberFormat, arsParam.ParameterName.Substring(1) & " = {0}", arsParam.Value))
                    ElseIf TypeOf (arsParam.Value) Is System.Guid Then
                        aslConditions.Add(arsParam.ParameterName.Substring(1) & " = '" & arsParam.Value.ToString & "'")
                    Else
                        Throw New ApplicationException("Cannot select by data type '" & arsParam.Value.GetType.ToString & "' on field [" & arsParam.ParameterName.Substring(1) & "]")
                    End If
                Next
                ' The filter is built exactly as in LookupDataRowFromTable, so the same type
                ' rules, escaping and rejections apply.
                Dim arrrowMatchingRows As clsDrSupplier() = DirectCast(dtTable.Select(String.Join(" AND ", aslConditions.ToArray)), clsDrSupplier())
                If Not arrrowMatchingRows Is Nothing Then
                    For Each arrMatchingRow As clsDrSupplier In arrrowMatchingRows
                        ' ImportRow copies each matching row into atblResults, so changing a
                        ' returned row leaves dtTable untouched.
                        atblResults.ImportRow(arrMatchingRow)
                    Next
                End If
            Catch ex As ThreadAbortException
                Throw
            Catch ex As Exception
                objPerformanceTrace.Exception(ex)
                Throw New ApplicationException("clsDbSupplier.LookupDataTableFromTable: Error filtering data in table ""Supplier"": " & ex.Message, ex)
            End Try
            ' This is reached only when the Try completed, because every caught exception is
            ' rethrown.
            Return atblResults
        End Using
    End Function

#Region "SQL parameter factories"
    ''' <summary>
    ''' Exact-match factory: the "@" name is what the Lookup functions strip to find the column, and
    ''' the VarChar type applies when the parameter is sent to SQL Server. A Nothing argument is
    ''' stored as is.
    ''' </summary>
    Friend Shared Function ParamfldSupplierCode(ByVal strfldSupplierCode As String) As SqlParameter
        Dim arsParam As New SqlParameter
        arsParam.ParameterName = "@fldSupplierCode"
        arsParam.SqlDbType = SqlDbType.VarChar
        arsParam.Value = strfldSupplierCode
        Return arsParam
    End Function

    ''' <summary>
    ''' Builds a contains-match value for SQL LIKE; a Nothing argument throws at the Replace calls.
    ''' </summary>
    Friend Shared Function LikeParamfldSupplierCode(ByVal strfldSupplierCode As String) As SqlParameter
        Dim arsParam As New SqlParameter
        arsParam.ParameterName = "@fldSupplierCode"
        arsParam.SqlDbType = SqlDbType.VarChar
        ' "[" is escaped before "%" and "_", because otherwise the brackets added for those would
        ' themselves be escaped again. Trace: "10%_a[b" becomes "10%_a[[]b", then "10[%]_a[[]b",
        ' then "10[%][_]a[[]b", and finally "%10[%][_]a[[]b%". Passed to the Lookup functions
        ' instead, this value is compared with "=", so it matches only that literal text.
        arsParam.Value = "%" & strfldSupplierCode.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"
        Return arsParam
    End Function

    Friend Shared Function ParamfldSupplierName(ByVal strfldSupplierName As String) As SqlParameter
        Dim arsParam As New SqlParameter
        arsParam.ParameterName = "@fldSupplierName"
        arsParam.SqlDbType = SqlDbType.VarChar
        arsParam.Value = strfldSupplierName
        Return arsParam
    End Function

    Friend Shared Function LikeParamfldSupplierName(ByVal strfldSupplierName As String) As SqlParameter
        Dim arsParam As New SqlParameter
        arsParam.ParameterName = "@fldSupplierName"
        arsParam.SqlDbType = SqlDbType.VarChar
        arsParam.Value = "%" & strfldSupplierName.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"
        Return arsParam
    End Function

    Friend Shared Function ParamfldSupplierAddress(ByVal strfldSupplierAddress As String) As SqlParameter
        Dim arsParam As New SqlParameter
        arsParam.ParameterName = "@fldSupplierAddress"
        arsParam.SqlDbType = SqlDbType.VarChar
        arsParam.Value = strfldSupplierAddress
        Return arsParam
    End Function

    Friend Shared Function LikeParamfldSupplierAddress(ByVal strfldSupplierAddress As String) As SqlParameter
        Dim arsParam As New SqlParameter
        arsParam.ParameterName = "@fldSupplierAddress"
        arsParam.SqlDbType = SqlDbType.VarChar
        arsParam.Value = "%" & strfldSupplierAddress.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"
        Return arsParam
    End Function

    Friend Shared Function ParamfldSupplierCity(ByVal strfldSupplierCity As String) As SqlParameter
        Dim arsParam As New SqlParameter
        arsParam.ParameterName = "@fldSupplierCity"
        arsParam.SqlDbType = SqlDbType.VarChar
        arsParam.Value = strfldSupplierCity
        Return arsParam
    End Function

    Friend Shared Function LikeParamfldSupplierCity(ByVal strfldSupplierCity As String) As SqlParameter
        Dim arsParam As New SqlParameter
        arsParam.ParameterName = "@fldSupplierCity"
        arsParam.SqlDbType = SqlDbType.VarChar
        arsParam.Value = "%" & strfldSupplierCity.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"
        Return arsParam
    End Function

    Friend Shared Function ParamfldSupplierPostCode(ByVal strfldSupplierPostCode As String) As SqlParameter
        Dim arsParam As New SqlParameter
        arsParam.ParameterName = "@fldSupplierPostCode"
        arsParam.SqlDbType = SqlDbType.VarChar
        arsParam.Value = strfldSupplierPostCode
        Return arsParam
    End Function

    Friend Shared Function LikeParamfldSupplierPostCode(ByVal strfldSupplierPostCode As String) As SqlParameter
        Dim arsParam As New SqlParameter
        arsParam.ParameterName = "@fldSupplierPostCode"
        arsParam.SqlDbType = SqlDbType.VarChar
        arsParam.Value = "%" & strfldSupplierPostCode.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"
        Return arsParam
    End Function

    Friend Shared Function ParamfldSupplierTel(ByVal strfldSupplierTel As String) As SqlParameter
        Dim arsParam As New SqlParameter
        arsParam.ParameterName = "@fldSupplierTel"
        arsParam.SqlDbType = SqlDbType.VarChar
        arsParam.Value = strfldSupplierTel
        Return arsParam
    End Function

    Friend Shared Function LikeParamfldSupplierTel(ByVal strfldSupplierTel As String) As SqlParameter
        Dim arsParam As New SqlParameter
        arsParam.ParameterName = "@fldSupplierTel"
        arsParam.SqlDbType = SqlDbType.VarChar
        arsParam.Value = "%" & strfldSupplierTel.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"
        Return arsParam
    End Function

    Friend Shared Function ParamfldSupplierFax(ByVal strfldSupplierFax As String) As SqlParameter
        Dim arsParam As New SqlParameter
        arsParam.ParameterName = "@fldSupplierFax"
        arsParam.SqlDbType = SqlDbType.VarChar
        arsParam.Value = strfldSupplierFax
        Return arsParam
    End Function

    Friend Shared Function LikeParamfldSupplierFax(ByVal strfldSupplierFax As String) As SqlParameter
        Dim arsParam As New SqlParameter
        arsParam.ParameterName = "@fldSupplierFax"
        arsParam.SqlDbType = SqlDbType.VarChar
        arsParam.Value = "%" & strfldSupplierFax.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"
        Return arsParam
    End Function

    Friend Shared Function ParamfldSupplierEmail(ByVal strfldSupplierEmail As String) As SqlParameter
        Dim arsParam As New SqlParameter
        arsParam.ParameterName = "@fldSupplierEmail"
        ' Email is sent as NVarChar, unlike the VarChar of most other text factories here; Terms
        ' below is the only other one.
        arsParam.SqlDbType = SqlDbType.NVarChar
        arsParam.Value = strfldSupplierEmail
        Return arsParam
    End Function

    Friend Shared Function LikeParamfldSupplierEmail(ByVal strfldSupplierEmail As String) As SqlParameter
        Dim arsParam As New SqlParameter
        arsParam.ParameterName = "@fldSupplierEmail"
        arsParam.SqlDbType = SqlDbType.NVarChar
        arsParam.Value = "%" & strfldSupplierEmail.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"
        Return arsParam
    End Function

    Friend Shared Function ParamfldSupplierWeb(ByVal strfldSupplierWeb As String) As SqlParameter
        Dim arsParam As New SqlParameter
        arsParam.ParameterName = "@fldSupplierWeb"
        arsParam.SqlDbType = SqlDbType.VarChar
        arsParam.Value = strfldSupplierWeb
        Return arsParam
    End Function

    Friend Shared Function LikeParamfldSupplierWeb(ByVal strfldSupplierWeb As String) As SqlParameter
        Dim arsParam As New SqlParameter
        arsParam.ParameterName = "@fldSupplierWeb"
        arsParam.SqlDbType = SqlDbType.VarChar
        arsParam.Value = "%" & strfldSupplierWeb.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"
        Return arsParam
    End Function

    Friend Shared Function ParamfldSupplierABN(ByVal strfldSupplierABN As String) As SqlParameter
        Dim arsParam As New SqlParameter
        arsParam.ParameterName = "@fldSupplierABN"
        arsParam.SqlDbType = SqlDbType.VarChar
        arsParam.Value = strfldSupplierABN
        Return arsParam
    End Function

    Friend Shared Function LikeParamfldSupplierABN(ByVal strfldSupplierABN As String) As SqlParameter
        Dim arsParam As New SqlParameter
        arsParam.ParameterName = "@fldSupplierABN"
        arsParam.SqlDbType = SqlDbType.VarChar
        arsParam.Value = "%" & strfldSupplierABN.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"
        Return arsParam
    End Function

    Friend Shared Function ParamfldSupplierContact1(ByVal strfldSupplierContact1 As String) As SqlParameter
        Dim arsParam As New SqlParameter
        arsParam.ParameterName = "@fldSupplierContact1"
        arsParam.SqlDbType = SqlDbType.VarChar
        arsParam.Value = strfldSupplierContact1
        Return arsParam
    End Function

    Friend Shared Function LikeParamfldSupplierContact1(ByVal strfldSupplierContact1 As String) As SqlParameter
        Dim arsParam As New SqlParameter
        arsParam.ParameterName = "@fldSupplierContact1"
        arsParam.SqlDbType = SqlDbType.VarChar
        arsParam.Value = "%" & strfldSupplierContact1.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"
        Return arsParam
    End Function

    Friend Shared Function ParamfldSupplierContact2(ByVal strfldSupplierContact2 As String) As SqlParameter
        Dim arsParam As New SqlParameter
        arsParam.ParameterName = "@fldSupplierContact2"
        arsParam.SqlDbType = SqlDbType.VarChar
        arsParam.Value = strfldSupplierContact2
        Return arsParam
    End Function

    Friend Shared Function LikeParamfldSupplierContact2(ByVal strfldSupplierContact2 As String) As SqlParameter
        Dim arsParam As New SqlParameter
        arsParam.ParameterName = "@fldSupplierContact2"
        arsParam.SqlDbType = SqlDbType.VarChar
        arsParam.Value = "%" & strfldSupplierContact2.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"
        Return arsParam
    End Function

    ''' <summary>
    ''' The Boolean columns, Active and ExcludeExport, have only exact-match factories and no Like
    ''' form; the Boolean value also passes the Lookup functions' Boolean branch.
    ''' </summary>
    Friend Shared Function ParamfldSupplierActive(ByVal blnfldSupplierActive As Boolean) As SqlParameter
        Dim arsParam As New SqlParameter
        arsParam.ParameterName = "@fldSupplierActive"
        arsParam.SqlDbType = SqlDbType.Bit
        arsParam.Value = blnfldSupplierActive
        Return arsParam
    End Function

    Friend Shared Function ParamfldSupplierState(ByVal strfldSupplierState As String) As SqlParameter
        Dim arsParam As New SqlParameter
        arsParam.ParameterName = "@fldSupplierState"
        arsParam.SqlDbType = SqlDbType.VarChar
        arsParam.Value = strfldSupplierState
        Return arsParam
    End Function

    Friend Shared Function LikeParamfldSupplierState(ByVal strfldSupplierState As String) As SqlParameter
        Dim arsParam As New SqlParameter
        arsParam.ParameterName = "@fldSupplierState"
        arsParam.SqlDbType = SqlDbType.VarChar
        arsParam.Value = "%" & strfldSupplierState.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"
        Return arsParam
    End Function

    Friend Shared Function ParamfldSupplierTerms(ByVal strfldSupplierTerms As String) As SqlParameter
        Dim arsParam As New SqlParameter
        arsParam.ParameterName = "@fldSupplierTerms"
        arsParam.SqlDbType = SqlDbType.NVarChar
        ' Unlike the other string factories, a Nothing Terms value is stored as DBNull.Value, so
        ' SQL receives NULL; the Lookup functions, however, reject a DBNull value.
        If strfldSupplierTerms Is Nothing Then
            arsParam.Value = DBNull.Value
        Else
            arsParam.Value = strfldSupplierTerms
        End If
        Return arsParam
    End Function

    Friend Shared Function LikeParamfldSupplierTerms(ByVal strfldSupplierTerms As String) As SqlParameter
        Dim arsParam As New SqlParameter
        arsParam.ParameterName = "@fldSupplierTerms"
        arsParam.SqlDbType = SqlDbType.NVarChar
        ' No Nothing check here, so a Nothing argument throws at the first Replace even though
        ' ParamfldSupplierTerms accepts Nothing.
        arsParam.Value = "%" & strfldSupplierTerms.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"
        Return arsParam
    End Function

    ''' <summary>
    ''' Takes a nullable Boolean: an empty value becomes DBNull.Value, and a value that is set is
    ''' stored boxed as a plain Boolean, so True or False passes the Lookup functions' Boolean test.
    ''' </summary>
    Friend Shared Function ParamfldSupplierExcludeExport(ByVal blnfldSupplierExcludeExport As System.Nullable(Of Boolean)) As SqlParameter
        Dim arsParam As New SqlParameter
        arsParam.ParameterName = "@fldSupplierExcludeExport"
        arsParam.SqlDbType = SqlDbType.Bit
        If Not blnfldSupplierExcludeExport.HasValue Then
            arsParam.Value = DBNull.Value
        Else
            arsParam.Value = blnfldSupplierExcludeExport
        End If
        Return arsParam
    End Function

#End Region
End Class
