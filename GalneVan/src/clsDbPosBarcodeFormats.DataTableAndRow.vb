' Holds a strongly typed table and row pair for barcode formats, each row an ID, a prefix and a
' data-format template, plus shared helpers that work on it. The two lookup methods turn
' SqlParameters into a DataTable.Select filter and run it against a table already in memory: one
' returns the first matching row, the other a new table of copied rows. The Param factories build
' those parameters, using the column names with a leading "@". GetBarcodeFormat reads the Formats
' property, which loads the table through GetDataTable on first use and keeps it in m_dtFormats
' for later calls.
Imports Valtatia.Logging
Imports System.Data.SqlClient
Imports System.Runtime.Serialization

Partial Public NotInheritable Class clsDbPosBarcodeFormats

    ''' <summary>
    ''' Turns each parameter into a "Column = literal" term with the "@" removed and joins the terms
    ''' with " AND ", so ParamID(5) plus ParamDataFormat("AB") gives "ID = 5 AND DataFormat = 'AB'".
    ''' With no parameters the filter is empty, Select returns every row and the first row is
    ''' returned. If nothing matches, the result is Nothing.
    ''' </summary>
    Friend Shared Function LookupDataRowFromTable(ByVal dtTable As clsDtPosBarcodeFormats, ByVal ParamArray aspParams() As SqlParameter) As clsDrPosBarcodeFormats
        Using objTrace As New modPerformance.TraceObject
            Dim lstFilter As New List(Of String)
            Try
                Dim spParam As SqlParameter
                Dim adrRows() As clsDrPosBarcodeFormats
                For Each spParam In aspParams
                    ' Substring(1) below assumes the "@" is there; the remaining text is used
                    ' directly as the column name in the filter.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    If TypeOf spParam.Value Is String Then
                        ' Single quotes are doubled inside the quoted literal, so O'Neil becomes
                        ' 'O''Neil'.
                        lstFilter.Add(spParam.ParameterName.Substring(1) & " = '" & CStr(spParam.Value).Replace("'", "''") & "'")
                    ElseIf TypeOf spParam.Value Is Boolean Then
                        ' CStr gives "True" or "False", which the Select expression reads as
                        ' boolean literals.
                        lstFilter.Add(spParam.ParameterName.Substring(1) & " = " & CStr(CBool(spParam.Value)))
                    ElseIf TypeOf spParam.Value Is DateTime Then
                        ' Dates go inside # delimiters in month-first invariant form, so 3 April
                        ' 2020 14:05 becomes #04/03/2020 14:05:00.0000000# whatever the current
                        ' culture is.
                        lstFilter.Add(String.Format(Globalization.CultureInfo.InvariantCulture.DateTimeFormat, spParam.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", spParam.Value))
                    ElseIf IsNumeric(spParam.Value) Then
                        ' The invariant number format keeps the decimal point a dot, so 1.5 is not
                        ' written as 1,5 under a comma culture.
                        lstFilter.Add(String.Format(Globalization.CultureInfo.InvariantCulture.NumberFormat, spParam.ParameterName.Substring(1) & " = {0}", spParam.Value))
                    ElseIf TypeOf spParam.Value Is Guid Then
                        ' Guids are compared as quoted text in their default hyphenated form.
                        lstFilter.Add(spParam.ParameterName.Substring(1) & " = '" & spParam.Value.ToString & "'")
                    Else
                        ' Any other type, DBNull included, stops the lookup. A Nothing value fails
                        ' on GetType, and the handler below wraps that error too.
                        Throw New ApplicationException("Cannot select by data type '" & spParam.Value.GetType.ToString & "' on field [" & spParam.ParameterName.Substring(1) & "]")
                    End If
                Next
                ' The cast to the typed array works because the table builds Select's result array
                ' with the element type that GetRowType supplies.
                adrRows = CType(dtTable.Select(String.Join(" AND ", lstFilter.ToArray)), clsDrPosBarcodeFormats())
                If adrRows Is Nothing OrElse adrRows.Length = 0 Then
                    Return Nothing
                End If
                ' No sort is passed to Select, so "first" means the first row in the table's own
                ' order.
                Return adrRows(0)
            Catch ex As Threading.ThreadAbortException
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                ' Other errors are traced first, then rethrown with the method and table name
                ' added and the original kept as the inner exception.
                Throw New ApplicationException("clsDbPosBarcodeFormats.LookupDataRowFromTable: Error filtering data in table ""PosBarcodeFormats"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Uses the same filter building as LookupDataRowFromTable but copies every matching row into a
    ''' fresh table. No match gives an empty table, never Nothing. On any error nothing is returned
    ''' and the exception propagates.
    ''' </summary>
    Friend Shared Function LookupDataTableFromTable(ByVal dtTable As clsDtPosBarcodeFormats, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosBarcodeFormats
        Using objTrace As New modPerformance.TraceObject
            Dim lstFilter As New List(Of String)
            Dim spParam As SqlParameter
            Dim adrRows() As clsDrPosBarcodeFormats
            Dim drRow As clsDrPosBarcodeFormats
            Dim dtResult As clsDtPosBarcodeFormats
            Try
                dtResult = New clsDtPosBarcodeFormats
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    If TypeOf spParam.Value Is String Then
                        lstFilter.Add(spParam.ParameterName.Substring(1) & " = '" & CStr(spParam.Value).Replace("'", "''") & "'")
                    ElseIf TypeOf spParam.Value Is Boolean Then
                        lstFilter.Add(spParam.ParameterName.Substring(1) & " = " & CStr(CBool(spParam.Value)))
                    ElseIf TypeOf spParam.Value Is DateTime Then
                        lstFilter.Add(String.Format(Globalization.CultureInfo.InvariantCulture.DateTimeFormat, spParam.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", spParam.Value))
                    ElseIf IsNumeric(spParam.Value) Then
                        lstFilter.Add(String.Format(Globalization.CultureInfo.InvariantCulture.NumberFormat, spParam.ParameterName.Substring(1) & " = {0}", spParam.Value))
                    ElseIf TypeOf spParam.Value Is Guid Then
                        lstFilter.Add(spParam.ParameterName.Substring(1) & " = '" & spParam.Value.ToString & "'")
                    Else
                        Throw New ApplicationException("Cannot select by data type '" & spParam.Value.GetType.ToString & "' on field [" & spParam.ParameterName.Substring(1) & "]")
                    End If
                Next
                adrRows = CType(dtTable.Select(String.Join(" AND ", lstFilter.ToArray)), clsDrPosBarcodeFormats())
                If adrRows IsNot Nothing Then
                    For Each drRow In adrRows
                        ' ImportRow copies the values and row state, so edits to the result do not
                        ' touch dtTable.
                        dtResult.ImportRow(drRow)
                    Next
                End If
            Catch ex As Threading.ThreadAbortException
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosBarcodeFormats.LookupDataTableFromTable: Error filtering data in table ""PosBarcodeFormats"": " & ex.Message, ex)
            End Try
            Return dtResult
        End Using
    End Function

    ''' <summary>
    ''' Each factory names its parameter after a column with a leading "@", which is the form the
    ''' lookup methods require.
    ''' </summary>
    Friend Shared Function ParamID(ByVal intID As Integer) As SqlParameter
        Return New SqlParameter With {.ParameterName = "@ID", .SqlDbType = SqlDbType.Int, .Value = intID}
    End Function

    Friend Shared Function ParamPrefixMatch(ByVal strPrefixMatch As String) As SqlParameter
        Return New SqlParameter With {.ParameterName = "@PrefixMatch", .SqlDbType = SqlDbType.VarChar, .Value = strPrefixMatch}
    End Function

    Friend Shared Function LikeParamPrefixMatch(ByVal strPrefixMatch As String) As SqlParameter
        ' Wraps the text in % and escapes [, % and _ in brackets for a LIKE comparison, so "A_1"
        ' becomes "%A[_]1%". The lookup methods above compare with "=", so there this value would
        ' match only text containing those literal marks.
        Return New SqlParameter With {.ParameterName = "@PrefixMatch", .SqlDbType = SqlDbType.VarChar, .Value = "%" & strPrefixMatch.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"}
    End Function

    Friend Shared Function ParamDataFormat(ByVal strDataFormat As String) As SqlParameter
        Return New SqlParameter With {.ParameterName = "@DataFormat", .SqlDbType = SqlDbType.VarChar, .Value = strDataFormat}
    End Function

    Friend Shared Function LikeParamDataFormat(ByVal strDataFormat As String) As SqlParameter
        Return New SqlParameter With {.ParameterName = "@DataFormat", .SqlDbType = SqlDbType.VarChar, .Value = "%" & strDataFormat.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"}
    End Function

    Private Shared ReadOnly Property Formats() As clsDtPosBarcodeFormats
        Get
            ' The first call loads the table, and every later call reuses it. Nothing shown here
            ' reloads it.
            If m_dtFormats Is Nothing Then
                m_dtFormats = GetDataTable()
            End If
            Return m_dtFormats
        End Get
    End Property

    ''' <summary>
    ''' Scans the cached rows in table order and returns the first one whose prefix starts the
    ''' barcode and whose template has the same length. With PrefixMatch "02" and a 13-character
    ''' DataFormat, "0212345678901" matches. When prefixes overlap, row order decides which one
    ''' wins. An empty prefix matches any barcode of the right length.
    ''' </summary>
    Public Shared Function GetBarcodeFormat(ByVal strBarcode As String) As clsDrPosBarcodeFormats
        For Each drFormat As clsDrPosBarcodeFormats In Formats.Rows
            If strBarcode.StartsWith(drFormat.PrefixMatch) AndAlso strBarcode.Length = drFormat.DataFormat.Length Then
                Return drFormat
            End If
        Next
        Return Nothing
    End Function

    '''<summary>An object to hold a typed set of strongly-typed Pos barcodes formats.</summary>
    Public Class clsDtPosBarcodeFormats
        Inherits TypedTableBase(Of clsDrPosBarcodeFormats)

        ' DataColumns.
        Private m_dcID As DataColumn
        ''' <summary>
        ''' The column fields are set by InitClass for new tables and by InitVars after cloning or
        ''' deserialization.
        ''' </summary>
        Private m_dcPrefixMatch As DataColumn
        Private m_dcDataFormat As DataColumn

        ''' <summary>Initialise a new instance of this DataTable.</summary>
        Public Sub New()
            MyBase.New()
            MyBase.TableName = "PosBarcodeFormats"
            ' The three columns are built between BeginInit and EndInit.
            MyClass.BeginInit()
            MyClass.InitClass()
            MyClass.EndInit()
        End Sub

        ''' <summary>Initialise a new instance of this DataTable with the specified structure.</summary>
        Friend Sub New(ByVal table As DataTable)
            MyBase.New()
            MyBase.TableName = table.TableName
            If (table.CaseSensitive <> table.DataSet.CaseSensitive) Then
                MyBase.CaseSensitive = table.CaseSensitive
            End If
            If (table.Locale.ToString <> table.DataSet.Locale.ToString) Then
                MyBase.Locale = table.Locale
            End If
            If (table.Namespace <> table.DataSet.Namespace) Then
                MyBase.Namespace = table.Namespace
            End If
            MyBase.Prefix = table.Prefix
            MyBase.MinimumCapacity = table.MinimumCapacity
        End Sub

        ''' <summary>Initialise a new instance of this DataTable with the specified structure.</summary>
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            ' The base constructor restores the columns, and InitVars then binds the fields to
            ' them by name.
            MyBase.New(info, context)
            Me.InitVars()
        End Sub

        ' Access the DataColumn objects from outside the class.
        Public ReadOnly Property IDColumn() As DataColumn
            Get
                Return m_dcID
            End Get
        End Property
        Public ReadOnly Property PrefixMatchColumn() As DataColumn
            Get
                Return m_dcPrefixMatch
            End Get
        End Property
        Public ReadOnly Property DataFormatColumn() As DataColumn
            Get
                Return m_dcDataFormat
            End Get
        End Property

        '''<summary>Return the number of rows in this DataTable.</summary>
        Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property

        '''<summary>Indexed property to access specific DataRow objects within the DataTable.</summary>
        Default Public ReadOnly Property Item(ByVal index As Integer) As clsDrPosBarcodeFormats
            Get
                Return CType(Me.Rows(index), clsDrPosBarcodeFormats)
            End Get
        End Property

        '''<summary>Event to handle when the data in a DataRow is changing.</summary>
        Public Event PosBarcodeFormatsRowChanging As PosBarcodeFormatsRowChangeEventHandler
        '''<summary>Event to handle when the data in a DataRow has changed.</summary>
        Public Event PosBarcodeFormatsRowChanged As PosBarcodeFormatsRowChangeEventHandler
        '''<summary>Event to handle when a DataRow is being deleted.</summary>
        Public Event PosBarcodeFormatsRowDeleting As PosBarcodeFormatsRowChangeEventHandler
        '''<summary>Event to handle when a DataRow has been deleted.</summary>
        Public Event PosBarcodeFormatsRowDeleted As PosBarcodeFormatsRowChangeEventHandler

        '''<summary>Add a DataRow to the DataTable.</summary><param name="row">A DataRow instance.</param>
        Public Overloads Sub AddPosBarcodeFormatsRow(ByVal row As clsDrPosBarcodeFormats)
            Me.Rows.Add(row)
        End Sub

        '''<summary>Add a DataRow to the DataTable.</summary>
        Public Overloads Function AddPosBarcodeFormatsRow(ByVal ID As Integer, ByVal PrefixMatch As String, ByVal DataFormat As String) As clsDrPosBarcodeFormats
            ' The value order must match the column order that InitClass creates: ID, PrefixMatch,
            ' DataFormat.
            Dim row As clsDrPosBarcodeFormats = CType(Me.NewRow, clsDrPosBarcodeFormats)
            Dim values() As Object = New Object() {ID, PrefixMatch, DataFormat}
            row.ItemArray = values
            Me.Rows.Add(row)
            Return row
        End Function
        '''<summary>Create a new DataTable with the same structure as this one.</summary>
        Public Overrides Function Clone() As DataTable
            ' The clone holds its own columns, so InitVars rebinds the fields to them by name.
            Dim tbl As clsDtPosBarcodeFormats = CType(MyBase.Clone, clsDtPosBarcodeFormats)
            tbl.InitVars()
            Return tbl
        End Function
        Protected Overrides Function CreateInstance() As DataTable
            Return New clsDtPosBarcodeFormats
        End Function

        ''' <summary>
        ''' Each column is looked up by name. If a name is absent, its field becomes Nothing and the
        ''' matching row property fails.
        ''' </summary>
        Friend Sub InitVars()
            m_dcID = Columns(FieldNameID)
            m_dcPrefixMatch = Columns(FieldNamePrefixMatch)
            m_dcDataFormat = Columns(FieldNameDataFormat)
        End Sub

        ' Initialise the columns.
        Private Sub InitClass()
            '
            ' m_dcID
            '
            m_dcID = New DataColumn(FieldNameID, GetType(Integer), Nothing, MappingType.Element)
            ' All three columns refuse DBNull, so a row must have every value set before it can be
            ' added.
            m_dcID.AllowDBNull = False
            Columns.Add(m_dcID)
            '
            ' m_dcPrefixMatch
            '
            m_dcPrefixMatch = New DataColumn(FieldNamePrefixMatch, GetType(String), Nothing, MappingType.Element)
            m_dcPrefixMatch.AllowDBNull = False
            Columns.Add(m_dcPrefixMatch)
            '
            ' m_dcDataFormat
            '
            m_dcDataFormat = New DataColumn(FieldNameDataFormat, GetType(String), Nothing, MappingType.Element)
            m_dcDataFormat.AllowDBNull = False
            Columns.Add(m_dcDataFormat)
        End Sub

        '''<summary>Create a new DataRow with the same schema as the DataTable.</summary>
        Public Function NewPosBarcodeFormatsRow() As clsDrPosBarcodeFormats
            Return CType(MyClass.NewRow, clsDrPosBarcodeFormats)
        End Function
        ' Return the datarowtype for this datatable.
        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            ' NewRow creates rows through this override, which is why the casts to
            ' clsDrPosBarcodeFormats elsewhere succeed.
            Return New clsDrPosBarcodeFormats(builder)
        End Function
        ' Return the datarowtype for this datatable.
        Protected Overrides Function GetRowType() As System.Type
            Return GetType(clsDrPosBarcodeFormats)
        End Function

        Protected Overrides Sub OnRowChanged(ByVal e As DataRowChangeEventArgs)
            ' The base handler runs first. The typed event then carries the same row and action,
            ' cast to the typed row.
            MyBase.OnRowChanged(e)
            RaiseEvent PosBarcodeFormatsRowChanged(Me, New clsDtPosBarcodeFormatsRowChangeEventArgs(CType(e.Row, clsDrPosBarcodeFormats), e.Action))
        End Sub

        Protected Overrides Sub OnRowChanging(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            RaiseEvent PosBarcodeFormatsRowChanging(Me, New clsDtPosBarcodeFormatsRowChangeEventArgs(CType(e.Row, clsDrPosBarcodeFormats), e.Action))
        End Sub

        Protected Overrides Sub OnRowDeleted(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            RaiseEvent PosBarcodeFormatsRowDeleted(Me, New clsDtPosBarcodeFormatsRowChangeEventArgs(CType(e.Row, clsDrPosBarcodeFormats), e.Action))
        End Sub

        Protected Overrides Sub OnRowDeleting(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            RaiseEvent PosBarcodeFormatsRowDeleting(Me, New clsDtPosBarcodeFormatsRowChangeEventArgs(CType(e.Row, clsDrPosBarcodeFormats), e.Action))
        End Sub

        '''<summary>Remove a clsDrPosBarcodeFormats from this table.</summary>
        Public Sub RemovePosBarcodeFormatsRow(ByVal row As clsDrPosBarcodeFormats)
            Me.Rows.Remove(row)
        End Sub

        Public Delegate Sub PosBarcodeFormatsRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDtPosBarcodeFormatsRowChangeEventArgs)
    End Class

    '''<summary>A strongly-typed DataRow containing Pos barcodes formats.</summary>
    Public Class clsDrPosBarcodeFormats
        Inherits DataRow

        ''' <summary>
        ''' The owning table is cached so the properties can reach its column objects without
        ''' looking them up by name.
        ''' </summary>
        Private m_dtPosBarcodeFormats As clsDtPosBarcodeFormats

        Friend Sub New(ByVal rb As DataRowBuilder)
            MyBase.New(rb)
            ' The cast requires the row to be built by a clsDtPosBarcodeFormats.
            Me.m_dtPosBarcodeFormats = CType(Me.Table, clsDtPosBarcodeFormats)
        End Sub

        Public Property ID() As Integer
            Get
                ' Reads through the cached column object. The value cannot be DBNull because
                ' AllowDBNull is False on this column.
                Return CType(Me(Me.m_dtPosBarcodeFormats.IDColumn), Integer)
            End Get
            Set(ByVal value As Integer)
                Me(Me.m_dtPosBarcodeFormats.IDColumn) = value
            End Set
        End Property
        Public Property PrefixMatch() As String
            Get
                Return CType(Me(Me.m_dtPosBarcodeFormats.PrefixMatchColumn), String)
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtPosBarcodeFormats.PrefixMatchColumn) = value
            End Set
        End Property
        Public Property DataFormat() As String
            Get
                Return CType(Me(Me.m_dtPosBarcodeFormats.DataFormatColumn), String)
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtPosBarcodeFormats.DataFormatColumn) = value
            End Set
        End Property

    End Class

    '''<summary>Row event argument class</summary>
    Public Class clsDtPosBarcodeFormatsRowChangeEventArgs
        Inherits EventArgs

        ''' <summary>
        ''' Both values are fixed at construction and exposed read-only.
        ''' </summary>
        Private eventRow As clsDrPosBarcodeFormats
        Private eventAction As DataRowAction

        Public Sub New(ByVal row As clsDrPosBarcodeFormats, ByVal action As DataRowAction)
            MyBase.New()
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        Public ReadOnly Property Row() As clsDrPosBarcodeFormats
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

End Class
