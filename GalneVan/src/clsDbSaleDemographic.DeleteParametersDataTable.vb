' Deletes rows from the SaleDemographic table in SQL Server, filters an in-memory SaleDemographic
' table, builds typed SqlParameters for its columns, and defines the typed DataTable that holds
' those rows. The Param helpers name each parameter "@" plus the column name. Both the Delete
' overloads and the Lookup functions depend on that: they strip the "@" to get back the column to
' match. Delete sends parameterized T-SQL through a connection the caller supplies, optionally
' inside the caller's transaction, while the Lookup functions turn the same parameters into a
' DataTable.Select filter with literal values. The Delete and Lookup methods wrap failures in an
' ApplicationException naming the method, but thread aborts pass through unwrapped.
Option Explicit On
Option Strict On
Option Infer On

Partial Public NotInheritable Class clsDbSaleDemographic

    ''' <summary>
    ''' Removes the row whose key equals intSaleDemographicID with a fixed parameterized statement.
    ''' A key with no matching row is not an error; ExecuteNonQuery just affects zero rows. The
    ''' connection must already be open and must have no pending transaction, because this command
    ''' is given none; use the transaction overload in that case.
    ''' </summary>
    Friend Shared Sub Delete(ByVal scConnection As SqlClient.SqlConnection,
                             ByVal intSaleDemographicID As Integer)
        ' The trace object lives for the whole call and is disposed at End Using, after any
        ' exception has been passed to it and rethrown.
        Using pcoTrace As New modPerformance.TraceObject

            Try
                Const cstrSQL As String =
                    "DELETE FROM [SaleDemographic] WHERE [SaleDemographicID] = @SaleDemographicID"

                Using scCommand As New SqlClient.SqlCommand(cstrSQL, scConnection)
                    ' Sixty seconds replaces the SqlCommand default of thirty.
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddWithValue("@SaleDemographicID", intSaleDemographicID)
                    scCommand.ExecuteNonQuery()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                ' A thread abort is traced and rethrown as it is, so callers see the real abort
                ' and not a wrapped ApplicationException.
                pcoTrace.Exception(ex)
                Throw
            Catch ex As Exception
                pcoTrace.Exception(ex)
                ' Any other failure is wrapped with the method and table name, and the original
                ' exception stays available as InnerException.
                Throw New ApplicationException("clsDbSaleDemographic.Delete: " &
                                               "Error deleting data from table ""SaleDemographic"": " & ex.Message, ex)
            End Try

        End Using
    End Sub

    ''' <summary>
    ''' Deletes every row that matches all the given parameters, ANDed together, each as an equality
    ''' on the column named after the parameter.
    ''' </summary>
    Friend Shared Sub Delete(ByVal scConnection As SqlClient.SqlConnection,
                             ByVal ParamArray aspParams() As SqlClient.SqlParameter)
        Using pcoTrace As New modPerformance.TraceObject

            Try
                Dim strSQL As String
                Dim pspParam As SqlClient.SqlParameter

                Dim lstWhereFields As New List(Of String)

                strSQL = "DELETE FROM [SaleDemographic]"

                For Each pspParam In aspParams
                    ' The column name is taken from the parameter name, so a name without the
                    ' leading "@" is rejected before any SQL is sent.
                    If pspParam.ParameterName.StartsWith("@") = False Then _
                        Throw New ApplicationException("Parameter name missing leading '@'. " &
                                                       "Parameter: " & pspParam.ParameterName)
                    ' For example, ParamSaleID(7) yields "[SaleID] = @SaleID", and adding
                    ' ParamIsGroup(True) gives "DELETE FROM [SaleDemographic] WHERE [SaleID] =
                    ' @SaleID AND [IsGroup] = @IsGroup".
                    lstWhereFields.Add("[" & pspParam.ParameterName.Trim("@"c) & "] = " &
                                       pspParam.ParameterName)
                Next

                ' With no parameters no WHERE clause is added, so the statement deletes every row
                ' in the table.
                If lstWhereFields.Count > 0 Then _
                    strSQL &= " WHERE " & Join(lstWhereFields.ToArray, " AND ")

                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    ' The same parameter objects are attached to the command. An SqlParameter that
                    ' already belongs to another command's collection raises ArgumentException
                    ' here, so pass new ones from the Param helpers.
                    scCommand.Parameters.AddRange(aspParams)
                    scCommand.ExecuteNonQuery()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                pcoTrace.Exception(ex)
                Throw
            Catch ex As Exception
                pcoTrace.Exception(ex)
                Throw New ApplicationException("clsDbSaleDemographic.Delete: " &
                                               "Error deleting data from table ""SaleDemographic"": " & ex.Message, ex)
            End Try

        End Using
    End Sub

    ''' <summary>
    ''' Works like the key-only overload, but enlists the command in stTransaction, which must
    ''' belong to scConnection. The delete then commits or rolls back with the caller's transaction.
    ''' </summary>
    Friend Shared Sub Delete(ByVal scConnection As SqlClient.SqlConnection,
                             ByVal stTransaction As SqlClient.SqlTransaction,
                             ByVal intSaleDemographicID As Integer)
        Using pcoTrace As New modPerformance.TraceObject

            Try
                Const cstrSQL As String =
                    "DELETE FROM [SaleDemographic] WHERE [SaleDemographicID] = @SaleDemographicID"

                Using scCommand As New SqlClient.SqlCommand(cstrSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddWithValue("@SaleDemographicID", intSaleDemographicID)
                    scCommand.ExecuteNonQuery()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                pcoTrace.Exception(ex)
                Throw
            Catch ex As Exception
                pcoTrace.Exception(ex)
                Throw New ApplicationException("clsDbSaleDemographic.Delete: " &
                                               "Error deleting data from table ""SaleDemographic"": " & ex.Message, ex)
            End Try

        End Using
    End Sub

    ''' <summary>
    ''' Works like the ParamArray overload with the same empty-list behaviour, but the command runs
    ''' inside stTransaction, so the deletion depends on the caller's commit.
    ''' </summary>
    Friend Shared Sub Delete(ByVal scConnection As SqlClient.SqlConnection,
                             ByVal stTransaction As SqlClient.SqlTransaction,
                             ByVal ParamArray aspParams() As SqlClient.SqlParameter)
        Using pcoTrace As New modPerformance.TraceObject

            Try
                Dim strSQL As String
                Dim pspParam As SqlClient.SqlParameter

                Dim lstWhereFields As New List(Of String)

                strSQL = "DELETE FROM [SaleDemographic]"

                For Each pspParam In aspParams
                    If pspParam.ParameterName.StartsWith("@") = False Then _
                        Throw New ApplicationException("Parameter name missing leading '@'. " &
                                                       "Parameter: " & pspParam.ParameterName)
                    lstWhereFields.Add("[" & pspParam.ParameterName.Trim("@"c) & "] = " &
                                       pspParam.ParameterName)
                Next

                If lstWhereFields.Count > 0 Then _
                    strSQL &= " WHERE " & Join(lstWhereFields.ToArray, " AND ")

                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    scCommand.ExecuteNonQuery()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                pcoTrace.Exception(ex)
                Throw
            Catch ex As Exception
                pcoTrace.Exception(ex)
                Throw New ApplicationException("clsDbSaleDemographic.Delete: " &
                                               "Error deleting data from table ""SaleDemographic"": " & ex.Message, ex)
            End Try

        End Using
    End Sub

    ''' <summary>
    ''' Searches rows already loaded in dtTable, with no database access, and returns the first row
    ''' matching all parameters, or Nothing when none match. The parameter values are written into
    ''' the filter text as literals because DataTable.Select takes no parameters. Column names are
    ''' not bracketed here, unlike in Delete.
    ''' </summary>
    Friend Shared Function LookupDataRowFromTable(ByVal dtTable As clsDtSaleDemographic,
                                                  ByVal ParamArray aspParams() As SqlClient.SqlParameter) _
        As clsDrSaleDemographic
        Using pcoTrace As New modPerformance.TraceObject
            Dim lstWhereFields As New List(Of String)

            Try
                Dim pspParam As SqlClient.SqlParameter

                For Each pspParam In aspParams
                    If pspParam.ParameterName.StartsWith("@") = False Then _
                        Throw New ApplicationException("Parameter name missing leading '@'. " &
                                                       "Parameter: " & pspParam.ParameterName)
                    ' String is tested before IsNumeric so that a numeric-looking string such as
                    ' "42" is still quoted as text. Embedded single quotes are doubled to keep the
                    ' literal intact, so O'Neil becomes 'O''Neil'.
                    If TypeOf pspParam.Value Is String Then
                        lstWhereFields.Add(pspParam.ParameterName.Substring(1) & " = '" &
                                           CType(pspParam.Value, String).Replace("'", "''") & "'")
                    ElseIf TypeOf pspParam.Value Is Boolean Then
                        ' Concatenating a Boolean produces "True" or "False", which the DataTable
                        ' expression syntax reads as boolean literals: "IsGroup = True".
                        lstWhereFields.Add(pspParam.ParameterName.Substring(1) & " = " & CType(pspParam.Value, Boolean))
                    ElseIf TypeOf pspParam.Value Is DateTime Then
                        ' DataTable expressions delimit dates with #, and the invariant culture
                        ' keeps the month-first layout and separators the same on every machine,
                        ' down to ten-millionths of a second.
                        lstWhereFields.Add(String.Format(Globalization.CultureInfo.InvariantCulture.DateTimeFormat,
                                                         pspParam.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", pspParam.Value))
                    ElseIf IsNumeric(pspParam.Value) Then
                        ' The invariant number format always writes "." as the decimal separator,
                        ' which the expression parser requires; ParamSaleID(7) becomes "SaleID =
                        ' 7".
                        lstWhereFields.Add(String.Format(Globalization.CultureInfo.InvariantCulture.NumberFormat,
                                                         pspParam.ParameterName.Substring(1) & " = {0}", pspParam.Value))
                    ElseIf TypeOf pspParam.Value Is Guid Then
                        ' A Guid is written as quoted text in its default hyphenated form.
                        lstWhereFields.Add(pspParam.ParameterName.Substring(1) & " = '" & pspParam.Value.ToString & "'")
                    Else
                        ' Any other value type fails here. A DBNull value lands here and names
                        ' System.DBNull, while a Nothing value fails on GetType and is wrapped by
                        ' the outer handler.
                        Throw New ApplicationException("Cannot select by data type '" & pspParam.Value.GetType.ToString &
                                                       "' on field [" & pspParam.ParameterName.Substring(1) & "]")
                    End If
                Next

                ' The whole result array can be cast to the typed row array because GetRowType
                ' makes Select build an array of clsDrSaleDemographic. An empty parameter list
                ' gives an empty filter, which matches every row.
                Dim aspxList As clsDrSaleDemographic() =
                    CType(dtTable.Select(String.Join(" AND ", lstWhereFields.ToArray)), clsDrSaleDemographic())

                ' Which row comes first follows Select's default ordering, so with several matches
                ' the caller gets only one of them.
                If aspxList Is Nothing OrElse aspxList.Length = 0 Then Return Nothing

                Return aspxList(0)
            Catch ex As System.Threading.ThreadAbortException
                ' Unlike Delete, a thread abort here is rethrown without being traced.
                Throw
            Catch ex As Exception
                pcoTrace.Exception(ex)
                Throw New ApplicationException("clsDbSaleDemographic.LookupDataRowFromTable: " &
                                               "Error filtering data in table ""SaleDemographic"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns a new table holding copies of every row in dtTable that matches all parameters. The
    ''' filter is built exactly as in LookupDataRowFromTable, and the result is empty, never
    ''' Nothing, when nothing matches.
    ''' </summary>
    Friend Shared Function LookupDataTableFromTable(ByVal dtTable As clsDtSaleDemographic,
                                                    ByVal ParamArray aspParams() As SqlClient.SqlParameter) _
        As clsDtSaleDemographic
        Using pcoTrace As New modPerformance.TraceObject
            Dim lstWhereFields As New List(Of String)
            Dim pspParam As SqlClient.SqlParameter

            Dim aspxList As clsDrSaleDemographic()
            Dim spxItem As clsDrSaleDemographic

            Dim dtNewTable As clsDtSaleDemographic

            Try
                ' The new table gets the full column schema from the parameterless constructor, so
                ' ImportRow can copy the values column by column.
                dtNewTable = New clsDtSaleDemographic

                For Each pspParam In aspParams
                    If pspParam.ParameterName.StartsWith("@") = False Then _
                        Throw New ApplicationException("Parameter name missing leading '@'. " &
                                                       "Parameter: " & pspParam.ParameterName)
                    If TypeOf pspParam.Value Is String Then
                        lstWhereFields.Add(pspParam.ParameterName.Substring(1) & " = '" &
                                           CType(pspParam.Value, String).Replace("'", "''") & "'")
                    ElseIf TypeOf pspParam.Value Is Boolean Then
                        lstWhereFields.Add(pspParam.ParameterName.Substring(1) & " = " & CType(pspParam.Value, Boolean))
                    ElseIf TypeOf pspParam.Value Is DateTime Then
                        lstWhereFields.Add(String.Format(Globalization.CultureInfo.InvariantCulture.DateTimeFormat,
                                                         pspParam.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", pspParam.Value))
                    ElseIf IsNumeric(pspParam.Value) Then
                        lstWhereFields.Add(String.Format(Globalization.CultureInfo.InvariantCulture.NumberFormat,
                                                         pspParam.ParameterName.Substring(1) & " = {0}", pspParam.Value))
                    ElseIf TypeOf pspParam.Value Is Guid Then
                        lstWhereFields.Add(pspParam.ParameterName.Substring(1) & " = '" & pspParam.Value.ToString & "'")
                    Else
                        Throw New ApplicationException("Cannot select by data type '" & pspParam.Value.GetType.ToString &
                                                       "' on field [" & pspParam.ParameterName.Substring(1) & "]")
                    End If
                Next

                ' With no parameters the filter is empty, so every row of dtTable is copied.
                aspxList = CType(dtTable.Select(String.Join(" AND ", lstWhereFields.ToArray)), clsDrSaleDemographic())

                If aspxList IsNot Nothing Then
                    For Each spxItem In aspxList
                        ' ImportRow copies each row's values and RowState into the new table,
                        ' leaving the source rows attached to dtTable and unchanged.
                        dtNewTable.ImportRow(spxItem)
                    Next
                End If
            Catch ex As System.Threading.ThreadAbortException
                Throw
            Catch ex As Exception
                pcoTrace.Exception(ex)
                Throw New ApplicationException("clsDbSaleDemographic.LookupDataTableFromTable: " &
                                               "Error filtering data in table ""SaleDemographic"": " & ex.Message, ex)
            End Try

            ' The result is returned after the Try block, which is reached only when filtering and
            ' copying succeeded.
            Return dtNewTable
        End Using
    End Function

    ' Shorthand parameter value generators

    Friend Shared Function ParamSaleDemographicID(ByVal intSaleDemographicID As Integer) As SqlClient.SqlParameter
        ' Builds a parameter named to match the column, which is the form Delete and the Lookup
        ' functions expect. The Int type matches the Integer key column.
        Return New SqlClient.SqlParameter With {
            .ParameterName = "@SaleDemographicID",
            .SqlDbType = SqlDbType.Int,
            .Value = intSaleDemographicID
        }
    End Function

    ''' <summary>
    ''' BigInt matches the Long SaleID column, and the Long value falls into the numeric branch of
    ''' the Lookup filters.
    ''' </summary>
    Friend Shared Function ParamSaleID(ByVal lngSaleID As Long) As SqlClient.SqlParameter
        Return New SqlClient.SqlParameter With {
            .ParameterName = "@SaleID",
            .SqlDbType = SqlDbType.BigInt,
            .Value = lngSaleID
        }
    End Function

    ''' <summary>
    ''' Bit maps to the Boolean IsGroup column, and the Boolean value takes the Boolean branch in
    ''' the Lookup filters.
    ''' </summary>
    Friend Shared Function ParamIsGroup(ByVal blnIsGroup As Boolean) As SqlClient.SqlParameter
        Return New SqlClient.SqlParameter With {
            .ParameterName = "@IsGroup",
            .SqlDbType = SqlDbType.Bit,
            .Value = blnIsGroup
        }
    End Function

    Friend Shared Function ParamGender(ByVal strGender As String) As SqlClient.SqlParameter
        Return New SqlClient.SqlParameter With {
            .ParameterName = "@Gender",
            .SqlDbType = SqlDbType.NVarChar,
            .Value = strGender
        }
    End Function
    Friend Shared Function LikeParamGender(ByVal strGender As String) As SqlClient.SqlParameter
        ' Builds a contains-pattern for SQL Server LIKE by bracketing the wildcard characters. "["
        ' is replaced first so the brackets added for "%" and "_" are not escaped again; "5_10"
        ' becomes "%5[_]10%". A Nothing argument fails on Replace.
        Return New SqlClient.SqlParameter With {
            .ParameterName = "@Gender",
            .SqlDbType = SqlDbType.NVarChar,
            .Value = "%" & strGender.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"
        }
    End Function

    Friend Shared Function ParamAge(ByVal strAge As String) As SqlClient.SqlParameter
        Return New SqlClient.SqlParameter With {
            .ParameterName = "@Age",
            .SqlDbType = SqlDbType.NVarChar,
            .Value = strAge
        }
    End Function
    Friend Shared Function LikeParamAge(ByVal strAge As String) As SqlClient.SqlParameter
        ' Uses the same escaping and wrapping as LikeParamGender, applied to the Age text.
        Return New SqlClient.SqlParameter With {
            .ParameterName = "@Age",
            .SqlDbType = SqlDbType.NVarChar,
            .Value = "%" & strAge.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"
        }
    End Function

    Partial Public Class clsDtSaleDemographic
        Inherits TypedTableBase(Of clsDrSaleDemographic)

        ''' <summary>
        ''' These fields cache the table's columns for the accessor properties. InitClass creates
        ''' them and InitVars finds them again by name after deserialization or cloning.
        ''' </summary>
        Private m_dcSaleDemographicID As DataColumn
        Private m_dcSaleID As DataColumn
        Private m_dcIsGroup As DataColumn
        Private m_dcGender As DataColumn
        Private m_dcAge As DataColumn

        ''' <summary>
        ''' Creates an empty SaleDemographic table with its five columns already defined.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Me.TableName = "SaleDemographic"
            ' The columns are added between BeginInit and EndInit, so the table treats the schema
            ' as one initialization step.
            Me.BeginInit()
            Me.InitClass()
            Me.EndInit()
        End Sub

        ''' <summary>
        ''' Copies only table-level settings from table. No columns are created and the column
        ''' fields stay unset. The table passed in must belong to a DataSet, because its settings
        ''' are compared with the DataSet's.
        ''' </summary>
        Friend Sub New(ByVal table As DataTable)
            MyBase.New()
            Me.TableName = table.TableName
            ' Case sensitivity, locale and namespace are copied only where the source table
            ' differs from its DataSet, leaving the rest at their inherited defaults.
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

        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo,
                          ByVal context As System.Runtime.Serialization.StreamingContext)
            ' The base constructor restores the columns from the serialized data, and InitVars
            ' then points the column fields at those restored columns.
            MyBase.New(info, context)
            InitVars()
        End Sub

#Region "Column Accessor Properties"

        Public ReadOnly Property SaleDemographicIDColumn() As DataColumn
            Get
                Return Me.m_dcSaleDemographicID
            End Get
        End Property

        Public ReadOnly Property SaleIDColumn() As DataColumn
            Get
                Return Me.m_dcSaleID
            End Get
        End Property

        Public ReadOnly Property IsGroupColumn() As DataColumn
            Get
                Return Me.m_dcIsGroup
            End Get
        End Property

        Public ReadOnly Property GenderColumn() As DataColumn
            Get
                Return Me.m_dcGender
            End Get
        End Property

        Public ReadOnly Property AgeColumn() As DataColumn
            Get
                Return Me.m_dcAge
            End Get
        End Property

#End Region

        ''' <summary>
        ''' Counts every row in the Rows collection, including rows marked Deleted but not yet
        ''' accepted.
        ''' </summary>
        Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property

        ''' <summary>
        ''' The cast succeeds because NewRowFromBuilder makes every row of this table a
        ''' clsDrSaleDemographic; an index outside the collection raises an exception from Rows.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal index As Integer) As clsDrSaleDemographic
            Get
                Return CType(Me.Rows(index), clsDrSaleDemographic)
            End Get
        End Property

        ''' <summary>
        ''' SaleDemographicRowChanging, SaleDemographicRowChanged and SaleDemographicRowDeleted are
        ''' raised from the overrides below with the typed row.
        ''' </summary>
        Public Event SaleDemographicRowChanging As SaleDemographicRowChangeEventHandler
        Public Event SaleDemographicRowChanged As SaleDemographicRowChangeEventHandler
        Public Event SaleDemographicRowDeleting As SaleDemographicRowChangeEventHandler
        Public Event SaleDemographicRowDeleted As SaleDemographicRowChangeEventHandler

        Public Overloads Sub AddSaleDemographicRow(ByVal row As clsDrSaleDemographic)
            Me.Rows.Add(row)
        End Sub

        Public Overloads Function AddSaleDemographicRow(ByVal SaleDemographicID As Integer,
                                                         ByVal SaleID As Long,
                                                         ByVal IsGroup As Boolean,
                                                         ByVal Gender As String,
                                                         ByVal Age As String) As clsDrSaleDemographic
            Dim prdTable As clsDrSaleDemographic = CType(Me.NewRow, clsDrSaleDemographic)
            ' The values must stay in the order InitClass adds the columns, because ItemArray
            ' assigns them by position.
            Dim aobjColumnValues() As Object = New Object() {
            SaleDemographicID,
            SaleID,
            IsGroup,
            Gender,
            Age
        }
            ' Assigning ItemArray applies the column types and the AllowDBNull rule, so a Nothing
            ' Gender or Age is rejected.
            prdTable.ItemArray = aobjColumnValues
            Me.Rows.Add(prdTable)
            Return prdTable
        End Function

        Public Overrides Function Clone() As DataTable
            ' After the base clone builds the copy, InitVars binds the copy's column fields to its
            ' own columns by name, so the accessors do not return columns of another table.
            Dim prdTable As clsDtSaleDemographic = CType(MyBase.Clone, clsDtSaleDemographic)
            prdTable.InitVars()
            Return prdTable
        End Function

        ''' <summary>
        ''' Lets DataTable create copies of this typed table, not a plain DataTable.
        ''' </summary>
        Protected Overrides Function CreateInstance() As DataTable
            Return New clsDtSaleDemographic()
        End Function

        ''' <summary>
        ''' Looks up each column by its field name, so it must run only once the columns exist; an
        ''' absent name leaves that field Nothing.
        ''' </summary>
        Friend Sub InitVars()
            Me.m_dcSaleDemographicID = Me.Columns(FieldNameSaleDemographicID)
            Me.m_dcSaleID = Me.Columns(FieldNameSaleID)
            Me.m_dcIsGroup = Me.Columns(FieldNameIsGroup)
            Me.m_dcGender = Me.Columns(FieldNameGender)
            Me.m_dcAge = Me.Columns(FieldNameAge)
        End Sub

        Private Sub InitClass()
            ' Every column is declared not nullable, so each new row needs all five values before
            ' it can be added.
            Me.m_dcSaleDemographicID = New DataColumn(FieldNameSaleDemographicID, GetType(Integer), Nothing, MappingType.Element)
            Me.m_dcSaleDemographicID.AllowDBNull = False
            Me.Columns.Add(Me.m_dcSaleDemographicID)
            Me.m_dcSaleID = New DataColumn(FieldNameSaleID, GetType(Long), Nothing, MappingType.Element)
            Me.m_dcSaleID.AllowDBNull = False
            Me.Columns.Add(Me.m_dcSaleID)
            Me.m_dcIsGroup = New DataColumn(FieldNameIsGroup, GetType(Boolean), Nothing, MappingType.Element)
            Me.m_dcIsGroup.AllowDBNull = False
            Me.Columns.Add(Me.m_dcIsGroup)
            ' Gender and Age are stored as strings, matching the NVarChar type used by their Param
            ' helpers.
            Me.m_dcGender = New DataColumn(FieldNameGender, GetType(String), Nothing, MappingType.Element)
            Me.m_dcGender.AllowDBNull = False
            Me.Columns.Add(Me.m_dcGender)
            Me.m_dcAge = New DataColumn(FieldNameAge, GetType(String), Nothing, MappingType.Element)
            Me.m_dcAge.AllowDBNull = False
            Me.Columns.Add(Me.m_dcAge)
        End Sub

        ''' <summary>
        ''' Returns a detached row with this table's schema; it joins the table only when passed to
        ''' AddSaleDemographicRow or Rows.Add.
        ''' </summary>
        Public Function NewSaleDemographicRow() As clsDrSaleDemographic
            Return CType(Me.NewRow, clsDrSaleDemographic)
        End Function

        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            ' Makes every row this table creates a clsDrSaleDemographic, which the typed casts
            ' throughout the class rely on.
            Return New clsDrSaleDemographic(builder)
        End Function

        Protected Overrides Function GetRowType() As System.Type
            ' DataTable uses this type to build the arrays returned by Select, so the Lookup
            ' functions can cast them to clsDrSaleDemographic().
            Return GetType(clsDrSaleDemographic)
        End Function

        Protected Overrides Sub OnRowChanged(ByVal e As DataRowChangeEventArgs)
            ' The base handler runs first, then the typed event fires only when it has
            ' subscribers, so no event arguments are built needlessly.
            MyBase.OnRowChanged(e)
            If Not (Me.SaleDemographicRowChangedEvent Is Nothing) Then
                RaiseEvent SaleDemographicRowChanged(Me, New clsDtSaleDemographicRowChangeEventArgs(CType(e.Row, clsDrSaleDemographic), e.Action))
            End If
        End Sub

        Protected Overrides Sub OnRowChanging(ByVal e As DataRowChangeEventArgs)
            ' A handler that throws during the Changing event stops the pending change, just as
            ' with the base RowChanging event.
            MyBase.OnRowChanging(e)
            If Not (Me.SaleDemographicRowChangingEvent Is Nothing) Then
                RaiseEvent SaleDemographicRowChanging(Me, New clsDtSaleDemographicRowChangeEventArgs(CType(e.Row, clsDrSaleDemographic), e.Action))
            End If
        End Sub

        Protected Overrides Sub OnRowDeleted(ByVal e As DataRowChangeEventArgs)
            ' The row reported here is already marked Deleted, so reading its current values from
            ' the handler raises an exception.
            MyBase.OnRowDeleted(e)
            If Not (Me.SaleDemographicRowDeletedEvent Is Nothing) Then
                RaiseEvent SaleDemographicRowDeleted(Me, New clsDtSaleDemographicRowChangeEventArgs(CType(e.Row, clsDrSaleDemographic), e.Action))
            End If
        End Sub

    End Class

End Class
