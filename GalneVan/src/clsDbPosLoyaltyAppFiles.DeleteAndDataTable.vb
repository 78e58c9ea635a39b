' Holds the delete, in-memory filter and parameter helpers for the PosLoyaltyAppFiles table, plus
' a typed DataTable for its rows. The Param factory methods build SqlParameter objects whose
' names, minus the leading '@', double as column names. The Delete overloads turn those names into
' a SQL WHERE clause, while the Lookup methods turn the same parameters into a DataTable.Select
' filter over rows already in memory. The typed table keeps three column fields that must be set
' either by InitClass (new table) or by InitVars (clone or deserialized table) before its column
' properties are used.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosLoyaltyAppFiles
    '************************************************************************************************************************
    '*** DELETE static methods
    '************************************************************************************************************************

    ''' <summary>Deletes data from [PosLoyaltyAppFiles] table</summary>
    Friend Shared Sub Delete(ByVal scConnection As SqlConnection,
                             ByVal ParamArray aspParams() As SqlParameter)

        ' The trace object is disposed when the method exits, whether it returns or throws, so
        ' tracing is closed on every path.
        Using trcTrace As New TraceObject
            Try
                Dim strSql As String
                Dim aspParam As SqlParameter
                Dim asFields As New List(Of String)

                ' With no parameters, no WHERE clause is added, so every row in the table is
                ' deleted.
                strSql = "DELETE FROM [PosLoyaltyAppFiles]"

                For Each aspParam In aspParams
                    ' The '@' check comes before any SQL is run, so a bad name aborts the whole
                    ' delete; the exception is then wrapped by the generic catch below.
                    If Not aspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    ' Each parameter name becomes both column and placeholder, so "@FileName"
                    ' yields "[FileName] = @FileName"; Trim strips '@' from both ends of the name.
                    asFields.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                Next

                ' Conditions are ANDed, so a row must match every parameter; passing the same name
                ' twice makes SQL Server reject the duplicate variable declaration.
                If asFields.Count > 0 Then strSql &= " WHERE " & Join(asFields.ToArray, " AND ")

                Using cmd As New SqlCommand(strSql, scConnection)
                    cmd.CommandTimeout = 60
                    ' A parameter object already held by another command's collection is rejected
                    ' here, so callers should build fresh ones with the Param factory methods.
                    cmd.Parameters.AddRange(aspParams)
                    cmd.ExecuteNonQuery()
                End Using
            Catch ex As Threading.ThreadAbortException
                trcTrace.Exception(ex)
                Throw
            Catch ex As Exception
                trcTrace.Exception(ex)
                ' Every other failure is wrapped with the table name, keeping the original as
                ' InnerException for callers that need the SQL error.
                Throw New ApplicationException("clsDbPosLoyaltyAppFiles.Delete: Error deleting data from table ""PosLoyaltyAppFiles"": " & ex.Message, ex)
            End Try
        End Using

    End Sub
    ''' <summary>Deletes the single row in the [PosLoyaltyAppFiles] table matching the specified primary key</summary>
    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, _
                             ByVal stTransaction As SqlTransaction, _
                             ByVal guidPosLoyaltyAppFileID As Guid)

        Using trcTrace As New TraceObject
            Try
                Dim strSql As String

                ' Matches on the primary key, so at most one row is removed; an unknown ID deletes
                ' nothing and raises no error.
                strSql = "DELETE FROM [PosLoyaltyAppFiles] WHERE [PosLoyaltyAppFileID] = @PosLoyaltyAppFileID"

                ' Passing the transaction enlists the command, which SqlClient requires when the
                ' connection has a pending transaction; the transaction-less overload above fails
                ' in that case.
                Using cmd As New SqlCommand(strSql, scConnection, stTransaction)
                    cmd.CommandTimeout = 60
                    ' AddWithValue infers UniqueIdentifier from the Guid argument, matching the
                    ' typed parameter that ParamPosLoyaltyAppFileID builds.
                    cmd.Parameters.AddWithValue("@PosLoyaltyAppFileID", guidPosLoyaltyAppFileID)
                    cmd.ExecuteNonQuery()
                End Using
            Catch ex As Threading.ThreadAbortException
                trcTrace.Exception(ex)
                Throw
            Catch ex As Exception
                trcTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyAppFiles.Delete: Error deleting data from table ""PosLoyaltyAppFiles"": " & ex.Message, ex)
            End Try
        End Using

    End Sub
    ''' <summary>Deletes data from [PosLoyaltyAppFiles] table</summary>
    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, _
                             ByVal ParamArray aspParams() As SqlParameter)

        Using trcTrace As New TraceObject
            Try
                Dim strSql As String
                Dim aspParam As SqlParameter
                Dim asFields As New List(Of String)

                ' Same clause building as the first overload; the only difference is that the
                ' command joins the caller's transaction, so the delete commits or rolls back with
                ' it.
                strSql = "DELETE FROM [PosLoyaltyAppFiles]"

                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    asFields.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                Next

                ' Here too an empty parameter list removes every row, inside the caller's
                ' transaction.
                If asFields.Count > 0 Then strSql &= " WHERE " & Join(asFields.ToArray, " AND ")

                Using cmd As New SqlCommand(strSql, scConnection, stTransaction)
                    cmd.CommandTimeout = 60
                    cmd.Parameters.AddRange(aspParams)
                    cmd.ExecuteNonQuery()
                End Using
            Catch ex As Threading.ThreadAbortException
                trcTrace.Exception(ex)
                Throw
            Catch ex As Exception
                trcTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyAppFiles.Delete: Error deleting data from table ""PosLoyaltyAppFiles"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

    '************************************************************************************************************************
    '*** SELECT methods
    '************************************************************************************************************************

    ''' <summary>Returns the first row that matches the parameters</summary>
    Friend Shared Function LookupDataRowFromTable(ByVal dtTable As clsDtPosLoyaltyAppFiles, _
                                                  ByVal ParamArray aspParams() As SqlParameter) As clsDrPosLoyaltyAppFiles

        Using trcTrace As New TraceObject
            ' The filter is built in DataTable.Select expression syntax, not SQL, because it runs
            ' against rows already loaded into dtTable.
            Dim asFields As New List(Of String)

            Try
                Dim aspParam As SqlParameter
                Dim adrRows() As clsDrPosLoyaltyAppFiles

                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    ' String is tested before IsNumeric, so a numeric string such as "42" is still
                    ' quoted as text; quotes are doubled, so O'Brien becomes FileName =
                    ' 'O''Brien'.
                    If TypeOf aspParam.Value Is String Then
                        asFields.Add(aspParam.ParameterName.Substring(1) & " = '" & CStr(aspParam.Value).Replace("'", "''") & "'")
                    ElseIf TypeOf aspParam.Value Is Boolean Then
                        ' Concatenating a Boolean gives True or False, which the Select expression
                        ' parser accepts as literals.
                        asFields.Add(aspParam.ParameterName.Substring(1) & " = " & CBool(aspParam.Value))
                    ElseIf TypeOf aspParam.Value Is Date Then
                        ' Dates use # delimiters with an invariant month/day order and seven
                        ' fractional digits, so the filter does not change with the thread's
                        ' culture.
                        asFields.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.DateTimeFormat, aspParam.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", aspParam.Value))
                    ElseIf IsNumeric(aspParam.Value) Then
                        ' Invariant number formatting keeps '.' as the decimal separator, so 1.5
                        ' is not written as 1,5 under other cultures.
                        asFields.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.NumberFormat, aspParam.ParameterName.Substring(1) & " = {0}", aspParam.Value))
                    ElseIf TypeOf aspParam.Value Is Guid Then
                        ' A Guid is compared as quoted text, which Select converts to the column's
                        ' Guid type.
                        asFields.Add(aspParam.ParameterName.Substring(1) & " = '" & aspParam.Value.ToString & "'")
                    Else
                        ' Any other value type, DBNull included, is refused; a value of Nothing
                        ' fails on GetType and is wrapped by the generic catch.
                        Throw New ApplicationException("Cannot select by data type '" & aspParam.Value.GetType.ToString & "' on field [" & aspParam.ParameterName.Substring(1) & "]")
                    End If
                Next

                ' With no parameters the joined filter is empty and Select returns every row; the
                ' array holds typed rows because GetRowType below names the typed row class.
                adrRows = dtTable.Select(String.Join(" AND ", asFields.ToArray))

                If adrRows Is Nothing OrElse adrRows.Length = 0 Then
                    ' No match gives Nothing rather than an exception, so callers must test the
                    ' result.
                    LookupDataRowFromTable = Nothing
                Else
                    LookupDataRowFromTable = adrRows(0)
                End If
            Catch ex As Threading.ThreadAbortException
                Throw
            Catch ex As Exception
                trcTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyAppFiles.LookupDataRowFromTable: Error filtering data in table ""PosLoyaltyAppFiles"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>Returns all rows that match the parameters</summary>
    Friend Shared Function LookupDataTableFromTable(ByVal dtTable As clsDtPosLoyaltyAppFiles, _
                                                    ByVal ParamArray aspParams() As SqlParameter) As clsDtPosLoyaltyAppFiles

        Using trcTrace As New TraceObject
            Dim asFields As New List(Of String)

            Try
                Dim aspParam As SqlParameter
                Dim adrRows() As clsDrPosLoyaltyAppFiles
                Dim drRow As clsDrPosLoyaltyAppFiles

                ' A new empty typed table is built first, so the result has the typed columns even
                ' when no row matches.
                LookupDataTableFromTable = New clsDtPosLoyaltyAppFiles

                ' The filter is built exactly as in LookupDataRowFromTable; a change to one should
                ' be copied to the other so both filter alike.
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    If TypeOf aspParam.Value Is String Then
                        asFields.Add(aspParam.ParameterName.Substring(1) & " = '" & CStr(aspParam.Value).Replace("'", "''") & "'")
                    ElseIf TypeOf aspParam.Value Is Boolean Then
                        asFields.Add(aspParam.ParameterName.Substring(1) & " = " & CBool(aspParam.Value))
                    ElseIf TypeOf aspParam.Value Is Date Then
                        asFields.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.DateTimeFormat, aspParam.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", aspParam.Value))
                    ElseIf IsNumeric(aspParam.Value) Then
                        asFields.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.NumberFormat, aspParam.ParameterName.Substring(1) & " = {0}", aspParam.Value))
                    ElseIf TypeOf aspParam.Value Is Guid Then
                        asFields.Add(aspParam.ParameterName.Substring(1) & " = '" & aspParam.Value.ToString & "'")
                    Else
                        Throw New ApplicationException("Cannot select by data type '" & aspParam.Value.GetType.ToString & "' on field [" & aspParam.ParameterName.Substring(1) & "]")
                    End If
                Next

                adrRows = dtTable.Select(String.Join(" AND ", asFields.ToArray))

                If adrRows IsNot Nothing Then
                    For Each drRow In adrRows
                        ' ImportRow copies each row's values and row state into the new table, so
                        ' the source table is left unchanged.
                        LookupDataTableFromTable.ImportRow(drRow)
                    Next
                End If
            Catch ex As Threading.ThreadAbortException
                Throw
            Catch ex As Exception
                trcTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyAppFiles.LookupDataTableFromTable: Error filtering data in table ""PosLoyaltyAppFiles"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    '************************************************************************************************************************
    '*** SQL parameter methods
    '************************************************************************************************************************

    Friend Shared Function ParamPosLoyaltyAppFileID(ByVal guidPosLoyaltyAppFileID As Guid) As SqlParameter
        ' Typed as UniqueIdentifier so the value reaches SQL Server as a Guid without type
        ' inference.
        Return New SqlParameter With {.ParameterName = "@PosLoyaltyAppFileID", .SqlDbType = SqlDbType.UniqueIdentifier, .Value = guidPosLoyaltyAppFileID}
    End Function

    Friend Shared Function ParamFileName(ByVal strFileName As String) As SqlParameter
        ' The parameter name matches the column name, which the Delete and Lookup methods rely on
        ' to build their WHERE and filter clauses.
        Return New SqlParameter With {.ParameterName = "@FileName", .SqlDbType = SqlDbType.NVarChar, .Value = strFileName}
    End Function

    Friend Shared Function LikeParamFileName(ByVal strFileName As String) As SqlParameter
        ' Wraps the name in % for a contains match and escapes [, % and _ as [[], [%] and [_];
        ' for example, "50%" becomes "%50[%]%".
        Return New SqlParameter With {.ParameterName = "@FileName", .SqlDbType = SqlDbType.NVarChar, .Value = "%" & strFileName.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"}
    End Function

    Friend Shared Function ParamFileData(ByVal abytFileData As Byte()) As SqlParameter
        ' The byte array is sent as the Image type; the name again doubles as the column name for
        ' Delete.
        Return New SqlParameter With {.ParameterName = "@FileData", .SqlDbType = SqlDbType.Image, .Value = abytFileData}
    End Function

    '************************************************************************************************************************
    '*** clsDtPosLoyaltyAppFiles class (table schema)
    '************************************************************************************************************************

    Partial Public Class clsDtPosLoyaltyAppFiles
        Inherits TypedTableBase(Of clsDrPosLoyaltyAppFiles)

        ''' <summary>
        ''' These column references stay Nothing until InitClass or InitVars sets them, and the
        ''' column properties below return them as they are.
        ''' </summary>
        Private m_dcPosLoyaltyAppFileID As DataColumn
        Private m_dcFileName As DataColumn
        Private m_dcFileData As DataColumn

        Public Sub New()
            MyBase.New()
            TableName = "PosLoyaltyAppFiles"
            ' BeginInit and EndInit bracket column creation so the table treats the schema as one
            ' initialization step.
            BeginInit()
            InitClass()
            EndInit()
        End Sub

        ''' <summary>
        ''' Copies table settings only; InitClass is not called, so no columns are added and the
        ''' column fields stay Nothing.
        ''' </summary>
        Friend Sub New(ByVal table As DataTable)
            MyBase.New()
            TableName = table.TableName

            ' The source table must belong to a DataSet, since each comparison reads
            ' table.DataSet; a setting is copied only where it differs from the DataSet's.
            If table.CaseSensitive <> table.DataSet.CaseSensitive Then
                CaseSensitive = table.CaseSensitive
            End If

            If table.Locale.ToString <> table.DataSet.Locale.ToString Then
                Locale = table.Locale
            End If

            If table.Namespace <> table.DataSet.Namespace Then
                Me.Namespace = table.Namespace
            End If

            Prefix = table.Prefix
            MinimumCapacity = table.MinimumCapacity
        End Sub

        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)

            ' The base constructor restores the columns from the serialized data, and InitVars
            ' then finds them by name to refill the column fields.
            Call InitVars()
        End Sub

        '************************************************************************************************************************
        '*** Properties (DataColumn)
        '************************************************************************************************************************

        Public ReadOnly Property PosLoyaltyAppFileIDColumn() As DataColumn
            Get
                Return m_dcPosLoyaltyAppFileID
            End Get
        End Property

        Public ReadOnly Property FileNameColumn() As DataColumn
            Get
                Return m_dcFileName
            End Get
        End Property

        Public ReadOnly Property FileDataColumn() As DataColumn
            Get
                Return m_dcFileData
            End Get
        End Property

        '************************************************************************************************************************
        '*** Properties
        '************************************************************************************************************************

        Public ReadOnly Property Count() As Integer
            Get
                ' Row count of this table; the same number as Rows.Count.
                Return Rows.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As clsDrPosLoyaltyAppFiles
            Get
                ' The index runs from 0 to Count - 1; an out-of-range index throws from the Rows
                ' collection.
                Return CType(Rows(index), clsDrPosLoyaltyAppFiles)
            End Get
        End Property

        '************************************************************************************************************************
        '*** Events
        '************************************************************************************************************************

        Public Event PosLoyaltyAppFilesRowChanging As PosLoyaltyAppFilesRowChangeEventHandler

        Public Event PosLoyaltyAppFilesRowChanged As PosLoyaltyAppFilesRowChangeEventHandler

        Public Event PosLoyaltyAppFilesRowDeleting As PosLoyaltyAppFilesRowChangeEventHandler

        Public Event PosLoyaltyAppFilesRowDeleted As PosLoyaltyAppFilesRowChangeEventHandler

        '************************************************************************************************************************
        '*** AddRow methods
        '************************************************************************************************************************

        Public Overloads Sub AddPosLoyaltyAppFilesRow(ByVal row As clsDrPosLoyaltyAppFiles)
            ' The row should come from NewPosLoyaltyAppFilesRow on this table, because a row made
            ' by another table cannot be added here.
            Rows.Add(row)
        End Sub

        Public Overloads Function AddPosLoyaltyAppFilesRow(ByVal PosLoyaltyAppFileID As Guid, _
                                                           ByVal FileName As String, _
                                                           ByVal FileData As Byte()) As clsDrPosLoyaltyAppFiles

            Dim rowPosLoyaltyAppFiles As clsDrPosLoyaltyAppFiles = CType(NewRow(), clsDrPosLoyaltyAppFiles)
            ' Values are placed by position, so this order must match the column order set up in
            ' InitClass: ID, name, then data.
            Dim columnValuesArray() As Object = New Object() {PosLoyaltyAppFileID, FileName, FileData}
            ' All three columns disallow nulls, so each value must be supplied.
            rowPosLoyaltyAppFiles.ItemArray = columnValuesArray
            Rows.Add(rowPosLoyaltyAppFiles)
            Return rowPosLoyaltyAppFiles
        End Function

        '************************************************************************************************************************
        '*** Overridden methods
        '************************************************************************************************************************

        Public Overrides Function Clone() As DataTable
            ' The base Clone builds the copy through CreateInstance, so the result can be cast to
            ' the typed table.
            Dim cln As clsDtPosLoyaltyAppFiles = CType(MyBase.Clone(), clsDtPosLoyaltyAppFiles)
            ' InitVars points the column fields at the clone's own columns, so the copy's column
            ' properties do not return the original table's columns.
            cln.InitVars()
            Return cln
        End Function

        Protected Overrides Function CreateInstance() As DataTable
            ' The base class calls this whenever it needs a new empty table of the same type, as
            ' Clone does.
            Return New clsDtPosLoyaltyAppFiles()
        End Function

        Friend Sub InitVars()
            ' Columns are found by the field-name constants, so these names must match those used
            ' in InitClass.
            m_dcPosLoyaltyAppFileID = MyBase.Columns(FieldNamePosLoyaltyAppFileID)
            m_dcFileName = MyBase.Columns(FieldNameFileName)
            m_dcFileData = MyBase.Columns(FieldNameFileData)
        End Sub

        Private Sub InitClass()
            m_dcPosLoyaltyAppFileID = New DataColumn(FieldNamePosLoyaltyAppFileID, GetType(Guid), Nothing, MappingType.Element)
            ' Every column rejects DBNull, so rows cannot be added with a missing ID, name or file
            ' data.
            m_dcPosLoyaltyAppFileID.AllowDBNull = False
            Columns.Add(m_dcPosLoyaltyAppFileID)

            m_dcFileName = New DataColumn(FieldNameFileName, GetType(String), Nothing, MappingType.Element)
            m_dcFileName.AllowDBNull = False
            Columns.Add(m_dcFileName)

            m_dcFileData = New DataColumn(FieldNameFileData, GetType(Byte()), Nothing, MappingType.Element)
            m_dcFileData.AllowDBNull = False
            Columns.Add(m_dcFileData)
        End Sub

        Public Function NewPosLoyaltyAppFilesRow() As clsDrPosLoyaltyAppFiles
            Return CType(NewRow(), clsDrPosLoyaltyAppFiles)
        End Function

        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            ' The base class calls this for every new row, which is why NewRow can be cast to the
            ' typed row class.
            Return New clsDrPosLoyaltyAppFiles(builder)
        End Function

        Protected Overrides Function GetRowType() As System.Type
            ' DataTable uses this type when it builds row arrays, which lets the Lookup methods
            ' assign Select results to typed row arrays.
            Return GetType(clsDrPosLoyaltyAppFiles)
        End Function

        Protected Overrides Sub OnRowChanged(ByVal e As DataRowChangeEventArgs)
            ' The base handler runs first, so plain RowChanged subscribers are notified before the
            ' typed event.
            MyBase.OnRowChanged(e)
            If (Not (PosLoyaltyAppFilesRowChangedEvent) Is Nothing) Then
                ' The base event arguments are rewrapped with the row cast to the typed row class,
                ' keeping the same change action.
                RaiseEvent PosLoyaltyAppFilesRowChanged(Me, New clsDtPosLoyaltyAppFilesRowChangeEventArgs(CType(e.Row, clsDrPosLoyaltyAppFiles), e.Action))
            End If

        End Sub

    End Class

End Class
