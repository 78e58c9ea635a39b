' Provides data access for the ProductCategory table through four parts: a typed in-memory
' DataTable whose rows are clsDrProductCategory, shared methods that delete rows from the
' database, shared methods that filter a table already loaded in memory, and builders that turn
' typed values into named SqlParameter objects. The builders feed the other methods. Each "@Name"
' becomes a column name in the generated DELETE WHERE clause or in a DataTable.Select filter, so a
' name must match a column exactly. Database work runs on a connection and transaction that the
' caller supplies and owns. The delete and lookup methods each run inside a
' modPerformance.TraceObject and rethrow failures wrapped in ApplicationException, except
' ThreadAbortException, which passes through unwrapped.
Option Strict On
Option Explicit On

Imports System.Data.SqlClient
Imports System.Globalization

Partial Public NotInheritable Class clsDbProductCategory
    
    Partial Public Class clsDtProductCategory
        Inherits System.Data.TypedTableBase(Of clsDrProductCategory)

        ''' <summary>
        ''' Builds an empty table named "ProductCategory". InitClass runs between BeginInit and
        ''' EndInit so the column setup completes as one initialization.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Me.TableName = "ProductCategory"
            Me.BeginInit()
            Me.InitClass()
            Me.EndInit()
        End Sub

        ''' <summary>
        ''' Copies naming and sizing settings from an existing table. CaseSensitive, Locale and
        ''' Namespace are copied only when the source overrides its DataSet's value, so settings the
        ''' source merely inherited stay inherited here. The source table must belong to a DataSet,
        ''' because its DataSet properties are read.
        ''' </summary>
        Friend Sub New(ByVal table As System.Data.DataTable)
            MyBase.New()
            Me.TableName = table.TableName
            If table.CaseSensitive <> table.DataSet.CaseSensitive Then
                Me.CaseSensitive = table.CaseSensitive
            End If
            If table.Locale.ToString <> table.DataSet.Locale.ToString Then
                Me.Locale = table.Locale
            End If
            If table.Namespace <> table.DataSet.Namespace Then
                Me.Namespace = table.Namespace
            End If
            Me.Prefix = table.Prefix
            Me.MinimumCapacity = table.MinimumCapacity
        End Sub

        ''' <summary>
        ''' Deserialization constructor. The base restores schema and rows, then InitVars binds the
        ''' cached column fields to the restored columns; without that step every column property
        ''' would return Nothing.
        ''' </summary>
        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo,
                          ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
            Me.InitVars()
        End Sub

        ''' <summary>
        ''' Each column property returns the field that InitVars set, so it is only as current as
        ''' the last InitVars call and is Nothing if that column name was not found.
        ''' </summary>
        Public ReadOnly Property fldProductCategoryIDColumn() As System.Data.DataColumn
            Get
                Return Me.m_dcfldProductCategoryID
            End Get
        End Property

        Public ReadOnly Property fldProductCategoryDescriptionColumn() As System.Data.DataColumn
            Get
                Return Me.m_dcfldProductCategoryDescription
            End Get
        End Property

        Public ReadOnly Property fldProductCategoryActiveColumn() As System.Data.DataColumn
            Get
                Return Me.m_dcfldProductCategoryActive
            End Get
        End Property

        Public ReadOnly Property ProductCategoryForeColorColumn() As System.Data.DataColumn
            Get
                Return Me.m_dcProductCategoryForeColor
            End Get
        End Property

        Public ReadOnly Property ProductCategoryBackColorColumn() As System.Data.DataColumn
            Get
                Return Me.m_dcProductCategoryBackColor
            End Get
        End Property

        Public ReadOnly Property ProductCategorySortOrderColumn() As System.Data.DataColumn
            Get
                Return Me.m_dcProductCategorySortOrder
            End Get
        End Property

        ''' <summary>
        ''' This is a separate column from fldProductCategoryDescriptionColumn. The table holds both
        ''' a fld-prefixed and an unprefixed description, each with its own field and ItemArray
        ''' position (second and seventh in AddProductCategoryRow).
        ''' </summary>
        Public ReadOnly Property ProductCategoryDescriptionColumn() As System.Data.DataColumn
            Get
                Return Me.m_dcProductCategoryDescription
            End Get
        End Property

        Public ReadOnly Property ProductIDColumn() As System.Data.DataColumn
            Get
                Return Me.m_dcProductID
            End Get
        End Property

        ''' <summary>
        ''' This is a separate column from fldProductCategoryActiveColumn; they are the third and
        ''' ninth values in AddProductCategoryRow.
        ''' </summary>
        Public ReadOnly Property ProductCategoryActiveColumn() As System.Data.DataColumn
            Get
                Return Me.m_dcProductCategoryActive
            End Get
        End Property

        Public ReadOnly Property fldProductCategoryGroupColumn() As System.Data.DataColumn
            Get
                Return Me.m_dcfldProductCategoryGroup
            End Get
        End Property

        ''' <summary>
        ''' Counts every entry in Rows, which includes rows marked Deleted until changes are
        ''' accepted.
        ''' </summary>
        Public Overloads ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property

        ''' <summary>
        ''' The index must lie in 0..Count-1 or Rows throws, and the cast requires the stored row to
        ''' be a clsDrProductCategory.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal index As Integer) As clsDrProductCategory
            Get
                Return CType(Me.Rows(index), clsDrProductCategory)
            End Get
        End Property

        Public Event ProductCategoryRowChanging As ProductCategoryRowChangeEventHandler
        Public Event ProductCategoryRowChanged As ProductCategoryRowChangeEventHandler
        Public Event ProductCategoryRowDeleting As ProductCategoryRowChangeEventHandler
        Public Event ProductCategoryRowDeleted As ProductCategoryRowChangeEventHandler

        ''' <summary>
        ''' The row should come from this table's NewRow. Rows.Add throws if the row already belongs
        ''' to a table or breaks a constraint.
        ''' </summary>
        Public Overloads Sub AddProductCategoryRow(ByVal row As clsDrProductCategory)
            Me.Rows.Add(row)
        End Sub

        ''' <summary>
        ''' Values are assigned by position through ItemArray, so the argument order must match the
        ''' table's column order exactly. A column placed differently would receive the wrong value
        ''' or fail type conversion.
        ''' </summary>
        Public Overloads Function AddProductCategoryRow(
                          ByVal fldProductCategoryID As Int64,
                          ByVal fldProductCategoryDescription As String,
                          ByVal fldProductCategoryActive As Boolean,
                          ByVal ProductCategoryForeColor As String,
                          ByVal ProductCategoryBackColor As String,
                          ByVal ProductCategorySortOrder As Int32,
                          ByVal ProductCategoryDescription As String,
                          ByVal ProductID As Decimal,
                          ByVal ProductCategoryActive As Boolean,
                          ByVal fldProductCategoryGroup As Int32) As clsDrProductCategory
            Dim rowProductCategoryRow As clsDrProductCategory =
                                                   CType(Me.NewRow, clsDrProductCategory)
            rowProductCategoryRow.ItemArray =
                                          New Object() {
                                                  fldProductCategoryID,
                                                  fldProductCategoryDescription,
                                                  fldProductCategoryActive,
                                                  ProductCategoryForeColor,
                                                  ProductCategoryBackColor,
                                                  ProductCategorySortOrder,
                                                  ProductCategoryDescription,
                                                  ProductID,
                                                  ProductCategoryActive,
                                                  fldProductCategoryGroup}
            ' Rows.Add applies the table's constraints. On a violation it throws, and the new row
            ' stays detached.
            Me.Rows.Add(rowProductCategoryRow)
            Return rowProductCategoryRow
        End Function

        ''' <summary>
        ''' The base Clone copies the schema without rows into a fresh instance made by
        ''' CreateInstance. InitVars then points the clone's cached column fields at the clone's own
        ''' Columns collection.
        ''' </summary>
        Public Overrides Function Clone() As System.Data.DataTable
            Dim cln As clsDtProductCategory = CType(MyBase.Clone, clsDtProductCategory)
            cln.InitVars()
            Return cln
        End Function

        ''' <summary>
        ''' Lets base DataTable operations that create copies, such as Clone and Copy, produce this
        ''' typed class, which is why the CType in Clone succeeds.
        ''' </summary>
        Protected Overrides Function CreateInstance() As System.Data.DataTable
            Return New clsDtProductCategory
        End Function

        ''' <summary>
        ''' Looks up each cached column by name in Columns. A name missing from the collection
        ''' leaves that field Nothing instead of throwing. This must run after the columns exist, as
        ''' it does in the deserialization constructor and in Clone.
        ''' </summary>
        Friend Sub InitVars()
            Me.m_dcfldProductCategoryID = MyBase.Columns(FieldNamefldProductCategoryID)
            Me.m_dcfldProductCategoryDescription = MyBase.Columns(FieldNamefldProductCategoryDescription)
            Me.m_dcfldProductCategoryActive = MyBase.Columns(FieldNamefldProductCategoryActive)
            Me.m_dcProductCategoryForeColor = MyBase.Columns(FieldNameProductCategoryForeColor)
            Me.m_dcProductCategoryBackColor = MyBase.Columns(FieldNameProductCategoryBackColor)
            Me.m_dcProductCategorySortOrder = MyBase.Columns(FieldNameProductCategorySortOrder)
            Me.m_dcProductCategoryDescription = MyBase.Columns(FieldNameProductCategoryDescription)
            Me.m_dcProductID = MyBase.Columns(FieldNameProductID)
            Me.m_dcProductCategoryActive = MyBase.Columns(FieldNameProductCategoryActive)
            Me.m_dcfldProductCategoryGroup = MyBase.Columns(FieldNamefldProductCategoryGroup)
        End Sub

        ''' <summary>
        ''' Cached column references, one per table column. The column properties read them and
        ''' InitVars refreshes them.
        ''' </summary>
        Private m_dcfldProductCategoryID As System.Data.DataColumn
        Private m_dcfldProductCategoryDescription As System.Data.DataColumn
        Private m_dcfldProductCategoryActive As System.Data.DataColumn
        Private m_dcProductCategoryForeColor As System.Data.DataColumn
        Private m_dcProductCategoryBackColor As System.Data.DataColumn
        Private m_dcProductCategorySortOrder As System.Data.DataColumn
        Private m_dcProductCategoryDescription As System.Data.DataColumn
        Private m_dcProductID As System.Data.DataColumn
        Private m_dcProductCategoryActive As System.Data.DataColumn
        Private m_dcfldProductCategoryGroup As System.Data.DataColumn

    End Class


#Region "Delete Methods"

    ''' <summary>
    ''' Deletes the rows whose fldProductCategoryID equals the key, as one parameterized statement
    ''' on the caller's connection and transaction. The connection must already be open, and only
    ''' the command is disposed here. Matching no rows is not an error, because the affected-row
    ''' count is ignored.
    ''' </summary>
    Friend Shared Sub Delete(
            ByVal scConnection As System.Data.SqlClient.SqlConnection,
            ByVal stTransaction As System.Data.SqlClient.SqlTransaction,
            ByVal lngfldProductCategoryID As Int64)
        Using oTrace As New modPerformance.TraceObject
            Try
                Const strSqlStatement As String =
                             "DELETE FROM [ProductCategory] " &
                             "WHERE [fldProductCategoryID] = @fldProductCategoryID"
                Using sqlstCommand As New SqlClient.SqlCommand(strSqlStatement, scConnection, stTransaction)
                    sqlstCommand.CommandTimeout = 60
                    sqlstCommand.Parameters.AddWithValue("@fldProductCategoryID", lngfldProductCategoryID)
                    sqlstCommand.ExecuteNonQuery()
                End Using

            Catch exThread As Threading.ThreadAbortException
                ' A thread abort is traced and rethrown as is, so it is not wrapped like the
                ' errors below.
                oTrace.Exception(exThread)
                Throw

            Catch ex As Exception
                oTrace.Exception(ex)
                ' Other failures are wrapped with the method and table name, keeping the original
                ' as InnerException. A caller looking for a SqlException must therefore inspect
                ' InnerException.
                Throw New System.ApplicationException(
                                          "clsDbProductCategory.Delete: " &
                                          "Error deleting data from table ""ProductCategory"": " &
                                          ex.Message,
                                          ex)
            End Try
        End Using
    End Sub


    ''' <summary>
    ''' Deletes the rows that match every supplied parameter, joined with AND, using each parameter
    ''' name without its "@" as the column name. With no parameters no WHERE is added, so the
    ''' statement deletes every row in ProductCategory.
    ''' </summary>
    Friend Shared Sub Delete(
            ByVal scConnection As System.Data.SqlClient.SqlConnection,
            ByVal stTransaction As System.Data.SqlClient.SqlTransaction,
            ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter)
        Using oTrace As New modPerformance.TraceObject
            Try
                Dim lstrCriteria As New List(Of String)
                Dim strSqlStatement As String
                Dim sqlpParam As System.Data.SqlClient.SqlParameter
                strSqlStatement = "DELETE FROM [ProductCategory]"
                For Each sqlpParam In aspParams
                    ' The name check runs before any SQL is built. Its exception is caught and
                    ' wrapped by the outer handler like any other failure.
                    If Not sqlpParam.ParameterName.StartsWith("@") Then
                        Throw New System.ApplicationException(
                                       "Parameter name missing leading '@'. " &
                                       "Parameter: " & sqlpParam.ParameterName)
                    End If
                    ' For example, ParamfldProductCategoryGroup(3) plus
                    ' ParamfldProductCategoryActive(True) yields "DELETE FROM [ProductCategory]
                    ' WHERE [fldProductCategoryGroup] = @fldProductCategoryGroup AND
                    ' [fldProductCategoryActive] = @fldProductCategoryActive". Trim strips "@"
                    ' from both ends of the name. A DBNull.Value parameter yields "= NULL", which
                    ' under default ANSI_NULLS matches no row.
                    lstrCriteria.Add("[" & sqlpParam.ParameterName.Trim("@"c) & "]" &
                                     " = " & sqlpParam.ParameterName)
                Next
                If lstrCriteria.Count > 0 Then
                    strSqlStatement &=
                                " WHERE " & Join(lstrCriteria.ToArray, " AND ")
                End If

                Using sqlstCommand As New SqlClient.SqlCommand(strSqlStatement, scConnection, stTransaction)
                    sqlstCommand.CommandTimeout = 60
                    ' The caller's parameter objects are attached to this command. A SqlParameter
                    ' can belong to only one parameter collection at a time, so AddRange throws
                    ' for objects still attached to another command.
                    sqlstCommand.Parameters.AddRange(aspParams)
                    sqlstCommand.ExecuteNonQuery()
                End Using

            Catch exThread As Threading.ThreadAbortException
                oTrace.Exception(exThread)
                Throw

            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New System.ApplicationException(
                                          "clsDbProductCategory.Delete: " &
                                          "Error deleting data from table ""ProductCategory"": " &
                                          ex.Message, ex)
            End Try
        End Using
    End Sub

