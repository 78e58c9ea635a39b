Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbGiftCard

#Region "Fill"

#Region "Fill"

#Region "No primary keys"

    ''' <summary>
    ''' Fills the given data set with rows from the GiftCard table based on the given parameters.
    ''' </summary>
    ''' <param name="dsDataSet">The data set to fill.</param>
    ''' <param name="aspParams">The parameters, where the member <c>SqlParameter.ParameterName</c> is the name of the column,
    ''' but with the leading "@" character.</param>
    ''' <remarks>Each column can be specified once only.
    ''' Column "Code" uses a string, which can include "%" to match more patterns e.g.
    ''' <c>New SqlParameter("@Code", "FRA%")</c>
    ''' Only matching rows will be returned.
    ''' Parameters to this function can not be Nothing.
    ''' </remarks>
    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams() As SqlParameter)

        ' Each call opens and disposes its own connection from g_strConnectionString, so the read
        ' runs outside any transaction the caller holds. To read rows written but not yet
        ' committed in such a transaction, use the overloads that take the SqlTransaction.
        Using loMethodTrace As New TraceObject

            Try

                Dim lstrSelectSQL As String
                Dim lstrWhereSQL As New List(Of String)
                lstrSelectSQL = "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active] FROM [GiftCard]"
                For Each lspParam As SqlParameter In aspParams
                    ' This check runs inside the Try, so the exception reaches the caller wrapped
                    ' by the general handler below, with the "clsDbGiftCard.Fill:" prefix and this
                    ' message as InnerException.
                    If Not lspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & lspParam.ParameterName)
                    End If
                    ' Only a String value gets LIKE. Every other type, including DBNull.Value,
                    ' gets "=". For example, "@Code","FRA%" builds "[Code] LIKE @Code", while
                    ' "@Active",True builds "[Active] = @Active". To match a string exactly, it
                    ' must not contain "%", "_" or "[". A DBNull value builds "= @Col", which
                    ' under SQL Server's default ANSI_NULLS setting matches no row.
                    If TypeOf lspParam.Value Is String Then
                        ' The column name comes from the parameter name with every leading and
                        ' trailing "@" removed, so "@Code" gives "[Code]". It must name a real
                        ' GiftCard column, or the server rejects the query.
                        lstrWhereSQL.Add("[" & lspParam.ParameterName.Trim("@"c) & "] LIKE " & lspParam.ParameterName)
                    Else
                        lstrWhereSQL.Add("[" & lspParam.ParameterName.Trim("@"c) & "] = " & lspParam.ParameterName)
                    End If
                Next
                ' With no parameters the WHERE clause is left out and every GiftCard row is
                ' loaded.
                If lstrWhereSQL.Count > 0 Then
                    ' Conditions are joined with AND, so a row must match every parameter, e.g.
                    ' "... WHERE [Code] LIKE @Code AND [Active] = @Active". Naming a column twice
                    ' declares the same SQL parameter twice, which the server rejects.
                    lstrSelectSQL &= " WHERE " & Join(lstrWhereSQL.ToArray, " AND ")
                End If

                Using lscConnection As New SqlConnection(g_strConnectionString)
                    lscConnection.Open()
                    Using scmSelect As New SqlCommand(lstrSelectSQL, lscConnection)
                        ' This raises the timeout from the ADO.NET default of 30 seconds to 60. A
                        ' slower query fails with a timeout that is wrapped by the handler below.
                        scmSelect.CommandTimeout = 60
                        ' The caller's SqlParameter objects are attached to this command as they
                        ' are. ADO.NET lets a parameter belong to only one parameter collection,
                        ' so pass new instances on each call. The placeholders built above match
                        ' these parameters because both come from ParameterName.
                        scmSelect.Parameters.AddRange(aspParams)
                        Using sdaAdapter As New SqlDataAdapter(scmSelect)
                            ' Rows are added to the "GiftCard" table of the data set, which is not
                            ' cleared first. Repeated calls append the same rows again unless that
                            ' table has a primary key to merge on.
                            sdaAdapter.Fill(dsDataSet, "GiftCard")
                        End Using
                    End Using
                    lscConnection.Close()
                End Using

            Catch oThreadAbortException As System.Threading.ThreadAbortException
                ' This handler sits before the general one so that a thread abort is traced and
                ' rethrown unchanged, instead of being wrapped in ApplicationException.
                loMethodTrace.Exception(oThreadAbortException)
                Throw

            Catch oException As Exception
                loMethodTrace.Exception(oException)
                ' Every other failure, including a bad parameter name, is wrapped here with the
                ' caught exception kept as InnerException. All overloads in this class use the
                ' same "clsDbGiftCard.Fill" prefix.
                Throw New ApplicationException("clsDbGiftCard.Fill: Error retrieving data from table ""GiftCard"": " & oException.Message, oException)

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Fills the given data set with rows from the GiftCard table based on the given parameters, sorting the results.
    ''' </summary>
    ''' <param name="dsDataSet">The data set to fill.</param>
    ''' <param name="strOrderBy">The column or SQL string in which the results are sorted.</param>
    ''' <param name="aspParams">The parameters, where the member <c>SqlParameter.ParameterName</c> is the name of the column,
    ''' but with the leading "@" character.</param>
    ''' <remarks>Each column can be specified once only.
    ''' Column "Code" uses a string, which can include "%" to match more patterns e.g.
    ''' <c>New SqlParameter("@Code", "FRA%")</c>
    ''' Only matching rows will be returned.
    ''' Parameters to this function can not be Nothing.
    ''' </remarks>
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, _
            ByVal ParamArray aspParams() As SqlParameter)

        ' This is the same as FillLike, with strOrderBy appended after the WHERE clause.
        Using loMethodTrace As New TraceObject

            Try

                Dim lstrSelectSQL As String
                Dim lstrWhereSQL As New List(Of String)
                lstrSelectSQL = "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active] FROM [GiftCard]"
                For Each lspParam As SqlParameter In aspParams
                    If Not lspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & lspParam.ParameterName)
                    End If
                    If TypeOf lspParam.Value Is String Then
                        lstrWhereSQL.Add("[" & lspParam.ParameterName.Trim("@"c) & "] LIKE " & lspParam.ParameterName)
                    Else
                        lstrWhereSQL.Add("[" & lspParam.ParameterName.Trim("@"c) & "] = " & lspParam.ParameterName)
                    End If
                Next
                If lstrWhereSQL.Count > 0 Then
                    lstrSelectSQL &= " WHERE " & Join(lstrWhereSQL.ToArray, " AND ")
                End If
                ' strOrderBy is inserted into the SQL text as it stands, so it must be a valid
                ' ORDER BY list such as "[Code] DESC".
                lstrSelectSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using lscConnection As New SqlConnection(g_strConnectionString)
                    lscConnection.Open()
                    Using scmSelect As New SqlCommand(lstrSelectSQL, lscConnection)
                        scmSelect.CommandTimeout = 60
                        scmSelect.Parameters.AddRange(aspParams)
                        Using sdaAdapter As New SqlDataAdapter(scmSelect)
                            sdaAdapter.Fill(dsDataSet, "GiftCard")
                        End Using
                    End Using
                    lscConnection.Close()
                End Using

            Catch oThreadAbortException As System.Threading.ThreadAbortException
                loMethodTrace.Exception(oThreadAbortException)
                Throw

            Catch oException As Exception
                loMethodTrace.Exception(oException)
                Throw New ApplicationException("clsDbGiftCard.Fill: Error retrieving data from table ""GiftCard"": " & oException.Message, oException)

            End Try

        End Using

    End Sub

#End Region

#Region "Primary keys"

    ''' <summary>
    ''' Fills the given data set with rows from the GiftCard table based on the given parameters.
    ''' </summary>
    ''' <param name="dsDataSet">The data set to fill.</param>
    ''' <param name="intGiftCardID">The value for the GiftCardID column used to find the correct GiftCard row.</param>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal intGiftCardID As Integer)

        ' This loads the row whose GiftCardID equals the given value. No match adds no rows and
        ' raises no error.
        Using loMethodTrace As New TraceObject

            Try

                Dim lstrSelectSQL As String
                lstrSelectSQL = "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active] FROM [GiftCard] WHERE [GiftCardID] = @GiftCardID"

                Using lscConnection As New SqlConnection(g_strConnectionString)
                    lscConnection.Open()
                    Using scmSelect As New SqlCommand(lstrSelectSQL, lscConnection)
                        scmSelect.CommandTimeout = 60
                        ' An Integer value lets AddWithValue infer SqlDbType.Int for @GiftCardID.
                        scmSelect.Parameters.AddWithValue("@GiftCardID", intGiftCardID)
                        Using sdaAdapter As New SqlDataAdapter(scmSelect)
                            sdaAdapter.Fill(dsDataSet, "GiftCard")
                        End Using
                    End Using
                    lscConnection.Close()
                End Using

            Catch oThreadAbortException As System.Threading.ThreadAbortException
                loMethodTrace.Exception(oThreadAbortException)
                Throw

            Catch oException As Exception
                loMethodTrace.Exception(oException)
                Throw New ApplicationException("clsDbGiftCard.Fill: Error retrieving data from table ""GiftCard"": " & oException.Message, oException)

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Fills the given data set with rows from the GiftCard table based on the given parameters, sorting the results.
    ''' </summary>
    ''' <param name="dsDataSet">The data set to fill.</param>
    ''' <param name="strOrderBy">The column or SQL string in which the results are sorted.</param>
    ''' <param name="intGiftCardID">The value for the GiftCardID column used to find the correct GiftCard row.</param>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, _
            ByVal intGiftCardID As Integer)

        Using loMethodTrace As New TraceObject

            Try

                Dim lstrSelectSQL As String
                ' ORDER BY follows the key filter. strOrderBy is inserted as it stands and must be
                ' a valid ORDER BY list.
                lstrSelectSQL = "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active] FROM [GiftCard] WHERE [GiftCardID] = @GiftCardID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using lscConnection As New SqlConnection(g_strConnectionString)
                    lscConnection.Open()
                    Using scmSelect As New SqlCommand(lstrSelectSQL, lscConnection)
                        scmSelect.CommandTimeout = 60
                        scmSelect.Parameters.AddWithValue("@GiftCardID", intGiftCardID)
                        Using sdaAdapter As New SqlDataAdapter(scmSelect)
                            sdaAdapter.Fill(dsDataSet, "GiftCard")
                        End Using
                    End Using
                    lscConnection.Close()
                End Using

            Catch oThreadAbortException As System.Threading.ThreadAbortException
                loMethodTrace.Exception(oThreadAbortException)
                Throw

            Catch oException As Exception
                loMethodTrace.Exception(oException)
                Throw New ApplicationException("clsDbGiftCard.Fill: Error retrieving data from table ""GiftCard"": " & oException.Message, oException)

            End Try

        End Using

    End Sub

