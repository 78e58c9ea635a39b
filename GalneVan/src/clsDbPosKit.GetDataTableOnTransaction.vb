' Reads rows from the PosKit table on SQL Server, with each method sending a SELECT of the same
' fifteen columns and loading the result through a SqlDataAdapter. Filters come either from a
' fixed Guid key or from caller-supplied SqlParameters whose names double as column names. The
' Like variants compare String values with LIKE, and the Sort variants append an ORDER BY that
' must first pass IsSafeOrderBy. Results are a typed dataset, a single typed row (the first one,
' or Nothing) or a typed table. All methods except GetRecordLike run inside the caller's
' transaction. Each method is wrapped in a TraceObject, rethrows thread aborts as they are, and
' wraps any other failure in an ApplicationException that keeps the original as InnerException.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbPosKit

    ''' <summary>
    ''' Accepts only a comma-separated list of column names, each optionally in brackets, optionally
    ''' prefixed by one qualifier and a dot, and optionally followed by ASC or DESC in any letter
    ''' case; Nothing returns False. For example, "PosKitSortOrder DESC, [PosKitDescription]"
    ''' passes, while "PosKitSortOrder; DELETE" fails because the semicolon and the extra word fall
    ''' outside the pattern. The sort methods concatenate the text straight into SQL, and this
    ''' pattern is the only check applied to it.
    ''' </summary>
    Private Shared Function IsSafeOrderBy(ByVal strOrderBy As String) As Boolean
        ' \w+ allows only letters, digits and underscore, so a name containing a space or hyphen
        ' is rejected even inside brackets; the ^ and $ anchors force the whole string to match,
        ' not just a prefix.
        Return strOrderBy IsNot Nothing AndAlso Regex.IsMatch(strOrderBy, "^\s*(\[?\w+\]?\.)?\[?\w+\]?(\s+(ASC|DESC))?(\s*,\s*(\[?\w+\]?\.)?\[?\w+\]?(\s+(ASC|DESC))?)*\s*$", RegexOptions.IgnoreCase)
    End Function

    ''' <summary>
    ''' Builds a filtered SELECT and loads it into a new typed dataset under the table name
    ''' "PosKit". Unlike the other methods it takes no transaction, so the command is not enlisted
    ''' in one, and SqlCommand refuses to execute on a connection that has a pending local
    ''' transaction. With no parameters, every row is returned.
    ''' </summary>
    Friend Shared Function GetRecordLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosKit

        ' Create a new tracing object to wrap our method.
        Using tx As New TraceObject()

            Dim ds As clsDsPosKit

            Try

                Dim strQuery As String
                Dim alstrWhere As New List(Of String)

                ' Create the query
                strQuery = _
                "SELECT [PosKitID], [ProductCode], [PosKitDescription], [PosKitAltDescription], [PosKitStartDate], [PosKitEndDate], " & _
                "[PosKitDateDependent], [PosKitCost], [PosKitAllowInterchange], [PosKitIsActive], [PosKitCreated], [PosKitModified], " & _
                "[PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] " & _
                "FROM [PosKit]"
                ' Each parameter name doubles as a column name: "@ProductCode" becomes
                ' "[ProductCode] LIKE @ProductCode" or "[ProductCode] = @ProductCode". The
                ' conditions are joined with AND, so a row must satisfy every supplied filter.
                For Each sprm As SqlParameter In aspParams
                    ' A name without a leading "@" is rejected here; the ApplicationException is
                    ' caught by the general handler below and wrapped a second time.
                    If Not sprm.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sprm.ParameterName)
                    End If
                    ' Only values that are a String use LIKE, so the caller puts any wildcards in
                    ' the value itself; for example, "abc%" finds codes that start with abc.
                    ' Numbers, dates, Guids, DBNull and Nothing fall through to equality.
                    If TypeOf (sprm.Value) Is String Then
                        ' Trim strips every leading and trailing "@" from the name, which leaves
                        ' the bare column name inside square brackets.
                        alstrWhere.Add("[" & sprm.ParameterName.Trim(CChar("@")) & "] LIKE " & sprm.ParameterName)
                    Else
                        alstrWhere.Add("[" & sprm.ParameterName.Trim(CChar("@")) & "] = " & sprm.ParameterName)
                    End If
                Next sprm
                ' With no parameters the WHERE clause is left out entirely, so the query returns
                ' the whole table rather than nothing.
                If alstrWhere.Count > 0 Then
                    strQuery = strQuery & " WHERE " & Join(alstrWhere.ToArray(), " AND ")
                End If

                ' Execute the query
                Using scmd As New SqlCommand(strQuery, scConnection)
                    ' Sixty seconds, double the SqlCommand default of thirty, applies to this one
                    ' query.
                    scmd.CommandTimeout = 60
                    ' The caller's own parameter objects are attached to this command and supply
                    ' the values for the placeholders written into the WHERE text above.
                    scmd.Parameters.AddRange(aspParams)
                    Using sda As New SqlDataAdapter(scmd)
                        ' Load the result into a new dataset
                        ds = New clsDsPosKit
                        ' Fill opens the connection itself if it is closed and closes it again
                        ' afterwards; a connection that is already open stays open. The rows land
                        ' in the dataset table named "PosKit".
                        sda.Fill(ds, "PosKit")
                    End Using
                End Using

            Catch tax As Threading.ThreadAbortException
                ' Thread aborts are handed to tx and rethrown unchanged with Throw, which keeps
                ' the original stack trace; without this handler the general one below would wrap
                ' them in an ApplicationException.
                tx.Exception(tax)
                Throw

            Catch ax As Exception

                ' Log and rethrow
                tx.Exception(ax)
                ' Every other failure, including the parameter-name check above, is handed to tx
                ' and rethrown as an ApplicationException that carries the original message text
                ' and keeps the original exception as InnerException.
                Throw New ApplicationException("clsDbPosKit.GetRecord: Error retrieving data from table ""PosKit"": " & ax.Message, ax)
            End Try

            ' The Return sits inside the Using block, so tx is disposed only after the result has
            ' been taken.
            Return ds
        End Using
    End Function

    ''' <summary>
    ''' Returns the first row of the unfiltered table, or Nothing when the table is empty. With no
    ''' ORDER BY, SQL Server does not guarantee which row comes first, so with several rows present
    ''' the result can differ between calls.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDrPosKit

        ' Create a new tracing object to wrap our method.
        Using tx As New TraceObject()

            Dim dr As clsDrPosKit = Nothing

            Try

                Dim strQuery As String

                ' Create the query
                strQuery = _
                "SELECT [PosKitID], [ProductCode], [PosKitDescription], [PosKitAltDescription], [PosKitStartDate], [PosKitEndDate], " & _
                "[PosKitDateDependent], [PosKitCost], [PosKitAllowInterchange], [PosKitIsActive], [PosKitCreated], [PosKitModified], " & _
                "[PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] " & _
                "FROM [PosKit]"

                ' Execute the query
                Using scmd As New SqlCommand(strQuery, scConnection, stTransaction)
                    scmd.CommandTimeout = 60
                    Using sda As New SqlDataAdapter(scmd)
                        ' Load the result into a temporary new datatable
                        Using dt As New clsDtPosKit
                            ' The rows go into a temporary typed table that is disposed when its
                            ' Using block ends; only the row read through dt.Rows(0) is kept.
                            sda.Fill(dt)
                            If dt.Rows.Count > 0 Then
                                ' The cast assumes the typed table creates clsDrPosKit rows; if it
                                ' did not, the InvalidCastException would be wrapped by the
                                ' general handler below.
                                dr = CType(dt.Rows(0), clsDrPosKit)
                            End If
                        End Using
                    End Using
                End Using

            Catch tax As Threading.ThreadAbortException
                tx.Exception(tax)
                Throw

            Catch ax As Exception

                ' Log and rethrow
                tx.Exception(ax)
                Throw New ApplicationException("clsDbPosKit.GetDataRow: Error retrieving data from table ""PosKit"": " & ax.Message, ax)
            End Try

            ' Nothing means no row came back, so callers must check for it before reading any
            ' field.
            Return dr
        End Using
    End Function

    ''' <summary>
    ''' Uses the same equality-only filter as the parameterised GetDataTable but keeps only the
    ''' first matching row. A String value is compared with "=" here, so a wildcard such as "%" in
    ''' the value is taken literally rather than as a pattern.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDrPosKit

        ' Create a new tracing object to wrap our method.
        Using tx As New TraceObject()

            Dim dr As clsDrPosKit = Nothing

            Try

                Dim strQuery As String
                Dim alstrWhere As New List(Of String)

                ' Create the query
                strQuery = _
                "SELECT [PosKitID], [ProductCode], [PosKitDescription], [PosKitAltDescription], [PosKitStartDate], [PosKitEndDate], " & _
                "[PosKitDateDependent], [PosKitCost], [PosKitAllowInterchange], [PosKitIsActive], [PosKitCreated], [PosKitModified], " & _
                "[PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] " & _
                "FROM [PosKit]"
                For Each sprm As SqlParameter In aspParams
                    If Not sprm.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sprm.ParameterName)
                    End If
                    ' Every parameter becomes an equality test whatever its type; for example,
                    ' @PosKitIsActive with the value True yields "[PosKitIsActive] =
                    ' @PosKitIsActive".
                    alstrWhere.Add("[" & sprm.ParameterName.Trim(CChar("@")) & "] = " & sprm.ParameterName)
                Next sprm
                ' Calling this overload with no parameters returns the first row of the whole
                ' table, the same as the two-argument overload.
                If alstrWhere.Count > 0 Then
                    strQuery = strQuery & " WHERE " & Join(alstrWhere.ToArray(), " AND ")
                End If


                ' Execute the query
                Using scmd As New SqlCommand(strQuery, scConnection, stTransaction)
                    scmd.CommandTimeout = 60
                    ' The names in the WHERE text and in this collection come from the same
                    ' strings, so each placeholder always has a matching parameter.
                    scmd.Parameters.AddRange(aspParams)
                    Using sda As New SqlDataAdapter(scmd)
                        ' Load the result into a temporary new datatable
                        Using dt As New clsDtPosKit
                            sda.Fill(dt)
                            If dt.Rows.Count > 0 Then
                                dr = CType(dt.Rows(0), clsDrPosKit)
                            End If
                        End Using
                    End Using
                End Using

            Catch tax As Threading.ThreadAbortException
                tx.Exception(tax)
                Throw

            Catch ax As Exception

                ' Log and rethrow
                tx.Exception(ax)
                Throw New ApplicationException("clsDbPosKit.GetDataRow: Error retrieving data from table ""PosKit"": " & ax.Message, ax)
            End Try

            Return dr
        End Using
    End Function

    ''' <summary>
    ''' Combines the LIKE rule for String values with first-row selection. For example, "abc%" for
    ''' ProductCode returns one row whose code starts with abc, or Nothing when none does; when
    ''' several rows match, which one is returned is not specified.
    ''' </summary>
    Friend Shared Function GetDataRowLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDrPosKit

        ' Create a new tracing object to wrap our method.
        Using tx As New TraceObject()

            Dim dr As clsDrPosKit = Nothing

            Try

                Dim strQuery As String
                Dim alstrWhere As New List(Of String)

                ' Create the query
                strQuery = _
                "SELECT [PosKitID], [ProductCode], [PosKitDescription], [PosKitAltDescription], [PosKitStartDate], [PosKitEndDate], " & _
                "[PosKitDateDependent], [PosKitCost], [PosKitAllowInterchange], [PosKitIsActive], [PosKitCreated], [PosKitModified], " & _
                "[PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] " & _
                "FROM [PosKit]"
                For Each sprm As SqlParameter In aspParams
                    If Not sprm.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sprm.ParameterName)
                    End If
                    ' The test is made on each Value at call time; a value of DBNull or Nothing is
                    ' not a String, so it gets "=".
                    If TypeOf (sprm.Value) Is String Then
                        alstrWhere.Add("[" & sprm.ParameterName.Trim(CChar("@")) & "] LIKE " & sprm.ParameterName)
                    Else
                        alstrWhere.Add("[" & sprm.ParameterName.Trim(CChar("@")) & "] = " & sprm.ParameterName)
                    End If
                Next sprm
                If alstrWhere.Count > 0 Then
                    strQuery = strQuery & " WHERE " & Join(alstrWhere.ToArray(), " AND ")
                End If


                ' Execute the query
                Using scmd As New SqlCommand(strQuery, scConnection, stTransaction)
                    scmd.CommandTimeout = 60
                    scmd.Parameters.AddRange(aspParams)
                    Using sda As New SqlDataAdapter(scmd)
                        ' Load the result into a temporary new datatable
                        Using dt As New clsDtPosKit
                            sda.Fill(dt)
                            If dt.Rows.Count > 0 Then
                                dr = CType(dt.Rows(0), clsDrPosKit)
                            End If
                        End Using
                    End Using
                End Using

            Catch tax As Threading.ThreadAbortException
                tx.Exception(tax)
                Throw

            Catch ax As Exception

                ' Log and rethrow
                tx.Exception(ax)
                Throw New ApplicationException("clsDbPosKit.GetDataRow: Error retrieving data from table ""PosKit"": " & ax.Message, ax)
            End Try

            Return dr
        End Using
    End Function

    ''' <summary>
    ''' Looks up a row by its key with a fixed query, so no column name comes from the caller.
    ''' Returns Nothing when no row has that PosKitID.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidPosKitID As Guid) As clsDrPosKit

        ' Create a new tracing object to wrap our method.
        Using tx As New TraceObject()

            Dim dr As clsDrPosKit = Nothing

            Try

                Dim strQuery As String

                ' Create the query
                strQuery = _
                "SELECT [PosKitID], [ProductCode], [PosKitDescription], [PosKitAltDescription], [PosKitStartDate], [PosKitEndDate], " & _
                "[PosKitDateDependent], [PosKitCost], [PosKitAllowInterchange], [PosKitIsActive], [PosKitCreated], [PosKitModified], " & _
                "[PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] " & _
                "FROM [PosKit] WHERE [PosKitID] = @PosKitID"

                ' Execute the query
                Using scmd As New SqlCommand(strQuery, scConnection, stTransaction)
                    scmd.CommandTimeout = 60
                    ' AddWithValue infers the SQL type from the Guid, which gives a
                    ' uniqueidentifier parameter for @PosKitID in the query text.
                    scmd.Parameters.AddWithValue("@PosKitID", guidPosKitID)
                    Using sda As New SqlDataAdapter(scmd)
                        ' Load the result into a temporary new datatable
                        Using dt As New clsDtPosKit
                            sda.Fill(dt)
                            If dt.Rows.Count > 0 Then
                                ' If more than one row comes back for the id, only the first one
                                ' is kept.
                                dr = CType(dt.Rows(0), clsDrPosKit)
                            End If
                        End Using
                    End Using
                End Using

            Catch tax As Threading.ThreadAbortException
                tx.Exception(tax)
                Throw

            Catch ax As Exception

                ' Log and rethrow
                tx.Exception(ax)
                Throw New ApplicationException("clsDbPosKit.GetDataRow: Error retrieving data from table ""PosKit"": " & ax.Message, ax)
            End Try

            Return dr
        End Using
    End Function

    ''' <summary>
    ''' Loads every row of the table into a new typed table that the caller receives and owns; when
    ''' the table is empty, the result is a table with zero rows, not Nothing.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDtPosKit

        ' Create a new tracing object to wrap our method.
        Using tx As New TraceObject()

            Dim dt As clsDtPosKit

            Try

                Dim strQuery As String

                ' Create the query
                strQuery = _
                "SELECT [PosKitID], [ProductCode], [PosKitDescription], [PosKitAltDescription], [PosKitStartDate], [PosKitEndDate], " & _
                "[PosKitDateDependent], [PosKitCost], [PosKitAllowInterchange], [PosKitIsActive], [PosKitCreated], [PosKitModified], " & _
                "[PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] " & _
                "FROM [PosKit]"

                ' Execute the query
                Using scmd As New SqlCommand(strQuery, scConnection, stTransaction)
                    scmd.CommandTimeout = 60
                    Using sda As New SqlDataAdapter(scmd)
                        ' Load the result into a new datatable
                        dt = New clsDtPosKit
                        ' Unlike in GetDataRow, the table is not in a Using block, because it is
                        ' the value returned.
                        sda.Fill(dt)
                    End Using
                End Using

            Catch tax As Threading.ThreadAbortException
                tx.Exception(tax)
                Throw

            Catch ax As Exception

                ' Log and rethrow
                tx.Exception(ax)
                Throw New ApplicationException("clsDbPosKit.GetDataTable: Error retrieving data from table ""PosKit"": " & ax.Message, ax)
            End Try

            Return dt
        End Using
    End Function

    ''' <summary>
    ''' Validates the ORDER BY text before building the query, so a rejected string is never sent to
    ''' the server.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDtPosKit

        ' Create a new tracing object to wrap our method.
        Using tx As New TraceObject()

            Dim dt As clsDtPosKit

            Try

                Dim strQuery As String

                ' The ApplicationException raised here is inside the Try, so it is caught below
                ' and wrapped again with the "Error retrieving data" prefix.
                If Not IsSafeOrderBy(strOrderBy) Then
                    Throw New ApplicationException("Invalid sort order: " & strOrderBy)
                End If

                ' Create the query
                strQuery = _
                "SELECT [PosKitID], [ProductCode], [PosKitDescription], [PosKitAltDescription], [PosKitStartDate], [PosKitEndDate], " & _
                "[PosKitDateDependent], [PosKitCost], [PosKitAllowInterchange], [PosKitIsActive], [PosKitCreated], [PosKitModified], " & _
                "[PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] " & _
                "FROM [PosKit] ORDER BY " & strOrderBy

                ' Execute the query
                Using scmd As New SqlCommand(strQuery, scConnection, stTransaction)
                    ' The finished text ends in "FROM [PosKit] ORDER BY " followed by the caller's
                    ' string exactly as given, for example "ORDER BY PosKitSortOrder ASC".
                    scmd.CommandTimeout = 60
                    Using sda As New SqlDataAdapter(scmd)
                        ' Load the result into a new datatable
                        dt = New clsDtPosKit
                        sda.Fill(dt)
                    End Using
                End Using

            Catch tax As Threading.ThreadAbortException
                tx.Exception(tax)
                Throw

            Catch ax As Exception

                ' Log and rethrow
                tx.Exception(ax)
                Throw New ApplicationException("clsDbPosKit.GetDataTable: Error retrieving data from table ""PosKit"": " & ax.Message, ax)
            End Try

            Return dt
        End Using
    End Function

    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosKit

        ' Create a new tracing object to wrap our method.
        Using tx As New TraceObject()

            Dim dt As clsDtPosKit

            Try

                Dim strQuery As String
                Dim alstrWhere As New List(Of String)

                ' Create the query
                strQuery = _
                "SELECT [PosKitID], [ProductCode], [PosKitDescription], [PosKitAltDescription], [PosKitStartDate], [PosKitEndDate], " & _
                "[PosKitDateDependent], [PosKitCost], [PosKitAllowInterchange], [PosKitIsActive], [PosKitCreated], [PosKitModified], " & _
                "[PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] " & _
                "FROM [PosKit]"
                For Each sprm As SqlParameter In aspParams
                    If Not sprm.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sprm.ParameterName)
                    End If
                    ' String values use "=" as well; the LIKE behaviour exists only in the methods
                    ' whose names contain Like.
                    alstrWhere.Add("[" & sprm.ParameterName.Trim(CChar("@")) & "] = " & sprm.ParameterName)
                Next sprm
                If alstrWhere.Count > 0 Then
                    strQuery = strQuery & " WHERE " & Join(alstrWhere.ToArray(), " AND ")
                End If


                ' Execute the query
                Using scmd As New SqlCommand(strQuery, scConnection, stTransaction)
                    scmd.CommandTimeout = 60
                    scmd.Parameters.AddRange(aspParams)
                    Using sda As New SqlDataAdapter(scmd)
                        ' Load the result into a new datatable
                        dt = New clsDtPosKit
                        ' With no parameters this returns the same full table as the two-argument
                        ' overload.
                        sda.Fill(dt)
                    End Using
                End Using

            Catch tax As Threading.ThreadAbortException
                tx.Exception(tax)
                Throw

            Catch ax As Exception

                ' Log and rethrow
                tx.Exception(ax)
                Throw New ApplicationException("clsDbPosKit.GetDataTable: Error retrieving data from table ""PosKit"": " & ax.Message, ax)
            End Try

            Return dt
        End Using
    End Function

    ''' <summary>
    ''' SQL requires WHERE to come before ORDER BY, so the conditions are appended first and the
    ''' sort clause last. Parameter names are checked before the sort text, so a bad name is
    ''' reported even when the sort is also invalid.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosKit

        ' Create a new tracing object to wrap our method.
        Using tx As New TraceObject()

            Dim dt As clsDtPosKit

            Try

                Dim strQuery As String
                Dim alstrWhere As New List(Of String)

                ' Create the query
                strQuery = _
                "SELECT [PosKitID], [ProductCode], [PosKitDescription], [PosKitAltDescription], [PosKitStartDate], [PosKitEndDate], " & _
                "[PosKitDateDependent], [PosKitCost], [PosKitAllowInterchange], [PosKitIsActive], [PosKitCreated], [PosKitModified], " & _
                "[PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] " & _
                "FROM [PosKit]"
                For Each sprm As SqlParameter In aspParams
                    If Not sprm.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sprm.ParameterName)
                    End If
                    alstrWhere.Add("[" & sprm.ParameterName.Trim(CChar("@")) & "] = " & sprm.ParameterName)
                Next sprm
                If alstrWhere.Count > 0 Then
                    strQuery = strQuery & " WHERE " & Join(alstrWhere.ToArray(), " AND ")
                End If

                ' The sort text is checked after the WHERE text is built and before the command is
                ' created, so nothing runs when it fails.
                If Not IsSafeOrderBy(strOrderBy) Then
                    Throw New ApplicationException("Invalid sort order: " & strOrderBy)
                End If
                ' For example, strOrderBy "PosKitSortOrder, PosKitDescription DESC" with one
                ' parameter named @ProductCode gives "... FROM [PosKit] WHERE [ProductCode] =
                ' @ProductCode ORDER BY PosKitSortOrder, PosKitDescription DESC".
                strQuery = strQuery & " ORDER BY " & strOrderBy

                ' Execute the query
                Using scmd As New SqlCommand(strQuery, scConnection, stTransaction)
                    scmd.CommandTimeout = 60
                    scmd.Parameters.AddRange(aspParams)
                    Using sda As New SqlDataAdapter(scmd)
                        ' Load the result into a new datatable
                        dt = New clsDtPosKit
                        sda.Fill(dt)
                    End Using
                End Using

            Catch tax As Threading.ThreadAbortException
                tx.Exception(tax)
                Throw

            Catch ax As Exception

                ' Log and rethrow
                tx.Exception(ax)
                Throw New ApplicationException("clsDbPosKit.GetDataTable: Error retrieving data from table ""PosKit"": " & ax.Message, ax)
            End Try

            Return dt
        End Using
    End Function

    Friend Shared Function GetDataTableLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosKit

        ' Create a new tracing object to wrap our method.
        Using tx As New TraceObject()

            Dim dt As clsDtPosKit

            Try

                Dim strQuery As String
                Dim alstrWhere As New List(Of String)

                ' Create the query
                strQuery = _
                "SELECT [PosKitID], [ProductCode], [PosKitDescription], [PosKitAltDescription], [PosKitStartDate], [PosKitEndDate], " & _
                "[PosKitDateDependent], [PosKitCost], [PosKitAllowInterchange], [PosKitIsActive], [PosKitCreated], [PosKitModified], " & _
                "[PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] " & _
                "FROM [PosKit]"
                For Each sprm As SqlParameter In aspParams
                    If Not sprm.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sprm.ParameterName)
                    End If
                    ' The choice depends on each value's runtime type, not on the column's SQL
                    ' type, so a number passed as a String still gets LIKE.
                    If TypeOf (sprm.Value) Is String Then
                        alstrWhere.Add("[" & sprm.ParameterName.Trim(CChar("@")) & "] LIKE " & sprm.ParameterName)
                    Else
                        alstrWhere.Add("[" & sprm.ParameterName.Trim(CChar("@")) & "] = " & sprm.ParameterName)
                    End If
                Next sprm
                If alstrWhere.Count > 0 Then
                    strQuery = strQuery & " WHERE " & Join(alstrWhere.ToArray(), " AND ")
                End If

                ' Execute the query
                Using scmd As New SqlCommand(strQuery, scConnection, stTransaction)
                    scmd.CommandTimeout = 60
                    scmd.Parameters.AddRange(aspParams)
                    Using sda As New SqlDataAdapter(scmd)
                        ' Load the result into a new datatable
                        dt = New clsDtPosKit
                        sda.Fill(dt)
                    End Using
                End Using

            Catch tax As Threading.ThreadAbortException
                tx.Exception(tax)
                Throw

            Catch ax As Exception

                ' Log and rethrow
                tx.Exception(ax)
                Throw New ApplicationException("clsDbPosKit.GetDataTable: Error retrieving data from table ""PosKit"": " & ax.Message, ax)
            End Try

            Return dt
        End Using
    End Function

    ''' <summary>
    ''' Adds LIKE filtering to a validated ORDER BY, built in the same sequence as GetDataTableSort:
    ''' conditions first, then the sort check, then the sort clause.
    ''' </summary>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosKit

        ' Create a new tracing object to wrap our method.
        Using tx As New TraceObject()

            Dim dt As clsDtPosKit

            Try

                Dim strQuery As String
                Dim alstrWhere As New List(Of String)

                ' Create the query
                strQuery = _
                "SELECT [PosKitID], [ProductCode], [PosKitDescription], [PosKitAltDescription], [PosKitStartDate], [PosKitEndDate], " & _
                "[PosKitDateDependent], [PosKitCost], [PosKitAllowInterchange], [PosKitIsActive], [PosKitCreated], [PosKitModified], " & _
                "[PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] " & _
                "FROM [PosKit]"
                For Each sprm As SqlParameter In aspParams
                    If Not sprm.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sprm.ParameterName)
                    End If
                    If TypeOf (sprm.Value) Is String Then
                        alstrWhere.Add("[" & sprm.ParameterName.Trim(CChar("@")) & "] LIKE " & sprm.ParameterName)
                    Else
                        alstrWhere.Add("[" & sprm.ParameterName.Trim(CChar("@")) & "] = " & sprm.ParameterName)
                    End If
                Next sprm
                If alstrWhere.Count > 0 Then
                    strQuery = strQuery & " WHERE " & Join(alstrWhere.ToArray(), " AND ")
                End If

                ' With no parameters the query has no WHERE, and the ORDER BY follows FROM
                ' [PosKit] directly.
                If Not IsSafeOrderBy(strOrderBy) Then
                    Throw New ApplicationException("Invalid sort order: " & strOrderBy)
                End If
                strQuery = strQuery & " ORDER BY " & strOrderBy

                ' Execute the query
                Using scmd As New SqlCommand(strQuery, scConnection, stTransaction)
                    scmd.CommandTimeout = 60
                    scmd.Parameters.AddRange(aspParams)
                    Using sda As New SqlDataAdapter(scmd)
                        ' Load the result into a new datatable
                        dt = New clsDtPosKit
                        sda.Fill(dt)
                    End Using
                End Using

            Catch tax As Threading.ThreadAbortException
                tx.Exception(tax)
                Throw

            Catch ax As Exception

                ' Log and rethrow
                tx.Exception(ax)
                Throw New ApplicationException("clsDbPosKit.GetDataTable: Error retrieving data from table ""PosKit"": " & ax.Message, ax)
            End Try

            Return dt
        End Using
    End Function

    ''' <summary>
    ''' Runs the same fixed key query as the Guid overload of GetDataRow but returns the whole typed
    ''' table, so an absent id gives zero rows rather than Nothing.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidPosKitID As Guid) As clsDtPosKit

        ' Create a new tracing object to wrap our method.
        Using tx As New TraceObject()

            Dim dt As clsDtPosKit

            Try

                Dim strQuery As String

                ' Create the query
                strQuery = _
                "SELECT [PosKitID], [ProductCode], [PosKitDescription], [PosKitAltDescription], [PosKitStartDate], [PosKitEndDate], " & _
                "[PosKitDateDependent], [PosKitCost], [PosKitAllowInterchange], [PosKitIsActive], [PosKitCreated], [PosKitModified], " & _
                "[PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] " & _
                "FROM [PosKit] WHERE [PosKitID] = @PosKitID"

                ' Execute the query
                Using scmd As New SqlCommand(strQuery, scConnection, stTransaction)
                    scmd.CommandTimeout = 60
                    scmd.Parameters.AddWithValue("@PosKitID", guidPosKitID)
                    Using sda As New SqlDataAdapter(scmd)
                        ' Load the result into a new datatable
                        dt = New clsDtPosKit
                        ' The table is created fresh for each call, so results from earlier calls
                        ' are never mixed into it.
                        sda.Fill(dt)
                    End Using
                End Using

            Catch tax As Threading.ThreadAbortException
                tx.Exception(tax)
                Throw

            Catch ax As Exception

                ' Log and rethrow
                tx.Exception(ax)
                Throw New ApplicationException("clsDbPosKit.GetDataTable: Error retrieving data from table ""PosKit"": " & ax.Message, ax)
            End Try

            Return dt
        End Using
    End Function


End Class