#End Region

#Region "Select (Lookup) Methods"

    ''' <summary>
    ''' Returns the first row of an in-memory table that matches all parameters, without touching
    ''' the database. The parameters only supply column names and values for a DataTable.Select
    ''' filter. The result is Nothing when no row matches. With no parameters the filter is empty
    ''' and Select returns every row, so the first of those comes back.
    ''' </summary>
    Friend Shared Function LookupDataRowFromTable(
                                ByVal dtTable As clsDtProductCategory,
                                ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDrProductCategory
        Using oTrace As New modPerformance.TraceObject
            Dim strCriteria As New List(Of String)
            Dim aryDrReturn() As clsDrProductCategory
            Try
                Dim sqlpParam As System.Data.SqlClient.SqlParameter
                For Each sqlpParam In aspParams
                    If Not sqlpParam.ParameterName.StartsWith("@") Then
                        Throw New System.ApplicationException(
                               "Parameter name missing leading '@'. " &
                               "Parameter: " & sqlpParam.ParameterName)
                    End If
                    ' The type tests run in this order, so a String such as "123" is quoted as
                    ' text instead of being treated as a number, and Boolean and Date are rendered
                    ' before the IsNumeric catch-all. For example,
                    ' "@fldProductCategoryDescription" with "O'Brien" gives
                    ' "fldProductCategoryDescription = 'O''Brien'", doubling the quote as the
                    ' filter syntax requires.
                    If TypeOf sqlpParam.Value Is String Then
                        strCriteria.Add(
                                      sqlpParam.ParameterName.Substring(1) & " = " &
                                      "'" & CStr(sqlpParam.Value) _
                                         .Replace("'", "''") & "'"
                        )
                    ElseIf TypeOf sqlpParam.Value Is Boolean Then
                        ' CStr of a Boolean gives "True" or "False", which the filter expression
                        ' syntax accepts as literals.
                        strCriteria.Add(
                                      sqlpParam.ParameterName.Substring(1) & " = " &
                                      CStr(CBool(sqlpParam.Value))
                        )
                    ElseIf TypeOf sqlpParam.Value Is Date Then
                        ' Dates use the #...# literal with invariant formatting, so the filter
                        ' does not change with the current culture, and seven fractional-second
                        ' digits keep full tick precision.
                        strCriteria.Add(
                                      String.Format(
                                                 CultureInfo.InvariantCulture.DateTimeFormat,
                                                       sqlpParam.ParameterName.Substring(1) & " = " &
                                                       "#{0:MM/dd/yyyy HH:mm:ss.fffffff}#",
                                                       sqlpParam.Value)
                        )
                    ElseIf IsNumeric(sqlpParam.Value) Then
                        ' Invariant number formatting keeps "." as the decimal separator.
                        ' ProductID 12.5 gives "ProductID = 12.5" even under a culture that writes
                        ' "12,5".
                        strCriteria.Add(
                                      String.Format(
                                                 CultureInfo.InvariantCulture.NumberFormat,
                                                       sqlpParam.ParameterName.Substring(1) & " = " &
                                                       "{0}",
                                                       sqlpParam.Value)
                        )
                    ElseIf TypeOf sqlpParam.Value Is System.Guid Then
                        strCriteria.Add(
                                      sqlpParam.ParameterName.Substring(1) & " = " &
                                      "'" & sqlpParam.Value.ToString & "'"
                        )
                    Else
                        ' Any other value type lands here, including DBNull.Value from the
                        ' nullable builders, so null criteria cannot be used in lookups. A Value
                        ' of Nothing fails on GetType, and that error is wrapped by the outer
                        ' handler.
                        Throw New System.ApplicationException(
                                       "Cannot select by data type '" &
                                       sqlpParam.Value.GetType.ToString &
                                       "' on field [" &
                                       sqlpParam.ParameterName.Substring(1) &
                                       "]"
                        )
                    End If
                Next

                ' Clauses are joined with AND. Only element 0 of the matches is returned, and any
                ' further matches are ignored.
                aryDrReturn = CType(dtTable.Select(String.Join(" AND ", strCriteria.ToArray)), clsDrProductCategory())
                If aryDrReturn Is Nothing OrElse aryDrReturn.Length = 0 Then
                    Return Nothing
                Else
                    Return aryDrReturn(0)
                End If

            Catch exThread As Threading.ThreadAbortException
                ' Thread aborts pass through here without tracing or wrapping.
                Throw

            Catch ex As Exception
                oTrace.Exception(ex)
                ' Wrapped with the method and table name, keeping the original exception as
                ' InnerException.
                Throw New System.ApplicationException(
                          "clsDbProductCategory.LookupDataRowFromTable: " &
                          "Error filtering data in table ""ProductCategory"": " &
                          ex.Message,
                          ex)
            End Try
        End Using
    End Function


    ''' <summary>
    ''' Builds the filter the same way as LookupDataRowFromTable but copies every match into a new
    ''' clsDtProductCategory. ImportRow keeps each row's values and RowState, and the copies are
    ''' independent of dtTable, so editing a returned row leaves the source unchanged. No match
    ''' gives an empty table, not Nothing.
    ''' </summary>
    Friend Shared Function LookupDataTableFromTable(
                                ByVal dtTable As clsDtProductCategory,
                                ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDtProductCategory
        Using oTrace As New modPerformance.TraceObject
            Dim strCriteria As New List(Of String)
            Try
                Dim sqlpParam As System.Data.SqlClient.SqlParameter
                Dim aryDrReturn() As clsDrProductCategory
                Dim DrRow As clsDrProductCategory
                Dim dtReturn As New clsDtProductCategory
                For Each sqlpParam In aspParams
                    If Not sqlpParam.ParameterName.StartsWith("@") Then
                        Throw New System.ApplicationException(
                               "Parameter name missing leading '@'. " &
                               "Parameter: " & sqlpParam.ParameterName)
                    End If
                    If TypeOf sqlpParam.Value Is String Then
                        strCriteria.Add(
                                        sqlpParam.ParameterName.Substring(1) & " = " &
                                        "'" & CStr(sqlpParam.Value).Replace("'", "''") & "'"
                        )
                    ElseIf TypeOf sqlpParam.Value Is Boolean Then
                        strCriteria.Add(
                                        sqlpParam.ParameterName.Substring(1) & " = " &
                                        CStr(CBool(sqlpParam.Value))
                        )
                    ElseIf TypeOf sqlpParam.Value Is Date Then
                        strCriteria.Add(
                                      String.Format(
                                                 CultureInfo.InvariantCulture.DateTimeFormat,
                                                       sqlpParam.ParameterName.Substring(1) & " = " &
                                                       "#{0:MM/dd/yyyy HH:mm:ss.fffffff}#",
                                                       sqlpParam.Value)
                        )
                    ElseIf IsNumeric(sqlpParam.Value) Then
                        strCriteria.Add(
                                      String.Format(
                                                 CultureInfo.InvariantCulture.NumberFormat,
                                                       sqlpParam.ParameterName.Substring(1) & " = " &
                                                       "{0}",
                                                       sqlpParam.Value)
                        )
                    ElseIf TypeOf sqlpParam.Value Is System.Guid Then
                        strCriteria.Add(
                                        sqlpParam.ParameterName.Substring(1) & " = " &
                                        "'" & sqlpParam.Value.ToString & "'"
                        )
                    Else
                        Throw New System.ApplicationException(
                                       "Cannot select by data type '" &
                                       sqlpParam.Value.GetType.ToString &
                                       "' on field [" &
                                       sqlpParam.ParameterName.Substring(1) &
                                       "]"
                        )
                    End If
                Next
                aryDrReturn = CType(dtTable.Select(String.Join(" AND ", strCriteria.ToArray())), clsDrProductCategory())
                If Not aryDrReturn Is Nothing Then
                    For Each DrRow In aryDrReturn
                        dtReturn.ImportRow(DrRow)
                    Next
                End If
                Return dtReturn

            Catch exThread As Threading.ThreadAbortException
                Throw

            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New System.ApplicationException(
                        "clsDbProductCategory.LookupDataTableFromTable: Error filtering data in table ""ProductCategory"": " &
                        ex.Message,
                        ex)
            End Try
        End Using
    End Function

#End Region

#Region "Parameter Builder Methods"

    ''' <summary>
    ''' Typed BigInt to carry the Int64 key without narrowing.
    ''' </summary>
    Friend Shared Function ParamfldProductCategoryID(ByVal lngfldProductCategoryID As Int64) As System.Data.SqlClient.SqlParameter
        Return New System.Data.SqlClient.SqlParameter With {
                                                    .ParameterName = "@fldProductCategoryID",
                                                    .SqlDbType = System.Data.SqlDbType.BigInt,
                                                    .Value = lngfldProductCategoryID
                                             }
    End Function

    Friend Shared Function ParamfldProductCategoryDescription(ByVal strfldProductCategoryDescription As String) As System.Data.SqlClient.SqlParameter
        Return New System.Data.SqlClient.SqlParameter With {
                                                    .ParameterName = "@fldProductCategoryDescription",
                                                    .SqlDbType = System.Data.SqlDbType.VarChar,
                                                    .Value = strfldProductCategoryDescription
                                             }
    End Function


    ''' <summary>
    ''' Builds a "contains" pattern for LIKE. "[" is escaped first, so the brackets added later for
    ''' "%" and "_" are not escaped again; "50%_off" becomes "%50[%][_]off%". The input must not be
    ''' Nothing, because Replace is called on it.
    ''' </summary>
    Friend Shared Function LikeParamfldProductCategoryDescription(ByVal strfldProductCategoryDescription As String) As System.Data.SqlClient.SqlParameter
        Return New System.Data.SqlClient.SqlParameter With {
                                                    .ParameterName = "@fldProductCategoryDescription",
                                                    .SqlDbType = System.Data.SqlDbType.VarChar,
                                                    .Value = "%" & strfldProductCategoryDescription.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"
                                             }
    End Function

    Friend Shared Function ParamfldProductCategoryActive(ByVal blnfldProductCategoryActive As Boolean) As System.Data.SqlClient.SqlParameter
        Return New System.Data.SqlClient.SqlParameter With {
                                                    .ParameterName = "@fldProductCategoryActive",
                                                    .SqlDbType = System.Data.SqlDbType.Bit,
                                                    .Value = blnfldProductCategoryActive
                                             }
    End Function

    ''' <summary>
    ''' Nothing becomes DBNull.Value, which sends SQL NULL, whereas a Value left as Nothing would
    ''' leave the parameter without any value.
    ''' </summary>
    Friend Shared Function ParamProductCategoryForeColor(ByVal strProductCategoryForeColor As String) As System.Data.SqlClient.SqlParameter
        Dim sqlParameter As New System.Data.SqlClient.SqlParameter
        sqlParameter.ParameterName = "@ProductCategoryForeColor"
        sqlParameter.SqlDbType = System.Data.SqlDbType.Char
        If strProductCategoryForeColor Is Nothing Then
            sqlParameter.Value = System.DBNull.Value
        Else
            sqlParameter.Value = strProductCategoryForeColor
        End If
        Return sqlParameter
    End Function


    ''' <summary>
    ''' Uses the same bracket escaping and "%" wrapping as LikeParamfldProductCategoryDescription,
    ''' under the same name as the exact-match builder.
    ''' </summary>
    Friend Shared Function LikeParamProductCategoryForeColor(ByVal strProductCategoryForeColor As String) As System.Data.SqlClient.SqlParameter
        Return New System.Data.SqlClient.SqlParameter With {
                                                    .ParameterName = "@ProductCategoryForeColor",
                                                    .SqlDbType = System.Data.SqlDbType.Char,
                                                    .Value = "%" & strProductCategoryForeColor.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"
                                             }
    End Function


    ''' <summary>
    ''' Nothing becomes DBNull.Value so the command sends SQL NULL for a missing back colour.
    ''' </summary>
    Friend Shared Function ParamProductCategoryBackColor(ByVal strProductCategoryBackColor As String) As System.Data.SqlClient.SqlParameter
        Dim sqlParameter As New System.Data.SqlClient.SqlParameter
        sqlParameter.ParameterName = "@ProductCategoryBackColor"
        sqlParameter.SqlDbType = System.Data.SqlDbType.Char
        If strProductCategoryBackColor Is Nothing Then
            sqlParameter.Value = System.DBNull.Value
        Else
            sqlParameter.Value = strProductCategoryBackColor
        End If
        Return sqlParameter
    End Function


    ''' <summary>
    ''' Uses the same escaping order as the other Like builders. For example, "a_b" becomes
    ''' "%a[_]b%".
    ''' </summary>
    Friend Shared Function LikeParamProductCategoryBackColor(ByVal strProductCategoryBackColor As String) As System.Data.SqlClient.SqlParameter
        Return New System.Data.SqlClient.SqlParameter With {
                                                    .ParameterName = "@ProductCategoryBackColor",
                                                    .SqlDbType = System.Data.SqlDbType.Char,
                                                    .Value = "%" & strProductCategoryBackColor.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"
                                             }
    End Function


    ''' <summary>
    ''' An empty Int32? becomes DBNull.Value. A present value boxes to a plain Int32, not a
    ''' Nullable.
    ''' </summary>
    Friend Shared Function ParamProductCategorySortOrder(ByVal intProductCategorySortOrder As Int32?) As System.Data.SqlClient.SqlParameter
        Dim sqlParameter As New System.Data.SqlClient.SqlParameter
        sqlParameter.ParameterName = "@ProductCategorySortOrder"
        sqlParameter.SqlDbType = System.Data.SqlDbType.Int
        If Not intProductCategorySortOrder.HasValue Then
            sqlParameter.Value = System.DBNull.Value
        Else
            sqlParameter.Value = intProductCategorySortOrder
        End If
        Return sqlParameter
    End Function

    ''' <summary>
    ''' NVarChar keeps Unicode text, unlike the VarChar used for the fld-prefixed description.
    ''' Nothing maps to DBNull.Value.
    ''' </summary>
    Friend Shared Function ParamProductCategoryDescription(ByVal strProductCategoryDescription As String) As System.Data.SqlClient.SqlParameter
        Dim sqlParameter As New System.Data.SqlClient.SqlParameter
        sqlParameter.ParameterName = "@ProductCategoryDescription"
        sqlParameter.SqlDbType = System.Data.SqlDbType.NVarChar
        If strProductCategoryDescription Is Nothing Then
            sqlParameter.Value = System.DBNull.Value
        Else
            sqlParameter.Value = strProductCategoryDescription
        End If
        Return sqlParameter
    End Function


    ''' <summary>
    ''' Uses the same escaping as the other Like builders but typed NVarChar to match
    ''' ParamProductCategoryDescription.
    ''' </summary>
    Friend Shared Function LikeParamProductCategoryDescription(ByVal strProductCategoryDescription As String) As System.Data.SqlClient.SqlParameter
        Return New System.Data.SqlClient.SqlParameter With {
                                                    .ParameterName = "@ProductCategoryDescription",
                                                    .SqlDbType = System.Data.SqlDbType.NVarChar,
                                                    .Value = "%" & strProductCategoryDescription.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"
                                             }
    End Function


    ''' <summary>
    ''' An empty Decimal? becomes DBNull.Value, and a present value is stored as a boxed Decimal.
    ''' </summary>
    Friend Shared Function ParamProductID(ByVal decProductID As Decimal?) As System.Data.SqlClient.SqlParameter
        Dim sqlParameter As New System.Data.SqlClient.SqlParameter
        sqlParameter.ParameterName = "@ProductID"
        sqlParameter.SqlDbType = System.Data.SqlDbType.Decimal
        If Not decProductID.HasValue Then
            sqlParameter.Value = System.DBNull.Value
        Else
            sqlParameter.Value = decProductID
        End If
        Return sqlParameter
    End Function

    ''' <summary>
    ''' A three-state input: True, False, or no value sent as SQL NULL. This differs from
    ''' ParamfldProductCategoryActive, which cannot express NULL.
    ''' </summary>
    Friend Shared Function ParamProductCategoryActive(ByVal blnProductCategoryActive As Boolean?) As System.Data.SqlClient.SqlParameter
        Dim sqlParameter As New System.Data.SqlClient.SqlParameter
        sqlParameter.ParameterName = "@ProductCategoryActive"
        sqlParameter.SqlDbType = System.Data.SqlDbType.Bit
        If Not blnProductCategoryActive.HasValue Then
            sqlParameter.Value = System.DBNull.Value
        Else
            sqlParameter.Value = blnProductCategoryActive
        End If
        Return sqlParameter
    End Function

    ''' <summary>
    ''' An empty Int32? becomes DBNull.Value, which LookupDataRowFromTable and
    ''' LookupDataTableFromTable reject as an unsupported type.
    ''' </summary>
    Friend Shared Function ParamfldProductCategoryGroup(ByVal intfldProductCategoryGroup As Int32?) As System.Data.SqlClient.SqlParameter
        Dim sqlParameter As New System.Data.SqlClient.SqlParameter
        sqlParameter.ParameterName = "@fldProductCategoryGroup"
        sqlParameter.SqlDbType = System.Data.SqlDbType.Int
        If Not intfldProductCategoryGroup.HasValue Then
            sqlParameter.Value = System.DBNull.Value
        Else
            sqlParameter.Value = intfldProductCategoryGroup
        End If
        Return sqlParameter
    End Function


#End Region

End Class