#End Region
#End Region

#Region "Supplied SqlConnection"

#Region "Fill"

#Region "No primary keys"

    ''' <summary>
    ''' Fills the given data set with rows from the GiftCard table based on the given parameters.
    ''' </summary>
    ''' <param name="dsDataSet">The data set to fill.</param>
    ''' <param name="scConnection">The existing, open connection to the database.</param>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection)

        ' This loads the whole table over the caller's connection, which this method neither opens
        ' nor disposes. If the connection is passed closed, SqlDataAdapter.Fill opens it for the
        ' call and closes it again. If the connection has a pending local transaction, a command
        ' without that transaction fails, so use the SqlTransaction overloads in that case.
        Using loMethodTrace As New TraceObject

            Try

                Dim lstrSelectSQL As String
                lstrSelectSQL = "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active] FROM [GiftCard]"

                Using scmSelect As New SqlCommand(lstrSelectSQL, scConnection)
                    scmSelect.CommandTimeout = 60
                    Using sdaAdapter As New SqlDataAdapter(scmSelect)
                        sdaAdapter.Fill(dsDataSet, "GiftCard")
                    End Using
                End Using

            Catch oThreadAbortException As System.Threading.ThreadAbortException
                loMethodTrace.Exception(oThreadAbortException)
                Throw

            Catch oException As Exception
                loMethodTrace.Exception(oException)
                Throw New ApplicationException("clsDbGiftCard.Fill: Error retrieving data from table ""GiftCard"": " & oException.Message, oException)

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Fills the given data set with rows from the GiftCard table based on the given parameters, sorting the results.
    ''' </summary>
    ''' <param name="dsDataSet">The data set to fill.</param>
    ''' <param name="strOrderBy">The column or SQL string in which the results are sorted.</param>
    ''' <param name="scConnection">The existing, open connection to the database.</param>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection)

        Using loMethodTrace As New TraceObject

            Try

                Dim lstrSelectSQL As String
                ' There is no WHERE clause, so every row is loaded in strOrderBy order. strOrderBy
                ' must be a valid ORDER BY list.
                lstrSelectSQL = "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active] FROM [GiftCard] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scmSelect As New SqlCommand(lstrSelectSQL, scConnection)
                    scmSelect.CommandTimeout = 60
                    Using sdaAdapter As New SqlDataAdapter(scmSelect)
                        sdaAdapter.Fill(dsDataSet, "GiftCard")
                    End Using
                End Using

            Catch oThreadAbortException As System.Threading.ThreadAbortException
                loMethodTrace.Exception(oThreadAbortException)
                Throw

            Catch oException As Exception
                loMethodTrace.Exception(oException)
                Throw New ApplicationException("clsDbGiftCard.Fill: Error retrieving data from table ""GiftCard"": " & oException.Message, oException)

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Fills the given data set with rows from the GiftCard table based on the given parameters.
    ''' </summary>
    ''' <param name="dsDataSet">The data set to fill.</param>
    ''' <param name="scConnection">The existing, open connection to the database.</param>
    ''' <param name="aspParams">The parameters, where the member <c>SqlParameter.ParameterName</c> is the name of the column,
    ''' but with the leading "@" character.</param>
    ''' <remarks>Each column can be specified once only.
    ''' Parameters to this function can not be Nothing.
    ''' </remarks>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)

        ' Unlike FillLike, every parameter here compares with "=", so "%" in a string value is
        ' matched literally.
        Using loMethodTrace As New TraceObject

            Try

                Dim lstrSelectSQL As String
                Dim lstrWhereSQL As New List(Of String)
                lstrSelectSQL = "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active] FROM [GiftCard]"
                For Each lspParam As SqlParameter In aspParams
                    If Not lspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & lspParam.ParameterName)
                    End If
                    ' For example, "@Code","FRA%" builds "[Code] = @Code" and matches only a Code
                    ' equal to "FRA%". With no parameters, every row is loaded.
                    lstrWhereSQL.Add("[" & lspParam.ParameterName.Trim("@"c) & "] = " & lspParam.ParameterName)
                Next
                If lstrWhereSQL.Count > 0 Then
                    lstrSelectSQL &= " WHERE " & Join(lstrWhereSQL.ToArray, " AND ")
                End If

                Using scmSelect As New SqlCommand(lstrSelectSQL, scConnection)
                    scmSelect.CommandTimeout = 60
                    ' The parameters are attached as passed and can belong to only one command, so
                    ' give each call new SqlParameter instances.
                    scmSelect.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scmSelect)
                        sdaAdapter.Fill(dsDataSet, "GiftCard")
                    End Using
                End Using

            Catch oThreadAbortException As System.Threading.ThreadAbortException
                loMethodTrace.Exception(oThreadAbortException)
                Throw

            Catch oException As Exception
                loMethodTrace.Exception(oException)
                Throw New ApplicationException("clsDbGiftCard.Fill: Error retrieving data from table ""GiftCard"": " & oException.Message, oException)

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Fills the given data set with rows from the GiftCard table based on the given parameters, sorting the results.
    ''' </summary>
    ''' <param name="dsDataSet">The data set to fill.</param>
    ''' <param name="strOrderBy">The column or SQL string in which the results are sorted.</param>
    ''' <param name="scConnection">The existing, open connection to the database.</param>
    ''' <param name="aspParams">The parameters, where the member <c>SqlParameter.ParameterName</c> is the name of the column,
    ''' but with the leading "@" character.</param>
    ''' <remarks>Each column can be specified once only.
    ''' Parameters to this function can not be Nothing.
    ''' </remarks>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, _
            ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)

        ' This is the equality-only filter over the caller's connection, with strOrderBy appended
        ' after the WHERE clause.
        Using loMethodTrace As New TraceObject

            Try

                Dim lstrSelectSQL As String
                Dim lstrWhereSQL As New List(Of String)
                lstrSelectSQL = "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active] FROM [GiftCard]"
                For Each lspParam As SqlParameter In aspParams
                    If Not lspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & lspParam.ParameterName)
                    End If
                    lstrWhereSQL.Add("[" & lspParam.ParameterName.Trim("@"c) & "] = " & lspParam.ParameterName)
                Next
                If lstrWhereSQL.Count > 0 Then
                    lstrSelectSQL &= " WHERE " & Join(lstrWhereSQL.ToArray, " AND ")
                End If
                ' strOrderBy is inserted as it stands.
                lstrSelectSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scmSelect As New SqlCommand(lstrSelectSQL, scConnection)
                    scmSelect.CommandTimeout = 60
                    scmSelect.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scmSelect)
                        sdaAdapter.Fill(dsDataSet, "GiftCard")
                    End Using
                End Using

            Catch oThreadAbortException As System.Threading.ThreadAbortException
                loMethodTrace.Exception(oThreadAbortException)
                Throw

            Catch oException As Exception
                loMethodTrace.Exception(oException)
                Throw New ApplicationException("clsDbGiftCard.Fill: Error retrieving data from table ""GiftCard"": " & oException.Message, oException)

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Fills the given data set with rows from the GiftCard table based on the given parameters.
    ''' </summary>
    ''' <param name="dsDataSet">The data set to fill.</param>
    ''' <param name="scConnection">The existing, open connection to the database.</param>
    ''' <param name="aspParams">The parameters, where the member <c>SqlParameter.ParameterName</c> is the name of the column,
    ''' but with the leading "@" character.</param>
    ''' <remarks>Each column can be specified once only.
    ''' Column "Code" uses a string, which can include "%" to match more patterns e.g.
    ''' <c>New SqlParameter("@Code", "FRA%")</c>
    ''' Only matching rows will be returned.
    ''' Parameters to this function can not be Nothing.
    ''' </remarks>
    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, _
            ByVal ParamArray aspParams() As SqlParameter)

        ' This is the LIKE-for-strings filter over the caller's connection, which stays open and
        ' owned by the caller afterwards.
        Using loMethodTrace As New TraceObject

            Try

                Dim lstrSelectSQL As String
                Dim lstrWhereSQL As New List(Of String)
                lstrSelectSQL = "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active] FROM [GiftCard]"
                For Each lspParam As SqlParameter In aspParams
                    If Not lspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & lspParam.ParameterName)
                    End If
                    ' Only String values use LIKE. Numbers, booleans, dates and DBNull use "=".
                    If TypeOf lspParam.Value Is String Then
                        lstrWhereSQL.Add("[" & lspParam.ParameterName.Trim("@"c) & "] LIKE " & lspParam.ParameterName)
                    Else
                        lstrWhereSQL.Add("[" & lspParam.ParameterName.Trim("@"c) & "] = " & lspParam.ParameterName)
                    End If
                Next
                If lstrWhereSQL.Count > 0 Then
                    lstrSelectSQL &= " WHERE " & Join(lstrWhereSQL.ToArray, " AND ")
                End If

                Using scmSelect As New SqlCommand(lstrSelectSQL, scConnection)
                    scmSelect.CommandTimeout = 60
                    ' The SqlParameter objects passed in are attached to this command and cannot
                    ' be reused in another command's collection.
                    scmSelect.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scmSelect)
                        sdaAdapter.Fill(dsDataSet, "GiftCard")
                    End Using
                End Using

            Catch oThreadAbortException As System.Threading.ThreadAbortException
                loMethodTrace.Exception(oThreadAbortException)
                Throw

            Catch oException As Exception
                loMethodTrace.Exception(oException)
                Throw New ApplicationException("clsDbGiftCard.Fill: Error retrieving data from table ""GiftCard"": " & oException.Message, oException)

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Fills the given data set with rows from the GiftCard table based on the given parameters, sorting the results.
    ''' </summary>
    ''' <param name="dsDataSet">The data set to fill.</param>
    ''' <param name="strOrderBy">The column or SQL string in which the results are sorted.</param>
    ''' <param name="scConnection">The existing, open connection to the database.</param>
    ''' <param name="aspParams">The parameters, where the member <c>SqlParameter.ParameterName</c> is the name of the column,
    ''' but with the leading "@" character.</param>
    ''' <remarks>Each column can be specified once only.
    ''' Column "Code" uses a string, which can include "%" to match more patterns e.g.
    ''' <c>New SqlParameter("@Code", "FRA%")</c>
    ''' Only matching rows will be returned.
    ''' Parameters to this function can not be Nothing.
    ''' </remarks>
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, _
            ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)

        ' This is the LIKE-for-strings filter over the caller's connection, with strOrderBy
        ' appended after the WHERE clause.
        Using loMethodTrace As New TraceObject

            Try

                Dim lstrSelectSQL As String
                Dim lstrWhereSQL As New List(Of String)
                lstrSelectSQL = "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active] FROM [GiftCard]"
                For Each lspParam As SqlParameter In aspParams
                    If Not lspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & lspParam.ParameterName)
                    End If
                    ' "@Code","FRA%" builds "[Code] LIKE @Code". A non-string value builds "[Col]
                    ' = @Col".
                    If TypeOf lspParam.Value Is String Then
                        lstrWhereSQL.Add("[" & lspParam.ParameterName.Trim("@"c) & "] LIKE " & lspParam.ParameterName)
                    Else
                        lstrWhereSQL.Add("[" & lspParam.ParameterName.Trim("@"c) & "] = " & lspParam.ParameterName)
                    End If
                Next
                If lstrWhereSQL.Count > 0 Then
                    lstrSelectSQL &= " WHERE " & Join(lstrWhereSQL.ToArray, " AND ")
                End If
                lstrSelectSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scmSelect As New SqlCommand(lstrSelectSQL, scConnection)
                    scmSelect.CommandTimeout = 60
                    scmSelect.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scmSelect)
                        sdaAdapter.Fill(dsDataSet, "GiftCard")
                    End Using
                End Using

            Catch oThreadAbortException As System.Threading.ThreadAbortException
                loMethodTrace.Exception(oThreadAbortException)
                Throw

            Catch oException As Exception
                loMethodTrace.Exception(oException)
                Throw New ApplicationException("clsDbGiftCard.Fill: Error retrieving data from table ""GiftCard"": " & oException.Message, oException)

            End Try

        End Using

    End Sub

#End Region

#Region "Primary keys"

    ''' <summary>
    ''' Fills the given data set with rows from the GiftCard table based on the given parameters.
    ''' </summary>
    ''' <param name="dsDataSet">The data set to fill.</param>
    ''' <param name="scConnection">The existing, open connection to the database.</param>
    ''' <param name="intGiftCardID">The value for the GiftCardID column used to find the correct GiftCard row.</param>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal intGiftCardID As Integer)

        ' This loads the row with the given GiftCardID over the caller's connection. No match adds
        ' no rows.
        Using loMethodTrace As New TraceObject

            Try

                Dim lstrSelectSQL As String
                lstrSelectSQL = "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active] FROM [GiftCard] WHERE [GiftCardID] = @GiftCardID"

                Using scmSelect As New SqlCommand(lstrSelectSQL, scConnection)
                    scmSelect.CommandTimeout = 60
                    ' @GiftCardID is the only parameter, and its name must match the placeholder
                    ' in the SQL above.
                    scmSelect.Parameters.AddWithValue("@GiftCardID", intGiftCardID)
                    Using sdaAdapter As New SqlDataAdapter(scmSelect)
                        sdaAdapter.Fill(dsDataSet, "GiftCard")
                    End Using
                End Using

            Catch oThreadAbortException As System.Threading.ThreadAbortException
                loMethodTrace.Exception(oThreadAbortException)
                Throw

            Catch oException As Exception
                loMethodTrace.Exception(oException)
                Throw New ApplicationException("clsDbGiftCard.Fill: Error retrieving data from table ""GiftCard"": " & oException.Message, oException)

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Fills the given data set with rows from the GiftCard table based on the given parameters, sorting the results.
    ''' </summary>
    ''' <param name="dsDataSet">The data set to fill.</param>
    ''' <param name="strOrderBy">The column or SQL string in which the results are sorted.</param>
    ''' <param name="scConnection">The existing, open connection to the database.</param>
    ''' <param name="intGiftCardID">The value for the GiftCardID column used to find the correct GiftCard row.</param>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal intGiftCardID As Integer)

        ' This is the key lookup over the caller's connection, with strOrderBy appended after the
        ' WHERE clause.
        Using loMethodTrace As New TraceObject

            Try

                Dim lstrSelectSQL As String
                lstrSelectSQL = "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active] FROM [GiftCard] WHERE [GiftCardID] = @GiftCardID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scmSelect As New SqlCommand(lstrSelectSQL, scConnection)
                    scmSelect.CommandTimeout = 60
                    scmSelect.Parameters.AddWithValue("@GiftCardID", intGiftCardID)
                    Using sdaAdapter As New SqlDataAdapter(scmSelect)
                        sdaAdapter.Fill(dsDataSet, "GiftCard")
                    End Using
                End Using

            Catch oThreadAbortException As System.Threading.ThreadAbortException
                loMethodTrace.Exception(oThreadAbortException)
                Throw

            Catch oException As Exception
                loMethodTrace.Exception(oException)
                Throw New ApplicationException("clsDbGiftCard.Fill: Error retrieving data from table ""GiftCard"": " & oException.Message, oException)

            End Try

        End Using

    End Sub

