' Reads and writes rows of the POSKit table through ADO.NET for the shared clsDbPOSKit class. The
' three Update overloads each run one UPDATE keyed on POSKitID, on a connection and transaction
' the caller supplies. They take the new values as typed arguments, as a clsDrPOSKit row, or as
' SqlParameter objects whose names double as column names. The GetDataRow, GetDataRowLike,
' GetDataTable and GetDataTableSort functions each open their own connection from
' g_strConnectionString, select the same fifteen columns into a clsDtPOSKit, and return either the
' first row or the whole table. Every method runs inside a modPerformance.TraceObject, records any
' failure on it, and rethrows either the thread abort itself or an ApplicationException wrapping
' the cause.
Option Explicit On
Option Strict On

Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbPOSKit

#Region "Constants"

#Region "field names"
  ''' <summary>
  ''' These strings are the POSKit column names; the row-based Update uses them as keys to read
  ''' values out of the row, so each must equal its column name as the table defines it.
  ''' </summary>
  Public Const FieldNamePOSKitID As String = "POSKitID"
  Public Const FieldNamePOSKitDescription As String = "POSKitDescription"
  Public Const FieldNamePOSKitAltDescription As String = "POSKitAltDescription"
  Public Const FieldNamePOSKitStartDate As String = "POSKitStartDate"
  Public Const FieldNamePOSKitEndDate As String = "POSKitEndDate"
  Public Const FieldNamePOSKitDateDependent As String = "POSKitDateDependent"
  Public Const FieldNamePOSKitCost As String = "POSKitCost"
  Public Const FieldNamePOSKitAllowInterchange As String = "POSKitAllowInterchange"
  Public Const FieldNamePOSKitIsActive As String = "POSKitIsActive"
  Public Const FieldNamePOSKitCreated As String = "POSKitCreated"
  Public Const FieldNamePOSKitModified As String = "POSKitModified"
#End Region

