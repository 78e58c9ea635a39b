' Removes rows from the ProductBarcodes SQL table, filters in-memory ProductBarcodes tables,
' builds typed SqlParameter objects for its columns, and defines the typed DataTable that holds
' those rows. The Param and LikeParam functions name each parameter "@" plus a column name. The
' Delete and Lookup routines turn that name back into the column they filter on, joining every
' parameter with AND. Delete sends the filter to SQL Server with the values still bound as
' parameters. The Lookup functions instead write the values into a DataTable.Select expression and
' run it against a clsDtProductBarcodes instance. Exceptions other than thread aborts are wrapped
' in an ApplicationException that names the routine and keeps the original as InnerException.
Option Explicit On
Option Strict On

Imports System.Data.SqlClient
Imports System.Runtime.Serialization

Partial Public NotInheritable Class clsDbProductBarcodes

#Region "Delete"

    ''' <summary>
    ''' Deletes records.
    ''' </summary>
    Friend Shared Sub Delete( _
        ByVal scConnection As SqlConnection, _
        ByVal ParamArray aspParams() As SqlParameter)

        ' oTrace is disposed on every exit path, including exceptions, and each catch hands the
        ' exception to it before rethrowing.
        Using oTrace As New TraceObject
            Try

                Dim strSQL As String
                Dim lstFilters As New List(Of String)

                strSQL = "DELETE " & _
                         "FROM [ProductBarcodes]"

                ' Each parameter becomes an equality filter on the column of the same name;
                ' "@fldProductCode" gives "[fldProductCode] = @fldProductCode", so values never
                ' enter the SQL text.
                For Each spParam As SqlParameter In aspParams
                    ' This exception is raised inside the Try, so the general catch below wraps it
                    ' a second time before the caller sees it.
                    If Not spParam.ParameterName.StartsWith("@"c) Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' Trim strips "@" from both ends of the name, not just the leading one.
                    lstFilters.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next

                ' With no parameters no WHERE clause is added, so every row in ProductBarcodes is
                ' deleted.
                If lstFilters.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstFilters.ToArray, " AND ")
                End If

                Using cmSQL As New SqlCommand(strSQL, scConnection)
                    cmSQL.CommandTimeout = 60
                    ' The same parameter objects are attached, so their names match the
                    ' placeholders written into the WHERE clause above.
                    cmSQL.Parameters.AddRange(aspParams)
                    cmSQL.ExecuteNonQuery()
                End Using
            Catch ex As Threading.ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                ' Any other failure, including a bad parameter name, becomes an
                ' ApplicationException whose message carries the original message.
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbProductBarcodes.Delete: Error deleting data from table ""ProductBarcodes"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Deletes a record.
    ''' </summary>
    Friend Shared Sub Delete( _
        ByVal scConnection As SqlConnection, _
        ByVal stTransaction As SqlTransaction, _
        ByVal strfldProductCode As String, _
        ByVal lngfldProductAltBarcodes As Long)

        Using oTrace As New TraceObject
            Try

                Dim strSQL As String
                ' Both columns are matched, so only rows with this exact product code and barcode
                ' pair are removed.
                strSQL = "DELETE " & _
                         "FROM [ProductBarcodes] " & _
                         "WHERE [fldProductCode] = @fldProductCode " & _
                         "AND [fldProductAltBarcodes] = @fldProductAltBarcodes"

                ' The command joins stTransaction, which must belong to scConnection, so the
                ' delete is committed or rolled back with that transaction.
                Using cmSQL As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmSQL.CommandTimeout = 60
                    ' AddWithValue infers the types from the .NET values: String gives NVarChar
                    ' and Long gives BigInt, unlike ParamfldProductCode, which sets VarChar.
                    cmSQL.Parameters.AddWithValue("@fldProductCode", strfldProductCode)
                    cmSQL.Parameters.AddWithValue("@fldProductAltBarcodes", lngfldProductAltBarcodes)
                    cmSQL.ExecuteNonQuery()
                End Using
            Catch ex As Threading.ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbProductBarcodes.Delete: Error deleting data from table ""ProductBarcodes"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Deletes records.
    ''' </summary>
    Friend Shared Sub Delete( _
        ByVal scConnection As SqlConnection, _
        ByVal stTransaction As SqlTransaction, _
        ByVal ParamArray aspParams() As SqlParameter)

        Using oTrace As New TraceObject
            Try

                Dim strSQL As String
                Dim lstFilters As New List(Of String)

                strSQL = "DELETE " & _
                         "FROM [ProductBarcodes]"

                ' Same filter building as the overload without a transaction, including deleting
                ' every row when no parameters are given.
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@"c) Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    lstFilters.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next

                If lstFilters.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstFilters.ToArray, " AND ")
                End If

                Using cmSQL As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmSQL.CommandTimeout = 60
                    cmSQL.Parameters.AddRange(aspParams)
                    cmSQL.ExecuteNonQuery()
                End Using
            Catch ex As Threading.ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbProductBarcodes.Delete: Error deleting data from table ""ProductBarcodes"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

#End Region

#Region "Lookup"

    ''' <summary>
    ''' Finds the first row in a table matching the parameters.
    ''' </summary>
    Friend Shared Function LookupDataRowFromTable( _
        ByVal dtTable As clsDtProductBarcodes, _
        ByVal ParamArray aspParams() As SqlParameter) As clsDrProductBarcodes

        ' Works only on the rows already loaded in dtTable; the database is not queried.
        Using oTrace As New TraceObject
            Dim lstFilters As New List(Of String)
            Try

                Dim adrRows() As clsDrProductBarcodes

                ' Values are written as literals into a DataTable.Select expression, and
                ' Substring(1) drops just the first "@" to get the column name.
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@"c) Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' Strings are quoted with embedded single quotes doubled: "AB'C" gives
                    ' fldProductCode = 'AB''C'.
                    If TypeOf spParam.Value Is String Then
                        lstFilters.Add(spParam.ParameterName.Substring(1) & " = '" & CStr(spParam.Value).Replace("'", "''") & "'")
                    ElseIf TypeOf spParam.Value Is Boolean Then
                        ' CStr of a Boolean yields True or False, which the Select expression
                        ' syntax accepts as literals.
                        lstFilters.Add(spParam.ParameterName.Substring(1) & " = " & CStr(CBool(spParam.Value)))
                    ElseIf TypeOf spParam.Value Is DateTime Then
                        ' Dates go between # marks in month-first invariant form with seven
                        ' fractional digits, so the current culture cannot change how the literal
                        ' is read.
                        lstFilters.Add(String.Format(Globalization.CultureInfo.InvariantCulture.DateTimeFormat, spParam.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", spParam.Value))
                    ElseIf IsNumeric(spParam.Value) Then
                        ' Strings were tested first, so only non-string numbers reach here; Long
                        ' 123 gives fldProductAltBarcodes = 123, with invariant formatting so
                        ' decimals always use a point.
                        lstFilters.Add(String.Format(Globalization.CultureInfo.InvariantCulture.NumberFormat, spParam.ParameterName.Substring(1) & " = {0}", spParam.Value))
                    ElseIf TypeOf spParam.Value Is Guid Then
                        ' A Guid is compared as quoted text.
                        lstFilters.Add(spParam.ParameterName.Substring(1) & " = '" & spParam.Value.ToString() & "'")
                    Else
                        ' Any other type throws, including DBNull; a parameter from
                        ' ParamfldProductAltSupplierCode(Nothing) cannot be used for lookup.
                        Throw New ApplicationException("Cannot select by data type '" & spParam.Value.GetType().ToString() & "' on field [" & spParam.ParameterName.Substring(1) & "]")
                    End If
                Next

                ' With no parameters the joined filter is empty and Select returns every row. The
                ' array cast works because Select builds its result with the type given by
                ' GetRowType.
                adrRows = DirectCast(dtTable.Select(String.Join(" AND ", lstFilters.ToArray)), clsDrProductBarcodes())
                ' No match gives Nothing; otherwise the first row in the order Select returned.
                If adrRows Is Nothing OrElse adrRows.Length = 0 Then
                    Return Nothing
                End If
                Return adrRows(0)
            Catch ex As Threading.ThreadAbortException
                ' Unlike Delete, a thread abort here is rethrown without being traced.
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbProductBarcodes.LookupDataRowFromTable: Error filtering data in table ""ProductBarcodes"": " & ex.Message, ex)
            End Try
        End Using

    End Function

    ''' <summary>
    ''' Copies the rows in a table matching the parameters into a new table.
    ''' </summary>
    Friend Shared Function LookupDataTableFromTable( _
        ByVal dtTable As clsDtProductBarcodes, _
        ByVal ParamArray aspParams() As SqlParameter) As clsDtProductBarcodes

        Using oTrace As New TraceObject
            Dim lstFilters As New List(Of String)
            Dim adrRows() As clsDrProductBarcodes
            Dim dtResult As clsDtProductBarcodes
            Try

                ' A fresh typed table gives ImportRow the same columns to copy into.
                dtResult = New clsDtProductBarcodes

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@"c) Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    If TypeOf spParam.Value Is String Then
                        lstFilters.Add(spParam.ParameterName.Substring(1) & " = '" & CStr(spParam.Value).Replace("'", "''") & "'")
                    ElseIf TypeOf spParam.Value Is Boolean Then
                        lstFilters.Add(spParam.ParameterName.Substring(1) & " = " & CStr(CBool(spParam.Value)))
                    ElseIf TypeOf spParam.Value Is DateTime Then
                        lstFilters.Add(String.Format(Globalization.CultureInfo.InvariantCulture.DateTimeFormat, spParam.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", spParam.Value))
                    ElseIf IsNumeric(spParam.Value) Then
                        lstFilters.Add(String.Format(Globalization.CultureInfo.InvariantCulture.NumberFormat, spParam.ParameterName.Substring(1) & " = {0}", spParam.Value))
                    ElseIf TypeOf spParam.Value Is Guid Then
                        lstFilters.Add(spParam.ParameterName.Substring(1) & " = '" & spParam.Value.ToString() & "'")
                    Else
                        Throw New ApplicationException("Cannot select by data type '" & spParam.Value.GetType().ToString() & "' on field [" & spParam.ParameterName.Substring(1) & "]")
                    End If
                Next

                adrRows = DirectCast(dtTable.Select(String.Join(" AND ", lstFilters.ToArray)), clsDrProductBarcodes())
                If adrRows IsNot Nothing Then
                    For Each drRow As clsDrProductBarcodes In adrRows
                        ' ImportRow copies values and row state, so edits to the returned rows do
                        ' not touch dtTable.
                        dtResult.ImportRow(drRow)
                    Next
                End If
            Catch ex As Threading.ThreadAbortException
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbProductBarcodes.LookupDataTableFromTable: Error filtering data in table ""ProductBarcodes"": " & ex.Message, ex)
            End Try
            ' Reached only when the Try finished; any failure has already been rethrown.
            Return dtResult
        End Using

    End Function

#End Region

#Region "Parameters"

    ''' <summary>
    ''' Parameter for the column [fldProductCode].
    ''' </summary>
    Friend Shared Function ParamfldProductCode(ByVal strfldProductCode As String) As SqlParameter
        ' VarChar is set explicitly, so the value is sent as non-Unicode text.
        Return New SqlParameter With {.ParameterName = "@fldProductCode", .SqlDbType = SqlDbType.VarChar, .Value = strfldProductCode}
    End Function

    ''' <summary>
    ''' Like parameter for the column [fldProductCode].
    ''' </summary>
    Friend Shared Function LikeParamfldProductCode(ByVal strfldProductCode As String) As SqlParameter
        ' "[" is escaped first; otherwise the brackets added for "%" and "_" would be escaped
        ' again. "A_1" gives "%A[_]1%", a contains-match for LIKE. The argument must not be
        ' Nothing.
        Return New SqlParameter With {.ParameterName = "@fldProductCode", .SqlDbType = SqlDbType.VarChar, .Value = "%" & strfldProductCode.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"}
    End Function

    ''' <summary>
    ''' Parameter for the column [fldProductAltBarcodes].
    ''' </summary>
    Friend Shared Function ParamfldProductAltBarcodes(ByVal lngfldProductAltBarcodes As Long) As SqlParameter
        Return New SqlParameter With {.ParameterName = "@fldProductAltBarcodes", .SqlDbType = SqlDbType.BigInt, .Value = lngfldProductAltBarcodes}
    End Function

    ''' <summary>
    ''' Parameter for the column [fldProductAltSupplier].
    ''' </summary>
    Friend Shared Function ParamfldProductAltSupplier(ByVal strfldProductAltSupplier As String) As SqlParameter
        ' Same shape as the product code parameter, also VarChar.
        Return New SqlParameter With {.ParameterName = "@fldProductAltSupplier", .SqlDbType = SqlDbType.VarChar, .Value = strfldProductAltSupplier}
    End Function

    ''' <summary>
    ''' Like parameter for the column [fldProductAltSupplier].
    ''' </summary>
    Friend Shared Function LikeParamfldProductAltSupplier(ByVal strfldProductAltSupplier As String) As SqlParameter
        Return New SqlParameter With {.ParameterName = "@fldProductAltSupplier", .SqlDbType = SqlDbType.VarChar, .Value = "%" & strfldProductAltSupplier.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"}
    End Function

    ''' <summary>
    ''' Parameter for the column [fldProductAltSupplierCode].
    ''' </summary>
    Friend Shared Function ParamfldProductAltSupplierCode(ByVal strfldProductAltSupplierCode As String) As SqlParameter
        ' Nothing maps to DBNull.Value, matching the nullable supplier code column in InitClass.
        Dim spParam As New SqlParameter
        spParam.ParameterName = "@fldProductAltSupplierCode"
        spParam.SqlDbType = SqlDbType.NVarChar
        If strfldProductAltSupplierCode Is Nothing Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = strfldProductAltSupplierCode
        End If
        Return spParam
    End Function

    ''' <summary>
    ''' Like parameter for the column [fldProductAltSupplierCode].
    ''' </summary>
    Friend Shared Function LikeParamfldProductAltSupplierCode(ByVal strfldProductAltSupplierCode As String) As SqlParameter
        ' Same escaping order as the other LIKE helpers, but typed NVarChar to match the plain
        ' parameter for this column.
        Return New SqlParameter With {.ParameterName = "@fldProductAltSupplierCode", .SqlDbType = SqlDbType.NVarChar, .Value = "%" & strfldProductAltSupplierCode.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"}
    End Function

#End Region

    Partial Public Class clsDtProductBarcodes
        Inherits Data.TypedTableBase(Of clsDrProductBarcodes)

        ''' <summary>
        ''' These fields cache the table's columns; InitClass sets them for a new table and InitVars
        ''' rebinds them after cloning or deserialization.
        ''' </summary>
        Private m_dcfldProductCode As Data.DataColumn
        Private m_dcfldProductAltBarcodes As Data.DataColumn
        Private m_dcfldProductAltSupplier As Data.DataColumn
        Private m_dcfldProductAltSupplierCode As Data.DataColumn

        ''' <summary>
        ''' Create a new ProductBarcodesDataTable.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Me.TableName = "ProductBarcodes"
            ' BeginInit and EndInit bracket the column setup so the table is initialised as one
            ' step.
            Me.BeginInit()
            Me.InitClass()
            Me.EndInit()
        End Sub

        ''' <summary>
        ''' Copies table-level settings from another table, setting CaseSensitive, Locale and
        ''' Namespace only where they differ from its DataSet; table.DataSet must not be Nothing. No
        ''' columns are added here, so the column fields stay Nothing.
        ''' </summary>
        Friend Sub New(ByVal table As Data.DataTable)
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

        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            ' The base constructor restores the columns from the serialized data, and InitVars
            ' then points the cached fields at them.
            MyBase.New(info, context)
            Me.InitVars()
        End Sub

        ''' <summary>
        ''' The column [fldProductCode].
        ''' </summary>
        Public ReadOnly Property fldProductCodeColumn() As Data.DataColumn
            Get
                Return Me.m_dcfldProductCode
            End Get
        End Property

        ''' <summary>
        ''' The column [fldProductAltBarcodes].
        ''' </summary>
        Public ReadOnly Property fldProductAltBarcodesColumn() As Data.DataColumn
            Get
                Return Me.m_dcfldProductAltBarcodes
            End Get
        End Property

        ''' <summary>
        ''' The column [fldProductAltSupplier].
        ''' </summary>
        Public ReadOnly Property fldProductAltSupplierColumn() As Data.DataColumn
            Get
                Return Me.m_dcfldProductAltSupplier
            End Get
        End Property

        ''' <summary>
        ''' The column [fldProductAltSupplierCode].
        ''' </summary>
        Public ReadOnly Property fldProductAltSupplierCodeColumn() As Data.DataColumn
            Get
                Return Me.m_dcfldProductAltSupplierCode
            End Get
        End Property

        ''' <summary>
        ''' Gets the number of rows in the table.
        ''' </summary>
        Public ReadOnly Property Count() As Integer
            Get
                ' Rows.Count includes rows marked Deleted whose changes have not been accepted.
                Return Me.Rows.Count
            End Get
        End Property

        Public Default ReadOnly Property Item(ByVal index As Integer) As clsDrProductBarcodes
            Get
                ' The cast succeeds because NewRowFromBuilder makes every row a
                ' clsDrProductBarcodes.
                Return DirectCast(Me.Rows(index), clsDrProductBarcodes)
            End Get
        End Property

        ''' <summary>
        ''' These typed events are raised from the OnRowChanging, OnRowChanged and OnRowDeleted
        ''' overrides below.
        ''' </summary>
        Public Event ProductBarcodesRowChanging As ProductBarcodesRowChangeEventHandler
        Public Event ProductBarcodesRowChanged As ProductBarcodesRowChangeEventHandler
        Public Event ProductBarcodesRowDeleted As ProductBarcodesRowChangeEventHandler

        ''' <summary>
        ''' Add a new ProductBarcodesRow to the table.
        ''' </summary>
        Public Overloads Sub AddProductBarcodesRow(ByVal row As clsDrProductBarcodes)
            Me.Rows.Add(row)
        End Sub

        ''' <summary>
        ''' Add a new ProductBarcodesRow to the table.
        ''' </summary>
        Public Overloads Function AddProductBarcodesRow(ByVal fldProductCode As String, ByVal fldProductAltBarcodes As Long, ByVal fldProductAltSupplier As String, ByVal fldProductAltSupplierCode As String) As clsDrProductBarcodes
            Dim rowProductBarcodesRow As clsDrProductBarcodes = DirectCast(Me.NewRow, clsDrProductBarcodes)
            ' The array order must match the column order set up in InitClass: code, barcode,
            ' supplier, supplier code.
            Dim columnValuesArray() As Object = New Object() {fldProductCode, fldProductAltBarcodes, fldProductAltSupplier, fldProductAltSupplierCode}
            rowProductBarcodesRow.ItemArray = columnValuesArray
            ' Rows.Add enforces AllowDBNull, so a missing product code or supplier is rejected
            ' here rather than when ItemArray is assigned.
            Me.Rows.Add(rowProductBarcodesRow)
            Return rowProductBarcodesRow
        End Function

        ''' <summary>
        ''' Ask for a copy of the structure of Me DataTable
        ''' </summary>
        ''' <returns>A new DataTable with the same schema</returns>
        Public Overrides Function Clone() As Data.DataTable
            ' MyBase.Clone builds the copy through CreateInstance, so the cast holds. InitVars
            ' makes its cached fields refer to the copy's own columns instead of this table's.
            Dim dtTable As clsDtProductBarcodes = DirectCast(MyBase.Clone, clsDtProductBarcodes)
            dtTable.InitVars()
            Return dtTable
        End Function

        ''' <summary>
        ''' Create a new instance of the same type of DataTable
        ''' </summary>
        ''' <returns>An DataTable of same type to Me</returns>
        Protected Overrides Function CreateInstance() As Data.DataTable
            Return New clsDtProductBarcodes
        End Function

        Friend Sub InitVars()
            ' Columns looked up by a name the table does not contain leave the field Nothing.
            Me.m_dcfldProductCode = Me.Columns(FieldNamefldProductCode)
            Me.m_dcfldProductAltBarcodes = Me.Columns(FieldNamefldProductAltBarcodes)
            Me.m_dcfldProductAltSupplier = Me.Columns(FieldNamefldProductAltSupplier)
            Me.m_dcfldProductAltSupplierCode = Me.Columns(FieldNamefldProductAltSupplierCode)
        End Sub

        Private Sub InitClass()
            ' Columns are added in the order AddProductBarcodesRow relies on, and only the
            ' supplier code column accepts nulls.
            Me.m_dcfldProductCode = New Data.DataColumn(FieldNamefldProductCode, GetType(String), Nothing, Data.MappingType.Element)
            Me.m_dcfldProductCode.AllowDBNull = False
            Me.Columns.Add(Me.m_dcfldProductCode)
            Me.m_dcfldProductAltBarcodes = New Data.DataColumn(FieldNamefldProductAltBarcodes, GetType(Long), Nothing, Data.MappingType.Element)
            Me.m_dcfldProductAltBarcodes.AllowDBNull = False
            Me.Columns.Add(Me.m_dcfldProductAltBarcodes)
            Me.m_dcfldProductAltSupplier = New Data.DataColumn(FieldNamefldProductAltSupplier, GetType(String), Nothing, Data.MappingType.Element)
            Me.m_dcfldProductAltSupplier.AllowDBNull = False
            Me.Columns.Add(Me.m_dcfldProductAltSupplier)
            Me.m_dcfldProductAltSupplierCode = New Data.DataColumn(FieldNamefldProductAltSupplierCode, GetType(String), Nothing, Data.MappingType.Element)
            Me.m_dcfldProductAltSupplierCode.AllowDBNull = True
            Me.Columns.Add(Me.m_dcfldProductAltSupplierCode)
        End Sub

        ''' <summary>
        ''' Creates a new ProductBarcodesRow object.
        ''' </summary>
        Public Function NewProductBarcodesRow() As clsDrProductBarcodes
            Return DirectCast(Me.NewRow, clsDrProductBarcodes)
        End Function

        ''' <summary>
        ''' Creates a new ProductBarcodesRow object from a given DataRowBuilder object.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(ByVal builder As Data.DataRowBuilder) As Data.DataRow
            ' Every row the table creates, through NewRow or Select, is a clsDrProductBarcodes,
            ' which is what the DirectCasts in this file rely on.
            Return New clsDrProductBarcodes(builder)
        End Function

        ''' <summary>
        ''' Gets the type of the row object.
        ''' </summary>
        Protected Overrides Function GetRowType() As Type
            ' DataTable uses this type when it builds row arrays, such as the array returned by
            ' Select.
            Return GetType(clsDrProductBarcodes)
        End Function

        ''' <summary>
        ''' Used for changed.
        ''' </summary>
        Protected Overrides Sub OnRowChanged(ByVal e As Data.DataRowChangeEventArgs)
            ' The base call runs first so the untyped RowChanged event fires before the typed one.
            ' The hidden ...Event field is Nothing when no handler is attached, so no event args
            ' are built then.
            MyBase.OnRowChanged(e)
            If (Not (Me.ProductBarcodesRowChangedEvent) Is Nothing) Then
                RaiseEvent ProductBarcodesRowChanged(Me, New clsDtProductBarcodesRowChangeEventArgs(DirectCast(e.Row, clsDrProductBarcodes), e.Action))
            End If
        End Sub

        ''' <summary>
        ''' Used for changing.
        ''' </summary>
        Protected Overrides Sub OnRowChanging(ByVal e As Data.DataRowChangeEventArgs)
            ' Same pattern for the change that is about to happen: the base event fires first,
            ' then the typed one if anyone listens.
            MyBase.OnRowChanging(e)
            If (Not (Me.ProductBarcodesRowChangingEvent) Is Nothing) Then
                RaiseEvent ProductBarcodesRowChanging(Me, New clsDtProductBarcodesRowChangeEventArgs(DirectCast(e.Row, clsDrProductBarcodes), e.Action))
            End If
        End Sub

        ''' <summary>
        ''' Used for deleted.
        ''' </summary>
        Protected Overrides Sub OnRowDeleted(ByVal e As Data.DataRowChangeEventArgs)
            ' Raised after a row is marked deleted; its original values can still be read through
            ' DataRowVersion.Original.
            MyBase.OnRowDeleted(e)
            If (Not (Me.ProductBarcodesRowDeletedEvent) Is Nothing) Then
                RaiseEvent ProductBarcodesRowDeleted(Me, New clsDtProductBarcodesRowChangeEventArgs(DirectCast(e.Row, clsDrProductBarcodes), e.Action))
            End If
        End Sub

    End Class

End Class