#End Region
#End Region
#End Region

#Region "Supplied SqlTransaction"

#Region "Fill"

#Region "No primary keys"

    ''' <summary>
    ''' Fills the given data set with rows from the GiftCard table based on the given parameters.
    ''' </summary>
    ''' <param name="dsDataSet">The data set to fill.</param>
    ''' <param name="scConnection">The existing, open connection to the database.</param>
    ''' <param name="stTransaction">The transaction against which the returned data will be reconciled.</param>
    ''' <remarks>Data updated in the transaction and the database are not available to other database
    ''' users until the transaction is commited or rolled back.</remarks>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)

        ' The command is enlisted in stTransaction, which must belong to scConnection. Reads then
        ' see rows written earlier in that transaction before it is committed. Committing or
        ' rolling back is left to the caller.
        Using loMethodTrace As New TraceObject

            Try

                Dim lstrSelectSQL As String
                lstrSelectSQL = "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active] FROM [GiftCard]"

                ' Passing the transaction is required: a command on a connection with a pending
                ' local transaction fails if its Transaction is not set.
                Using scmSelect As New SqlCommand(lstrSelectSQL, scConnection, stTransaction)
                    scmSelect.CommandTimeout = 60
                    Using sdaAdapter As New SqlDataAdapter(scmSelect)
                        sdaAdapter.Fill(dsDataSet, "GiftCard")
                    End Using
                End Using

            Catch oThreadAbortException As System.Threading.ThreadAbortException
                loMethodTrace.Exception(oThreadAbortException)
                Throw

            Catch oException As Exception
                loMethodTrace.Exception(oException)
                Throw New ApplicationException("clsDbGiftCard.Fill: Error retrieving data from table ""GiftCard"": " & oException.Message, oException)

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Fills the given data set with rows from the GiftCard table based on the given parameters, sorting the results.
    ''' </summary>
    ''' <param name="dsDataSet">The data set to fill.</param>
    ''' <param name="strOrderBy">The column or SQL string in which the results are sorted.</param>
    ''' <param name="scConnection">The existing, open connection to the database.</param>
    ''' <param name="stTransaction">The transaction against which the returned data will be reconciled.</param>
    ''' <remarks>Data updated in the transaction and the database are not available to other database
    ''' users until the transaction is commited or rolled back.</remarks>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, _
            ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)

        ' This loads the whole table inside the caller's transaction, sorted by strOrderBy.
        Using loMethodTrace As New TraceObject

            Try

                Dim lstrSelectSQL As String
                ' strOrderBy is inserted as it stands and must be a valid ORDER BY list.
                lstrSelectSQL = "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active] FROM [GiftCard] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scmSelect As New SqlCommand(lstrSelectSQL, scConnection, stTransaction)
                    scmSelect.CommandTimeout = 60
                    Using sdaAdapter As New SqlDataAdapter(scmSelect)
                        sdaAdapter.Fill(dsDataSet, "GiftCard")
                    End Using
                End Using

            Catch oThreadAbortException As System.Threading.ThreadAbortException
                loMethodTrace.Exception(oThreadAbortException)
                Throw

            Catch oException As Exception
                loMethodTrace.Exception(oException)
                Throw New ApplicationException("clsDbGiftCard.Fill: Error retrieving data from table ""GiftCard"": " & oException.Message, oException)

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Fills the given data set with rows from the GiftCard table based on the given parameters.
    ''' </summary>
    ''' <param name="dsDataSet">The data set to fill.</param>
    ''' <param name="scConnection">The existing, open connection to the database.</param>
    ''' <param name="stTransaction">The transaction against which the returned data will be reconciled.</param>
    ''' <param name="aspParams">The parameters, where the member <c>SqlParameter.ParameterName</c> is the name of the column,
    ''' but with the leading "@" character.</param>
    ''' <remarks>Data updated in the transaction and the database are not available to other database
    ''' users until the transaction is commited or rolled back.
    ''' Each column can be specified once only.
    ''' Parameters to this function can not be Nothing.
    ''' </remarks>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)

        ' This is the equality-only filter inside the caller's transaction. A string containing
        ' "%" is matched literally.
        Using loMethodTrace As New TraceObject

            Try

                Dim lstrSelectSQL As String
                Dim lstrWhereSQL As New List(Of String)
                lstrSelectSQL = "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active] FROM [GiftCard]"
                For Each lspParam As SqlParameter In aspParams
                    If Not lspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & lspParam.ParameterName)
                    End If
                    ' For example, "@GiftCardID",5 builds "[GiftCardID] = @GiftCardID". With no
                    ' parameters, every row is loaded.
                    lstrWhereSQL.Add("[" & lspParam.ParameterName.Trim("@"c) & "] = " & lspParam.ParameterName)
                Next
                If lstrWhereSQL.Count > 0 Then
                    lstrSelectSQL &= " WHERE " & Join(lstrWhereSQL.ToArray, " AND ")
                End If

                Using scmSelect As New SqlCommand(lstrSelectSQL, scConnection, stTransaction)
                    scmSelect.CommandTimeout = 60
                    ' The parameters are attached as passed, so each call needs new SqlParameter
                    ' instances.
                    scmSelect.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scmSelect)
                        sdaAdapter.Fill(dsDataSet, "GiftCard")
                    End Using
                End Using

            Catch oThreadAbortException As System.Threading.ThreadAbortException
                loMethodTrace.Exception(oThreadAbortException)
                Throw

            Catch oException As Exception
                loMethodTrace.Exception(oException)
                Throw New ApplicationException("clsDbGiftCard.Fill: Error retrieving data from table ""GiftCard"": " & oException.Message, oException)

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Fills the given data set with rows from the GiftCard table based on the given parameters, sorting the results.
    ''' </summary>
    ''' <param name="dsDataSet">The data set to fill.</param>
    ''' <param name="strOrderBy">The column or SQL string in which the results are sorted.</param>
    ''' <param name="scConnection">The existing, open connection to the database.</param>
    ''' <param name="stTransaction">The transaction against which the returned data will be reconciled.</param>
    ''' <param name="aspParams">The parameters, where the member <c>SqlParameter.ParameterName</c> is the name of the column,
    ''' but with the leading "@" character.</param>
    ''' <remarks>Data updated in the transaction and the database are not available to other database
    ''' users until the transaction is commited or rolled back.
    ''' Each column can be specified once only.
    ''' Parameters to this function can not be Nothing.
    ''' </remarks>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, _
            ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)

        ' This is the equality-only filter inside the caller's transaction, with strOrderBy
        ' appended after the WHERE clause.
        Using loMethodTrace As New TraceObject

            Try

                Dim lstrSelectSQL As String
                Dim lstrWhereSQL As New List(Of String)
                lstrSelectSQL = "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active] FROM [GiftCard]"
                For Each lspParam As SqlParameter In aspParams
                    If Not lspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & lspParam.ParameterName)
                    End If
                    lstrWhereSQL.Add("[" & lspParam.ParameterName.Trim("@"c) & "] = " & lspParam.ParameterName)
                Next
                If lstrWhereSQL.Count > 0 Then
                    lstrSelectSQL &= " WHERE " & Join(lstrWhereSQL.ToArray, " AND ")
                End If
                ' ORDER BY must come after WHERE, so it is appended last.
                lstrSelectSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scmSelect As New SqlCommand(lstrSelectSQL, scConnection, stTransaction)
                    scmSelect.CommandTimeout = 60
                    scmSelect.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scmSelect)
                        ' Rows are appended to the data set's "GiftCard" table, which is not
                        ' cleared first.
                        sdaAdapter.Fill(dsDataSet, "GiftCard")
                    End Using
                End Using

            Catch oThreadAbortException As System.Threading.ThreadAbortException
                loMethodTrace.Exception(oThreadAbortException)
                Throw

            Catch oException As Exception
                loMethodTrace.Exception(oException)
                Throw New ApplicationException("clsDbGiftCard.Fill: Error retrieving data from table ""GiftCard"": " & oException.Message, oException)

            End Try

        End Using

    End Sub

#End Region

#End Region

#End Region

#End Region

End Class