#End Region

  ''' <summary>
  ''' Overwrites all fourteen non-key columns of one POSKit row from typed arguments, so an argument
  ''' left as Nothing clears that column to NULL rather than keeping its old value. scConnection
  ''' must already be open and stTransaction must belong to it; the change then commits or rolls
  ''' back with the caller's transaction.
  ''' </summary>
  Friend Shared Sub Update( _
   ByVal scConnection As SqlConnection, _
   ByVal stTransaction As SqlTransaction, _
   ByVal guidPOSKitID As Guid, _
   ByVal strProductCode As String, _
   ByVal strPOSKitDescription As String, _
   ByVal strPOSKitAltDescription As String, _
   ByVal dtPOSKitStartDate As Nullable(Of DateTime), _
   ByVal dtPOSKitEndDate As Nullable(Of DateTime), _
   ByVal blnPOSKitDateDependent As Nullable(Of Boolean), _
   ByVal decPOSKitCost As Nullable(Of Decimal), _
   ByVal blnPOSKitAllowInterchange As Nullable(Of Boolean), _
   ByVal blnPOSKitIsActive As Nullable(Of Boolean), _
   ByVal dtPOSKitCreated As Nullable(Of DateTime), _
   ByVal dtPOSKitModified As Nullable(Of DateTime), _
   ByVal strPosKitForeColor As String, _
   ByVal strPosKitBackColor As String, _
   ByVal intPosKitSortOrder As Nullable(Of Int32) _
  )
    ' The trace object is disposed when the method leaves this block, whether normally or by
    ' exception, after any failure has been recorded on it.
    Using objTrace As New modPerformance.TraceObject
      Try
        ' Only the key appears in the WHERE clause, so a POSKitID that matches no row updates
        ' nothing and raises no error.
        Dim strSQL As String = _
         "UPDATE [POSKit] SET " & _
         "[ProductCode] = @ProductCode, " & _
         "[POSKitDescription] = @POSKitDescription, " & _
         "[POSKitAltDescription] = @POSKitAltDescription, " & _
         "[POSKitStartDate] = @POSKitStartDate, " & _
         "[POSKitEndDate] = @POSKitEndDate, " & _
         "[POSKitDateDependent] = @POSKitDateDependent, " & _
         "[POSKitCost] = @POSKitCost, " & _
         "[POSKitAllowInterchange] = @POSKitAllowInterchange, " & _
         "[POSKitIsActive] = @POSKitIsActive, " & _
         "[POSKitCreated] = @POSKitCreated, " & _
         "[POSKitModified] = @POSKitModified, " & _
         "[PosKitForeColor] = @PosKitForeColor, " & _
         "[PosKitBackColor] = @PosKitBackColor, " & _
         "[PosKitSortOrder] = @PosKitSortOrder " & _
         "WHERE [POSKitID] = @POSKitID"

        ' The command is tied to the caller's transaction, which SqlClient requires whenever the
        ' connection has a pending transaction; the connection itself is not closed here and stays
        ' open for the caller's later statements.
        Using cmd As New SqlCommand(strSQL, scConnection, stTransaction)
          ' CommandTimeout counts seconds: a statement still running after 5 seconds fails with a
          ' SqlException, which the general catch below wraps.
          cmd.CommandTimeout = 5

          ' The key is a plain Guid rather than a nullable value, so unlike every other value it
          ' is always sent and never NULL.
          cmd.Parameters.Add( _
           "@POSKitID", SqlDbType.UniqueIdentifier).Value = guidPOSKitID
          ' Each optional value follows one pattern: Nothing becomes DBNull.Value, because ADO.NET
          ' treats a parameter whose Value is Nothing as not supplied and the command then fails.
          ' A Nullable holding a value is boxed as its underlying value, so a Decimal? holding
          ' 12.5 is sent as the Decimal 12.5.
          If strProductCode Is Nothing Then
            cmd.Parameters.Add("@ProductCode", SqlDbType.VarChar).Value = System.DBNull.Value
          Else
            cmd.Parameters.Add("@ProductCode", SqlDbType.VarChar).Value = strProductCode
          End If
          If strPOSKitDescription Is Nothing Then
            cmd.Parameters.Add("@POSKitDescription", SqlDbType.NVarChar).Value = System.DBNull.Value
          Else
            cmd.Parameters.Add("@POSKitDescription", SqlDbType.NVarChar).Value = strPOSKitDescription
          End If
          If strPOSKitAltDescription Is Nothing Then
            cmd.Parameters.Add("@POSKitAltDescription", SqlDbType.NVarChar).Value = System.DBNull.Value
          Else
            cmd.Parameters.Add("@POSKitAltDescription", SqlDbType.NVarChar).Value = strPOSKitAltDescription
          End If
          If dtPOSKitStartDate Is Nothing Then
            cmd.Parameters.Add("@POSKitStartDate", SqlDbType.DateTime).Value = System.DBNull.Value
          Else
            cmd.Parameters.Add("@POSKitStartDate", SqlDbType.DateTime).Value = dtPOSKitStartDate
          End If
          If dtPOSKitEndDate Is Nothing Then
            cmd.Parameters.Add("@POSKitEndDate", SqlDbType.DateTime).Value = System.DBNull.Value
          Else
            cmd.Parameters.Add("@POSKitEndDate", SqlDbType.DateTime).Value = dtPOSKitEndDate
          End If
          If blnPOSKitDateDependent Is Nothing Then
            cmd.Parameters.Add("@POSKitDateDependent", SqlDbType.Bit).Value = System.DBNull.Value
          Else
            cmd.Parameters.Add("@POSKitDateDependent", SqlDbType.Bit).Value = blnPOSKitDateDependent
          End If
          If decPOSKitCost Is Nothing Then
            cmd.Parameters.Add("@POSKitCost", SqlDbType.Decimal).Value = System.DBNull.Value
          Else
            cmd.Parameters.Add("@POSKitCost", SqlDbType.Decimal).Value = decPOSKitCost
          End If
          If blnPOSKitAllowInterchange Is Nothing Then
            cmd.Parameters.Add("@POSKitAllowInterchange", SqlDbType.Bit).Value = System.DBNull.Value
          Else
            cmd.Parameters.Add("@POSKitAllowInterchange", SqlDbType.Bit).Value = blnPOSKitAllowInterchange
          End If
          If blnPOSKitIsActive Is Nothing Then
            cmd.Parameters.Add("@POSKitIsActive", SqlDbType.Bit).Value = System.DBNull.Value
          Else
            cmd.Parameters.Add("@POSKitIsActive", SqlDbType.Bit).Value = blnPOSKitIsActive
          End If
          If dtPOSKitCreated Is Nothing Then
            cmd.Parameters.Add("@POSKitCreated", SqlDbType.DateTime).Value = System.DBNull.Value
          Else
            cmd.Parameters.Add("@POSKitCreated", SqlDbType.DateTime).Value = dtPOSKitCreated
          End If
          If dtPOSKitModified Is Nothing Then
            cmd.Parameters.Add("@POSKitModified", SqlDbType.DateTime).Value = System.DBNull.Value
          Else
            cmd.Parameters.Add("@POSKitModified", SqlDbType.DateTime).Value = dtPOSKitModified
          End If
          If strPosKitForeColor Is Nothing Then
            ' With no size given, the Char parameter takes its size from the string supplied, so
            ' the colour text is sent at its own length.
            cmd.Parameters.Add("@PosKitForeColor", SqlDbType.Char).Value = System.DBNull.Value
          Else
            cmd.Parameters.Add("@PosKitForeColor", SqlDbType.Char).Value = strPosKitForeColor
          End If
          If strPosKitBackColor Is Nothing Then
            cmd.Parameters.Add("@PosKitBackColor", SqlDbType.Char).Value = System.DBNull.Value
          Else
            cmd.Parameters.Add("@PosKitBackColor", SqlDbType.Char).Value = strPosKitBackColor
          End If
          If intPosKitSortOrder Is Nothing Then
            cmd.Parameters.Add("@PosKitSortOrder", SqlDbType.Int).Value = System.DBNull.Value
          Else
            cmd.Parameters.Add("@PosKitSortOrder", SqlDbType.Int).Value = intPosKitSortOrder
          End If

          ' The affected-row count that ExecuteNonQuery returns is discarded, so a caller cannot
          ' tell from this method whether the key existed.
          cmd.ExecuteNonQuery()
        End Using
      Catch ex1 As Threading.ThreadAbortException
        objTrace.Exception(ex1)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        ' The wrapper keeps the original exception as InnerException and prefixes its message with
        ' the method and table, so a timeout surfaces as "clsDbPOSKit.Update: Error updating
        ' record in table "POSKit": " followed by the SqlException's own text.
        Throw New ApplicationException("clsDbPOSKit.Update: Error updating record in table ""POSKit"": " & ex.Message, ex)
      End Try
    End Using
  End Sub

  ''' <summary>
  ''' Runs the same full UPDATE, but takes every value, the key included, from a clsDrPOSKit row by
  ''' the FieldName constants. Values pass straight from the row's columns, so a column the row
  ''' holds as DBNull is written as NULL and no Nothing checks are made. The row's own change state
  ''' is neither read nor altered here.
  ''' </summary>
  Friend Shared Sub Update( _
   ByVal scConnection As SqlConnection, _
   ByVal stTransaction As SqlTransaction, _
   ByVal drRow As clsDrPOSKit _
  )
    Using objTrace As New modPerformance.TraceObject
      Try
        Dim strSQL As String = _
         "UPDATE [POSKit] SET " & _
         "[ProductCode] = @ProductCode, " & _
         "[POSKitDescription] = @POSKitDescription, " & _
         "[POSKitAltDescription] = @POSKitAltDescription, " & _
         "[POSKitStartDate] = @POSKitStartDate, " & _
         "[POSKitEndDate] = @POSKitEndDate, " & _
         "[POSKitDateDependent] = @POSKitDateDependent, " & _
         "[POSKitCost] = @POSKitCost, " & _
         "[POSKitAllowInterchange] = @POSKitAllowInterchange, " & _
         "[POSKitIsActive] = @POSKitIsActive, " & _
         "[POSKitCreated] = @POSKitCreated, " & _
         "[POSKitModified] = @POSKitModified, " & _
         "[PosKitForeColor] = @PosKitForeColor, " & _
         "[PosKitBackColor] = @PosKitBackColor, " & _
         "[PosKitSortOrder] = @PosKitSortOrder " & _
         "WHERE [POSKitID] = @POSKitID"

        Using cmd As New SqlCommand(strSQL, scConnection, stTransaction)
          cmd.CommandTimeout = 5

          ' The target record is chosen by the key value currently in the row, so the row must
          ' carry the POSKitID of the record to be overwritten.
          cmd.Parameters.Add("@POSKitID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePOSKitID)
          cmd.Parameters.Add("@ProductCode", SqlDbType.VarChar).Value = drRow(FieldNameProductCode)
          cmd.Parameters.Add("@POSKitDescription", SqlDbType.NVarChar).Value = drRow(FieldNamePOSKitDescription)
          cmd.Parameters.Add("@POSKitAltDescription", SqlDbType.NVarChar).Value = drRow(FieldNamePOSKitAltDescription)
          cmd.Parameters.Add("@POSKitStartDate", SqlDbType.DateTime).Value = drRow(FieldNamePOSKitStartDate)
          cmd.Parameters.Add("@POSKitEndDate", SqlDbType.DateTime).Value = drRow(FieldNamePOSKitEndDate)
          cmd.Parameters.Add("@POSKitDateDependent", SqlDbType.Bit).Value = drRow(FieldNamePOSKitDateDependent)
          cmd.Parameters.Add("@POSKitCost", SqlDbType.Decimal).Value = drRow(FieldNamePOSKitCost)
          cmd.Parameters.Add("@POSKitAllowInterchange", SqlDbType.Bit).Value = drRow(FieldNamePOSKitAllowInterchange)
          cmd.Parameters.Add("@POSKitIsActive", SqlDbType.Bit).Value = drRow(FieldNamePOSKitIsActive)
          cmd.Parameters.Add("@POSKitCreated", SqlDbType.DateTime).Value = drRow(FieldNamePOSKitCreated)
          cmd.Parameters.Add("@POSKitModified", SqlDbType.DateTime).Value = drRow(FieldNamePOSKitModified)
          cmd.Parameters.Add("@PosKitForeColor", SqlDbType.Char).Value = drRow(FieldNamePosKitForeColor)
          cmd.Parameters.Add("@PosKitBackColor", SqlDbType.Char).Value = drRow(FieldNamePosKitBackColor)
          cmd.Parameters.Add("@PosKitSortOrder", SqlDbType.Int).Value = drRow(FieldNamePosKitSortOrder)

          cmd.ExecuteNonQuery()
        End Using
      Catch ex1 As Threading.ThreadAbortException
        objTrace.Exception(ex1)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPOSKit.Update: Error updating record in table ""POSKit"": " & ex.Message, ex)
      End Try
    End Using
  End Sub

  Friend Shared Sub Update( _
   ByVal scConnection As SqlConnection, _
   ByVal stTransaction As SqlTransaction, _
   ByVal guidPOSKitID As Guid, _
   ByVal ParamArray aspParams() As SqlParameter _
  )
    Using objTrace As New modPerformance.TraceObject
      Dim strSQL As String
      Dim strColumnValuePairs As New List(Of String)
      Try
        For Each spThisParam As SqlParameter In aspParams
          ' Every name is checked before any SQL runs, so one name without '@' stops the whole
          ' call; the exception raised here is caught below and rewrapped with the Update prefix.
          If Not spThisParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. " & _
             "Parameter: " & spThisParam.ParameterName)
          Else
            strColumnValuePairs.Add("[" & spThisParam.ParameterName.TrimStart(New Char() {"@"c}) & _
             "] = " & spThisParam.ParameterName)
          End If
        Next spThisParam
        ' At least one parameter is needed: with none the list is empty, the text reads "SET
        ' WHERE", and the server rejects the statement.
        strSQL = _
         "UPDATE [POSKit] SET " & _
         String.Join(", ", strColumnValuePairs.ToArray()) & _
         " WHERE [POSKitID] = @POSKitID"
        Using cmd As New SqlCommand(strSQL, scConnection, stTransaction)
          cmd.CommandTimeout = 5
          cmd.Parameters.Add( _
           "@POSKitID", SqlDbType.UniqueIdentifier).Value = guidPOSKitID
          ' AddRange attaches the caller's own SqlParameter objects, so their Value and SqlDbType
          ' are used exactly as the caller set them; the key comes only from guidPOSKitID.
          cmd.Parameters.AddRange(aspParams)
          cmd.ExecuteNonQuery()
        End Using
      Catch ex1 As Threading.ThreadAbortException
        objTrace.Exception(ex1)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPOSKit.Update: Error updating record in table ""POSKit"": " & ex.Message, ex)
      End Try
    End Using
  End Sub


  ''' <summary>
  ''' Returns the first row the server sends for an unfiltered SELECT of the whole table, or Nothing
  ''' when the table is empty. Because the query has no ORDER BY, SQL Server does not promise which
  ''' row comes first.
  ''' </summary>
  Friend Shared Function GetDataRow() As clsDrPOSKit
    Using objTrace As New modPerformance.TraceObject
      Dim drReturn As clsDrPOSKit = Nothing
      '-----------------------------------------------------------------
      ' This procedure returns the first row that matches the filter
      ' criteria or nothing if no rows at all are returned.
      '-----------------------------------------------------------------
      Try
        Dim strSQL As String
        strSQL = _
         "SELECT " & _
         "[POSKitID], " & _
         "[ProductCode], " & _
         "[POSKitDescription], " & _
         "[POSKitAltDescription], " & _
         "[POSKitStartDate], " & _
         "[POSKitEndDate], " & _
         "[POSKitDateDependent], " & _
         "[POSKitCost], " & _
         "[POSKitAllowInterchange], " & _
         "[POSKitIsActive], " & _
         "[POSKitCreated], " & _
         "[POSKitModified], " & _
         "[PosKitForeColor], " & _
         "[PosKitBackColor], " & _
         "[PosKitSortOrder] " & _
         "FROM [POSKit]"
        ' Each read opens a new connection from g_strConnectionString rather than taking one from
        ' the caller, so it runs outside any transaction handed to the Update overloads.
        Using cnSource As New SqlConnection(g_strConnectionString)
          cnSource.Open()
          Using cmd As New SqlCommand(strSQL, cnSource)
            cmd.CommandTimeout = 5
            Using da As New SqlDataAdapter(cmd)
              Using dt As New clsDtPOSKit
                ' Fill loads every row of the table, even though only the first is kept.
                da.Fill(dt)
                If dt.Rows.Count > 0 Then
                  ' The returned row still belongs to this table object after the Using block has
                  ' disposed the table.
                  drReturn = DirectCast(dt.Rows(0), clsDrPOSKit)
                End If
              End Using
            End Using
          End Using
          cnSource.Close()
        End Using
      Catch ex1 As Threading.ThreadAbortException
        objTrace.Exception(ex1)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPOSKit.GetDataRow: Error retrieving data from table ""POSKit"": " & ex.Message, ex)
      End Try
      Return drReturn
    End Using
  End Function

  Friend Shared Function GetDataRow( _
   ByVal ParamArray aspParams() As SqlParameter _
  ) As clsDrPOSKit
    Using objTrace As New modPerformance.TraceObject
      Dim drReturn As clsDrPOSKit = Nothing
      '-----------------------------------------------------------------
      ' This procedure returns the first row that matches the filter
      ' criteria or nothing if no rows at all are returned.
      '-----------------------------------------------------------------
      Try
        Dim strSQL As String
        Dim strColumnValuePairs As New List(Of String)
        strSQL = _
         "SELECT " & _
         "[POSKitID], " & _
         "[ProductCode], " & _
         "[POSKitDescription], " & _
         "[POSKitAltDescription], " & _
         "[POSKitStartDate], " & _
         "[POSKitEndDate], " & _
         "[POSKitDateDependent], " & _
         "[POSKitCost], " & _
         "[POSKitAllowInterchange], " & _
         "[POSKitIsActive], " & _
         "[POSKitCreated], " & _
         "[POSKitModified], " & _
         "[PosKitForeColor], " & _
         "[PosKitBackColor], " & _
         "[PosKitSortOrder] " & _
         "FROM [POSKit]"
        For Each spThisParam As SqlParameter In aspParams
          If Not spThisParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. " & _
             "Parameter: " & spThisParam.ParameterName)
          Else
            ' Trim strips '@' from both ends of the name, and the remaining text is bracketed as
            ' the column name.
            strColumnValuePairs.Add("[" & spThisParam.ParameterName.Trim(New Char() {"@"c}) & _
             "] = " & spThisParam.ParameterName)
          End If
        Next spThisParam
        If strColumnValuePairs.Count > 0 Then
          ' Join here is the Visual Basic Strings.Join, which gives the same text as String.Join.
          strSQL &= " WHERE " & Join(strColumnValuePairs.ToArray(), " AND ")
        End If
        Using cnSource As New SqlConnection(g_strConnectionString)
          cnSource.Open()
          Using cmd As New SqlCommand(strSQL, cnSource)
            cmd.CommandTimeout = 5
            ' A parameter whose Value is DBNull produces an "= NULL" comparison, which matches no
            ' row under the default ANSI_NULLS setting, so NULL columns cannot be matched through
            ' this overload.
            cmd.Parameters.AddRange(aspParams)
            Using da As New SqlDataAdapter(cmd)
              Using dt As New clsDtPOSKit
                da.Fill(dt)
                If dt.Rows.Count > 0 Then
                  drReturn = DirectCast(dt.Rows(0), clsDrPOSKit)
                End If
              End Using
            End Using
          End Using
          cnSource.Close()
        End Using
      Catch ex1 As Threading.ThreadAbortException
        objTrace.Exception(ex1)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPOSKit.GetDataRow: Error retrieving data from table ""POSKit"": " & ex.Message, ex)
      End Try
      Return drReturn
    End Using
  End Function

  Friend Shared Function GetDataRowLike( _
   ByVal ParamArray aspParams() As SqlParameter _
  ) As clsDrPOSKit
    Using objTrace As New modPerformance.TraceObject
      Dim drReturn As clsDrPOSKit = Nothing
      '-----------------------------------------------------------------
      ' This procedure returns the first row that matches the filter
      ' criteria or nothing if no rows at all are returned.
      '-----------------------------------------------------------------
      Try
        Dim strSQL As String
        Dim strColumnValuePairs As New List(Of String)
        strSQL = _
         "SELECT " & _
         "[POSKitID], " & _
         "[ProductCode], " & _
         "[POSKitDescription], " & _
         "[POSKitAltDescription], " & _
         "[POSKitStartDate], " & _
         "[POSKitEndDate], " & _
         "[POSKitDateDependent], " & _
         "[POSKitCost], " & _
         "[POSKitAllowInterchange], " & _
         "[POSKitIsActive], " & _
         "[POSKitCreated], " & _
         "[POSKitModified], " & _
         "[PosKitForeColor], " & _
         "[PosKitBackColor], " & _
         "[PosKitSortOrder] " & _
         "FROM [POSKit]"
        For Each spThisParam As SqlParameter In aspParams
          If Not spThisParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. " & _
             "Parameter: " & spThisParam.ParameterName)
          Else
            ' The choice depends on the runtime type of Value, not on the parameter's SqlDbType,
            ' so a string value produces LIKE whatever the column's type.
            If TypeOf spThisParam.Value Is String Then
              strColumnValuePairs.Add("[" & spThisParam.ParameterName.Trim(New Char() {"@"c}) & _
               "] LIKE " & spThisParam.ParameterName)
            Else
              strColumnValuePairs.Add("[" & spThisParam.ParameterName.Trim(New Char() {"@"c}) & _
               "] = " & spThisParam.ParameterName)
            End If
          End If
        Next spThisParam
        If strColumnValuePairs.Count > 0 Then
          strSQL &= " WHERE " & Join(strColumnValuePairs.ToArray(), " AND ")
        End If
        Using cnSource As New SqlConnection(g_strConnectionString)
          cnSource.Open()
          Using cmd As New SqlCommand(strSQL, cnSource)
            cmd.CommandTimeout = 5
            cmd.Parameters.AddRange(aspParams)
            Using da As New SqlDataAdapter(cmd)
              Using dt As New clsDtPOSKit
                da.Fill(dt)
                If dt.Rows.Count > 0 Then
                  drReturn = DirectCast(dt.Rows(0), clsDrPOSKit)
                End If
              End Using
            End Using
          End Using
          cnSource.Close()
        End Using
      Catch ex1 As Threading.ThreadAbortException
        objTrace.Exception(ex1)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPOSKit.GetDataRow: Error retrieving data from table ""POSKit"": " & ex.Message, ex)
      End Try
      Return drReturn
    End Using
  End Function

  ''' <summary>
  ''' Looks up a row by POSKitID and returns Nothing when none matches; if more than one row shared
  ''' the value, the first one read would be returned.
  ''' </summary>
  Friend Shared Function GetDataRow(ByVal guidPOSKitID As Guid) As clsDrPOSKit
    Using objTrace As New modPerformance.TraceObject
      Dim drReturn As clsDrPOSKit = Nothing
      '-----------------------------------------------------------------
      ' This procedure returns the first row that matches the filter
      ' criteria or nothing if no rows at all are returned.
      '-----------------------------------------------------------------
      Try
        Dim strSQL As String
        strSQL = _
         "SELECT " & _
         "[POSKitID], " & _
         "[ProductCode], " & _
         "[POSKitDescription], " & _
         "[POSKitAltDescription], " & _
         "[POSKitStartDate], " & _
         "[POSKitEndDate], " & _
         "[POSKitDateDependent], " & _
         "[POSKitCost], " & _
         "[POSKitAllowInterchange], " & _
         "[POSKitIsActive], " & _
         "[POSKitCreated], " & _
         "[POSKitModified], " & _
         "[PosKitForeColor], " & _
         "[PosKitBackColor], " & _
         "[PosKitSortOrder] " & _
         "FROM [POSKit] WHERE [POSKitID] = @POSKitID"
        Using cnSource As New SqlConnection(g_strConnectionString)
          cnSource.Open()
          Using cmd As New SqlCommand(strSQL, cnSource)
            cmd.CommandTimeout = 5
            ' AddWithValue infers SqlDbType.UniqueIdentifier from the Guid, the same type the
            ' Update overloads give @POSKitID explicitly.
            cmd.Parameters.AddWithValue("@POSKitID", guidPOSKitID)
            Using da As New SqlDataAdapter(cmd)
              Using dt As New clsDtPOSKit
                da.Fill(dt)
                If dt.Rows.Count > 0 Then
                  drReturn = DirectCast(dt.Rows(0), clsDrPOSKit)
                End If
              End Using
            End Using
          End Using
          cnSource.Close()
        End Using
      Catch ex1 As Threading.ThreadAbortException
        objTrace.Exception(ex1)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPOSKit.GetDataRow: Error retrieving data from table ""POSKit"": " & ex.Message, ex)
      End Try
      Return drReturn
    End Using
  End Function


  ''' <summary>
  ''' Returns every row in a new clsDtPOSKit; an empty POSKit table gives a table with no rows
  ''' rather than Nothing. The table is not disposed here, so disposing it is left to the caller.
  ''' </summary>
  Friend Shared Function GetDataTable() As clsDtPOSKit
    Using objTrace As New modPerformance.TraceObject
      Dim dtReturn As clsDtPOSKit
      Try
        Dim strSQL As String
        strSQL = _
         "SELECT " & _
         "[POSKitID], " & _
         "[ProductCode], " & _
         "[POSKitDescription], " & _
         "[POSKitAltDescription], " & _
         "[POSKitStartDate], " & _
         "[POSKitEndDate], " & _
         "[POSKitDateDependent], " & _
         "[POSKitCost], " & _
         "[POSKitAllowInterchange], " & _
         "[POSKitIsActive], " & _
         "[POSKitCreated], " & _
         "[POSKitModified], " & _
         "[PosKitForeColor], " & _
         "[PosKitBackColor], " & _
         "[PosKitSortOrder] " & _
         "FROM [POSKit]"
        Using cnSource As New SqlConnection(g_strConnectionString)
          cnSource.Open()
          Using cmd As New SqlCommand(strSQL, cnSource)
            cmd.CommandTimeout = 5
            Using da As New SqlDataAdapter(cmd)
              ' Any failure before Fill completes ends in a throw from the catch blocks, so the
              ' Return below is reached only with a filled table.
              dtReturn = New clsDtPOSKit
              da.Fill(dtReturn)
            End Using
          End Using
          cnSource.Close()
        End Using
      Catch ex1 As Threading.ThreadAbortException
        objTrace.Exception(ex1)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPOSKit.GetDataTable: Error retrieving data from table ""POSKit"": " & ex.Message, ex)
      End Try
      Return dtReturn
    End Using
  End Function

  ''' <summary>
  ''' Reads the whole table ordered by the caller's text. That text is spliced into the SQL rather
  ''' than sent as a parameter, because column names in ORDER BY cannot be parameters.
  ''' </summary>
  Friend Shared Function GetDataTableSort(strOrderBy As String) As clsDtPOSKit
    Using objTrace As New modPerformance.TraceObject
      Dim dtReturn As clsDtPOSKit
      Try
        ' Only a comma-separated list of column names, each plain or bracketed, optionally dotted
        ' and followed by ASC or DESC, passes, so "[PosKitSortOrder], POSKitDescription DESC" is
        ' accepted and quotes, semicolons, dashes, parentheses and further words are not. Nothing
        ' or "" also passes but leaves ORDER BY with no column, which the server
        ' rejects.
        If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
          ' This exception is raised inside the Try, so the caller receives it wrapped by the
          ' general handler below, with the rejected text in the inner message.
          Throw New ApplicationException("Invalid sort order: " & strOrderBy)
        End If
        Dim strSQL As String
        ' For example, "POSKitCost DESC" gives "... FROM [POSKit] ORDER BY POSKitCost DESC". A
        ' name that passes the pattern but is not a POSKit column fails at the server and also
        ' comes back wrapped in an ApplicationException.
        strSQL = _
      "SELECT " & _
      "[POSKitID], " & _
      "[ProductCode], " & _
      "[POSKitDescription], " & _
      "[POSKitAltDescription], " & _
      "[POSKitStartDate], " & _
      "[POSKitEndDate], " & _
      "[POSKitDateDependent], " & _
      "[POSKitCost], " & _
      "[POSKitAllowInterchange], " & _
      "[POSKitIsActive], " & _
      "[POSKitCreated], " & _
      "[POSKitModified], " & _
      "[PosKitForeColor], " & _
      "[PosKitBackColor], " & _
      "[PosKitSortOrder] " & _
      "FROM [POSKit] ORDER BY " & strOrderBy
        Using cnSource As New SqlConnection(g_strConnectionString)
          cnSource.Open()
          Using cmd As New SqlCommand(strSQL, cnSource)
            cmd.CommandTimeout = 5
            Using da As New SqlDataAdapter(cmd)
              dtReturn = New clsDtPOSKit
              da.Fill(dtReturn)
            End Using
          End Using
          cnSource.Close()
        End Using
      Catch ex1 As Threading.ThreadAbortException
        objTrace.Exception(ex1)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPOSKit.GetDataTable: Error retrieving data from table ""POSKit"": " & ex.Message, ex)
      End Try
      Return dtReturn
    End Using
  End Function


End Class
