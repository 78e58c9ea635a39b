' Writes one existing row of the PosKitItem table, matched by PosKitItemID, through seven
' overloads of a shared Update method. They differ in where the values come from: separate
' arguments, a clsDrPosKitItem row read through field-name constants, or a caller-built set of
' SqlParameters that chooses which columns to set. They also differ in who owns the connection:
' the first three open and close their own from g_strConnectionString, and the rest run on an open
' connection the caller passes in. One of those also enlists the command in the caller's
' transaction. Every overload reports failures to a TraceObject and rethrows them, wrapping
' everything except thread aborts in an ApplicationException.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosKitItem

#Region "Field Names"

#End Region

#Region "Update"

  ''' <summary>
  ''' Overwrites every non-key column of one PosKitItem row from separate arguments, on a connection
  ''' it opens and disposes itself. The three Nullable integer IDs and the grade can become SQL
  ''' NULL. Every other argument is written exactly as given.
  ''' </summary>
  Friend Shared Sub Update( _
    ByVal guidPosKitItemID As System.Guid, _
    ByVal guidPosKitID As System.Guid, _
    ByVal strProductCode As System.String, _
    ByVal intProductCategoryID As System.Nullable(Of System.Int32), _
    ByVal intProductTypeID As System.Nullable(Of System.Int32), _
    ByVal intProductLocationID As System.Nullable(Of System.Int32), _
    ByVal strProductGrade As System.String, _
    ByVal decPosKitItemQty As System.Decimal, _
    ByVal decPosKitItemTolerance As System.Decimal, _
    ByVal blnPosKitItmeAllowInterchange As System.Boolean, _
    ByVal blnPosKitItemIsActive As System.Boolean, _
    ByVal dtPosKitItemCreated As System.DateTime, _
    ByVal dtPosKitItemModified As System.DateTime _
  )
    ' The trace object lives for the whole call and is disposed when it ends. Both catch blocks
    ' hand their exception to it before rethrowing.
    Using objTrace As New TraceObject
      Try
        ' PosKitItemCreated is in the SET list too, so a caller that wants to keep the original
        ' creation time must pass the stored value back in. Passing a new value would replace it.
        Dim strCommand As String = "UPDATE [PosKitItem] SET " & _
          "[PosKitID] = @PosKitID, " & _
          "[ProductCode] = @ProductCode, " & _
          "[ProductCategoryID] = @ProductCategoryID, " & _
          "[ProductTypeID] = @ProductTypeID, " & _
          "[ProductLocationID] = @ProductLocationID, " & _
          "[ProductGrade] = @ProductGrade, " & _
          "[PosKitItemQty] = @PosKitItemQty, " & _
          "[PosKitItemTolerance] = @PosKitItemTolerance, " & _
          "[PosKitItmeAllowInterchange] = @PosKitItmeAllowInterchange, " & _
          "[PosKitItemIsActive] = @PosKitItemIsActive, " & _
          "[PosKitItemCreated] = @PosKitItemCreated, " & _
          "[PosKitItemModified] = @PosKitItemModified" & _
          " WHERE [PosKitItemID] = @PosKitItemID"

        ' Each call gets its own connection. The Using block disposes it even when the command
        ' throws, so none is left open on failure.
        Using scConnection As New SqlConnection(g_strConnectionString)
          scConnection.Open()

          Using scCommand As New SqlCommand(strCommand, scConnection)
            ' Raises the command timeout from the SqlCommand default of 30 seconds to 60.
            scCommand.CommandTimeout = 60

            scCommand.Parameters.Add("@PosKitItemID", SqlDbType.UniqueIdentifier).Value = guidPosKitItemID
            scCommand.Parameters.Add("@PosKitID", SqlDbType.UniqueIdentifier).Value = guidPosKitID
            ' The product code goes in unchanged. Only the grade below is mapped from Nothing to
            ' DBNull.
            scCommand.Parameters.Add("@ProductCode", SqlDbType.NVarChar).Value = strProductCode

            ' A Nullable with no value becomes DBNull.Value, so the column is set to SQL NULL. For
            ' example, Nothing for the category writes NULL, while 7 writes 7.
            If intProductCategoryID Is Nothing OrElse Not intProductCategoryID.HasValue Then
              scCommand.Parameters.Add("@ProductCategoryID", SqlDbType.Int).Value = DBNull.Value
            Else
              scCommand.Parameters.Add("@ProductCategoryID", SqlDbType.Int).Value = intProductCategoryID
            End If

            If intProductTypeID Is Nothing OrElse Not intProductTypeID.HasValue Then
              scCommand.Parameters.Add("@ProductTypeID", SqlDbType.Int).Value = DBNull.Value
            Else
              scCommand.Parameters.Add("@ProductTypeID", SqlDbType.Int).Value = intProductTypeID
            End If

            If intProductLocationID Is Nothing OrElse Not intProductLocationID.HasValue Then
              scCommand.Parameters.Add("@ProductLocationID", SqlDbType.Int).Value = DBNull.Value
            Else
              scCommand.Parameters.Add("@ProductLocationID", SqlDbType.Int).Value = intProductLocationID
            End If

            ' Only a Nothing reference is turned into SQL NULL here. Any string object, whatever
            ' its contents, is stored as it is.
            If strProductGrade Is Nothing Then
              scCommand.Parameters.Add("@ProductGrade", SqlDbType.NVarChar).Value = DBNull.Value
            Else
              scCommand.Parameters.Add("@ProductGrade", SqlDbType.NVarChar).Value = strProductGrade
            End If

            scCommand.Parameters.Add("@PosKitItemQty", SqlDbType.Decimal).Value = decPosKitItemQty
            scCommand.Parameters.Add("@PosKitItemTolerance", SqlDbType.Decimal).Value = decPosKitItemTolerance
            scCommand.Parameters.Add("@PosKitItmeAllowInterchange", SqlDbType.Bit).Value = blnPosKitItmeAllowInterchange
            scCommand.Parameters.Add("@PosKitItemIsActive", SqlDbType.Bit).Value = blnPosKitItemIsActive
            scCommand.Parameters.Add("@PosKitItemCreated", SqlDbType.DateTime).Value = dtPosKitItemCreated
            scCommand.Parameters.Add("@PosKitItemModified", SqlDbType.DateTime).Value = dtPosKitItemModified

            ' The affected-row count is discarded. If no row has this PosKitItemID, nothing
            ' changes and no exception is raised.
            scCommand.ExecuteNonQuery()
          End Using

          scConnection.Close()
        End Using

      Catch exThreadAbort As Threading.ThreadAbortException
        ' This catch must come before the general one, because an Exception catch would also take
        ' a ThreadAbortException. A bare Throw rethrows the abort itself, unwrapped.
        objTrace.Exception(exThreadAbort)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        ' Wraps the error with the method and table name and keeps the original as InnerException,
        ' so callers see one exception type from every overload.
        Throw New ApplicationException("clsDbPosKitItem.Update: Error updating record in table ""PosKitItem"": " & ex.Message, ex)
      End Try
    End Using
  End Sub

  ''' <summary>
  ''' Writes the same full column set as the argument overload, but takes every value from a
  ''' clsDrPosKitItem row. It opens and disposes its own connection.
  ''' </summary>
  Friend Shared Sub Update( _
    ByVal drRow As clsDbPosKitItem.clsDrPosKitItem _
  )
    Using objTrace As New TraceObject
      Try
        Dim strCommand As String = "UPDATE [PosKitItem] SET " & _
          "[PosKitID] = @PosKitID, " & _
          "[ProductCode] = @ProductCode, " & _
          "[ProductCategoryID] = @ProductCategoryID, " & _
          "[ProductTypeID] = @ProductTypeID, " & _
          "[ProductLocationID] = @ProductLocationID, " & _
          "[ProductGrade] = @ProductGrade, " & _
          "[PosKitItemQty] = @PosKitItemQty, " & _
          "[PosKitItemTolerance] = @PosKitItemTolerance, " & _
          "[PosKitItmeAllowInterchange] = @PosKitItmeAllowInterchange, " & _
          "[PosKitItemIsActive] = @PosKitItemIsActive, " & _
          "[PosKitItemCreated] = @PosKitItemCreated, " & _
          "[PosKitItemModified] = @PosKitItemModified" & _
          " WHERE [PosKitItemID] = @PosKitItemID"

        Using scConnection As New SqlConnection(g_strConnectionString)
          scConnection.Open()

          Using scCommand As New SqlCommand(strCommand, scConnection)
            scCommand.CommandTimeout = 60

            ' Each value is read from the row through a field-name constant and assigned as an
            ' object, with no Nothing-to-DBNull mapping. A DBNull already in the row is sent as
            ' SQL NULL, and any value the parameter type cannot take fails only when
            ' ExecuteNonQuery sends the command.
            scCommand.Parameters.Add("@PosKitItemID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePosKitItemID)
            scCommand.Parameters.Add("@PosKitID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePosKitID)
            scCommand.Parameters.Add("@ProductCode", SqlDbType.NVarChar).Value = drRow(FieldNameProductCode)
            scCommand.Parameters.Add("@ProductCategoryID", SqlDbType.Int).Value = drRow(FieldNameProductCategoryID)
            scCommand.Parameters.Add("@ProductTypeID", SqlDbType.Int).Value = drRow(FieldNameProductTypeID)
            scCommand.Parameters.Add("@ProductLocationID", SqlDbType.Int).Value = drRow(FieldNameProductLocationID)
            scCommand.Parameters.Add("@ProductGrade", SqlDbType.NVarChar).Value = drRow(FieldNameProductGrade)
            scCommand.Parameters.Add("@PosKitItemQty", SqlDbType.Decimal).Value = drRow(FieldNamePosKitItemQty)
            scCommand.Parameters.Add("@PosKitItemTolerance", SqlDbType.Decimal).Value = drRow(FieldNamePosKitItemTolerance)
            scCommand.Parameters.Add("@PosKitItmeAllowInterchange", SqlDbType.Bit).Value = drRow(FieldNamePosKitItmeAllowInterchange)
            scCommand.Parameters.Add("@PosKitItemIsActive", SqlDbType.Bit).Value = drRow(FieldNamePosKitItemIsActive)
            scCommand.Parameters.Add("@PosKitItemCreated", SqlDbType.DateTime).Value = drRow(FieldNamePosKitItemCreated)
            scCommand.Parameters.Add("@PosKitItemModified", SqlDbType.DateTime).Value = drRow(FieldNamePosKitItemModified)

            ' As with the other overloads, the affected-row count is ignored, so a row with no
            ' matching key is silently left alone.
            scCommand.ExecuteNonQuery()
          End Using

          scConnection.Close()
        End Using

      Catch exThreadAbort As Threading.ThreadAbortException
        objTrace.Exception(exThreadAbort)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosKitItem.Update: Error updating record in table ""PosKitItem"": " & ex.Message, ex)
      End Try
    End Using
  End Sub

  ''' <summary>
  ''' Updates only the columns the caller names, on its own connection. Each SqlParameter's name,
  ''' without the '@', must equal a PosKitItem column name, because the SET clause is built from
  ''' those names.
  ''' </summary>
  Friend Shared Sub Update( _
    ByVal guidPosKitItemID As System.Guid, _
    ParamArray aspParams As System.Data.SqlClient.SqlParameter() _
  )
    Using objTrace As New TraceObject
      Dim strCommand As String
      ' Collects one "[Column] = @Column" fragment per parameter, in the order the parameters were
      ' passed.
      Dim lstParams As New List(Of String)

      Try
        ' The names are checked and the SQL is built before any connection is opened, so a bad
        ' name fails without touching the database.
        For Each objParam As SqlParameter In aspParams
          ' The check happens inside the Try, so the general catch wraps it again. The caller then
          ' sees "clsDbPosKitItem.Update: Error updating record in table "PosKitItem": Parameter
          ' name missing leading '@'. ..." with the check's exception as InnerException.
          If Not objParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & objParam.ParameterName)
          lstParams.Add("[" & objParam.ParameterName.TrimStart("@"c) & "] = " & objParam.ParameterName)
        Next

        ' For example, with the parameters @ProductGrade and @PosKitItemIsActive this builds
        ' "UPDATE [PosKitItem] SET [ProductGrade] = @ProductGrade, [PosKitItemIsActive] =
        ' @PosKitItemIsActive WHERE [PosKitItemID] = @PosKitItemID".
        strCommand = "UPDATE [PosKitItem] SET " & String.Join(", ", lstParams.ToArray) & _
          " WHERE [PosKitItemID] = @PosKitItemID"

        Using scConnection As New SqlConnection(g_strConnectionString)
          scConnection.Open()

          Using scCommand As New SqlCommand(strCommand, scConnection)
            scCommand.CommandTimeout = 60
            ' The key parameter is added here, not taken from aspParams, so callers pass only the
            ' columns being changed.
            scCommand.Parameters.Add("@PosKitItemID", SqlDbType.UniqueIdentifier).Value = guidPosKitItemID
            ' AddRange moves the caller's parameter objects into this command's collection.
            ' SqlClient rejects a SqlParameter that already belongs to another command's
            ' collection, so each call needs fresh parameter objects.
            scCommand.Parameters.AddRange(aspParams)
            scCommand.ExecuteNonQuery()
          End Using

          scConnection.Close()
        End Using

      Catch exThreadAbort As Threading.ThreadAbortException
        objTrace.Exception(exThreadAbort)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosKitItem.Update: Error updating record in table ""PosKitItem"": " & ex.Message, ex)
      End Try
    End Using
  End Sub

  ''' <summary>
  ''' The same full-argument update as the first overload, but on a connection the caller supplies.
  ''' That connection must already be open. It is neither opened nor closed here, so it stays usable
  ''' for further work once the call returns.
  ''' </summary>
  Friend Shared Sub Update( _
    ByVal scConnection As SqlConnection, _
    ByVal guidPosKitItemID As System.Guid, _
    ByVal guidPosKitID As System.Guid, _
    ByVal strProductCode As System.String, _
    ByVal intProductCategoryID As System.Nullable(Of System.Int32), _
    ByVal intProductTypeID As System.Nullable(Of System.Int32), _
    ByVal intProductLocationID As System.Nullable(Of System.Int32), _
    ByVal strProductGrade As System.String, _
    ByVal decPosKitItemQty As System.Decimal, _
    ByVal decPosKitItemTolerance As System.Decimal, _
    ByVal blnPosKitItmeAllowInterchange As System.Boolean, _
    ByVal blnPosKitItemIsActive As System.Boolean, _
    ByVal dtPosKitItemCreated As System.DateTime, _
    ByVal dtPosKitItemModified As System.DateTime _
  )
    Using objTrace As New TraceObject
      Try
        Dim strCommand As String = "UPDATE [PosKitItem] SET " & _
          "[PosKitID] = @PosKitID, " & _
          "[ProductCode] = @ProductCode, " & _
          "[ProductCategoryID] = @ProductCategoryID, " & _
          "[ProductTypeID] = @ProductTypeID, " & _
          "[ProductLocationID] = @ProductLocationID, " & _
          "[ProductGrade] = @ProductGrade, " & _
          "[PosKitItemQty] = @PosKitItemQty, " & _
          "[PosKitItemTolerance] = @PosKitItemTolerance, " & _
          "[PosKitItmeAllowInterchange] = @PosKitItmeAllowInterchange, " & _
          "[PosKitItemIsActive] = @PosKitItemIsActive, " & _
          "[PosKitItemCreated] = @PosKitItemCreated, " & _
          "[PosKitItemModified] = @PosKitItemModified" & _
          " WHERE [PosKitItemID] = @PosKitItemID"

        ' Only the command is disposed here. The connection belongs to the caller and stays open
        ' whether this succeeds or throws.
        Using scCommand As New SqlCommand(strCommand, scConnection)
          scCommand.CommandTimeout = 60

          scCommand.Parameters.Add("@PosKitItemID", SqlDbType.UniqueIdentifier).Value = guidPosKitItemID
          scCommand.Parameters.Add("@PosKitID", SqlDbType.UniqueIdentifier).Value = guidPosKitID
          scCommand.Parameters.Add("@ProductCode", SqlDbType.NVarChar).Value = strProductCode

          ' The same rule as the first overload applies: a Nullable with no value is written as
          ' SQL NULL, and a set value is written as the integer.
          If intProductCategoryID Is Nothing OrElse Not intProductCategoryID.HasValue Then
            scCommand.Parameters.Add("@ProductCategoryID", SqlDbType.Int).Value = DBNull.Value
          Else
            scCommand.Parameters.Add("@ProductCategoryID", SqlDbType.Int).Value = intProductCategoryID
          End If

          If intProductTypeID Is Nothing OrElse Not intProductTypeID.HasValue Then
            scCommand.Parameters.Add("@ProductTypeID", SqlDbType.Int).Value = DBNull.Value
          Else
            scCommand.Parameters.Add("@ProductTypeID", SqlDbType.Int).Value = intProductTypeID
          End If

          If intProductLocationID Is Nothing OrElse Not intProductLocationID.HasValue Then
            scCommand.Parameters.Add("@ProductLocationID", SqlDbType.Int).Value = DBNull.Value
          Else
            scCommand.Parameters.Add("@ProductLocationID", SqlDbType.Int).Value = intProductLocationID
          End If

          If strProductGrade Is Nothing Then
            scCommand.Parameters.Add("@ProductGrade", SqlDbType.NVarChar).Value = DBNull.Value
          Else
            scCommand.Parameters.Add("@ProductGrade", SqlDbType.NVarChar).Value = strProductGrade
          End If

          scCommand.Parameters.Add("@PosKitItemQty", SqlDbType.Decimal).Value = decPosKitItemQty
          scCommand.Parameters.Add("@PosKitItemTolerance", SqlDbType.Decimal).Value = decPosKitItemTolerance
          scCommand.Parameters.Add("@PosKitItmeAllowInterchange", SqlDbType.Bit).Value = blnPosKitItmeAllowInterchange
          scCommand.Parameters.Add("@PosKitItemIsActive", SqlDbType.Bit).Value = blnPosKitItemIsActive
          scCommand.Parameters.Add("@PosKitItemCreated", SqlDbType.DateTime).Value = dtPosKitItemCreated
          scCommand.Parameters.Add("@PosKitItemModified", SqlDbType.DateTime).Value = dtPosKitItemModified

          ' The row count is dropped here as well. Callers that must know whether the row existed
          ' need to check that themselves.
          scCommand.ExecuteNonQuery()
        End Using

      Catch exThreadAbort As Threading.ThreadAbortException
        objTrace.Exception(exThreadAbort)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosKitItem.Update: Error updating record in table ""PosKitItem"": " & ex.Message, ex)
      End Try
    End Using
  End Sub

  ''' <summary>
  ''' The row-based update, run on the caller's open connection. It uses the same field-name
  ''' constants as the self-connecting row overload and leaves the connection open afterwards.
  ''' </summary>
  Friend Shared Sub Update( _
    ByVal scConnection As SqlConnection, _
    ByVal drRow As clsDbPosKitItem.clsDrPosKitItem _
  )
    Using objTrace As New TraceObject
      Try
        Dim strCommand As String = "UPDATE [PosKitItem] SET " & _
          "[PosKitID] = @PosKitID, " & _
          "[ProductCode] = @ProductCode, " & _
          "[ProductCategoryID] = @ProductCategoryID, " & _
          "[ProductTypeID] = @ProductTypeID, " & _
          "[ProductLocationID] = @ProductLocationID, " & _
          "[ProductGrade] = @ProductGrade, " & _
          "[PosKitItemQty] = @PosKitItemQty, " & _
          "[PosKitItemTolerance] = @PosKitItemTolerance, " & _
          "[PosKitItmeAllowInterchange] = @PosKitItmeAllowInterchange, " & _
          "[PosKitItemIsActive] = @PosKitItemIsActive, " & _
          "[PosKitItemCreated] = @PosKitItemCreated, " & _
          "[PosKitItemModified] = @PosKitItemModified" & _
          " WHERE [PosKitItemID] = @PosKitItemID"

        Using scCommand As New SqlCommand(strCommand, scConnection)
          scCommand.CommandTimeout = 60

          ' Values pass straight from the row into the parameters, so DBNull entries in the row
          ' become SQL NULL without any mapping code.
          scCommand.Parameters.Add("@PosKitItemID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePosKitItemID)
          scCommand.Parameters.Add("@PosKitID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePosKitID)
          scCommand.Parameters.Add("@ProductCode", SqlDbType.NVarChar).Value = drRow(FieldNameProductCode)
          scCommand.Parameters.Add("@ProductCategoryID", SqlDbType.Int).Value = drRow(FieldNameProductCategoryID)
          scCommand.Parameters.Add("@ProductTypeID", SqlDbType.Int).Value = drRow(FieldNameProductTypeID)
          scCommand.Parameters.Add("@ProductLocationID", SqlDbType.Int).Value = drRow(FieldNameProductLocationID)
          scCommand.Parameters.Add("@ProductGrade", SqlDbType.NVarChar).Value = drRow(FieldNameProductGrade)
          scCommand.Parameters.Add("@PosKitItemQty", SqlDbType.Decimal).Value = drRow(FieldNamePosKitItemQty)
          scCommand.Parameters.Add("@PosKitItemTolerance", SqlDbType.Decimal).Value = drRow(FieldNamePosKitItemTolerance)
          scCommand.Parameters.Add("@PosKitItmeAllowInterchange", SqlDbType.Bit).Value = drRow(FieldNamePosKitItmeAllowInterchange)
          scCommand.Parameters.Add("@PosKitItemIsActive", SqlDbType.Bit).Value = drRow(FieldNamePosKitItemIsActive)
          scCommand.Parameters.Add("@PosKitItemCreated", SqlDbType.DateTime).Value = drRow(FieldNamePosKitItemCreated)
          scCommand.Parameters.Add("@PosKitItemModified", SqlDbType.DateTime).Value = drRow(FieldNamePosKitItemModified)

          scCommand.ExecuteNonQuery()
        End Using

      Catch exThreadAbort As Threading.ThreadAbortException
        objTrace.Exception(exThreadAbort)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosKitItem.Update: Error updating record in table ""PosKitItem"": " & ex.Message, ex)
      End Try
    End Using
  End Sub

  ''' <summary>
  ''' The column-subset update, run on the caller's open connection. The name check, the SET clause
  ''' it builds and the parameter ownership rules are the same as in the self-connecting
  ''' column-subset overload.
  ''' </summary>
  Friend Shared Sub Update( _
    ByVal scConnection As SqlConnection, _
    ByVal guidPosKitItemID As System.Guid, _
    ParamArray aspParams As System.Data.SqlClient.SqlParameter() _
  )
    Using objTrace As New TraceObject
      Dim strCommand As String
      Dim lstParams As New List(Of String)

      Try
        ' As in the other column-subset overload, a name without a leading '@' stops the call
        ' before the command is created, and the resulting error is wrapped with the method and
        ' table name.
        For Each objParam As SqlParameter In aspParams
          If Not objParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & objParam.ParameterName)
          lstParams.Add("[" & objParam.ParameterName.TrimStart("@"c) & "] = " & objParam.ParameterName)
        Next

        strCommand = "UPDATE [PosKitItem] SET " & String.Join(", ", lstParams.ToArray) & _
          " WHERE [PosKitItemID] = @PosKitItemID"

        Using scCommand As New SqlCommand(strCommand, scConnection)
          scCommand.CommandTimeout = 60
          scCommand.Parameters.Add("@PosKitItemID", SqlDbType.UniqueIdentifier).Value = guidPosKitItemID
          ' These parameter objects join this command's collection and cannot be reused in another
          ' command while they are attached here.
          scCommand.Parameters.AddRange(aspParams)
          scCommand.ExecuteNonQuery()
        End Using

      Catch exThreadAbort As Threading.ThreadAbortException
        objTrace.Exception(exThreadAbort)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosKitItem.Update: Error updating record in table ""PosKitItem"": " & ex.Message, ex)
      End Try
    End Using
  End Sub

  ''' <summary>
  ''' The full-argument update, run inside a transaction the caller has begun on scConnection.
  ''' Committing or rolling back is left to the caller, so this write becomes permanent only when
  ''' the caller commits.
  ''' </summary>
  Friend Shared Sub Update( _
    ByVal scConnection As SqlConnection, _
    ByVal stTransaction As SqlTransaction, _
    ByVal guidPosKitItemID As System.Guid, _
    ByVal guidPosKitID As System.Guid, _
    ByVal strProductCode As System.String, _
    ByVal intProductCategoryID As System.Nullable(Of System.Int32), _
    ByVal intProductTypeID As System.Nullable(Of System.Int32), _
    ByVal intProductLocationID As System.Nullable(Of System.Int32), _
    ByVal strProductGrade As System.String, _
    ByVal decPosKitItemQty As System.Decimal, _
    ByVal decPosKitItemTolerance As System.Decimal, _
    ByVal blnPosKitItmeAllowInterchange As System.Boolean, _
    ByVal blnPosKitItemIsActive As System.Boolean, _
    ByVal dtPosKitItemCreated As System.DateTime, _
    ByVal dtPosKitItemModified As System.DateTime _
  )
    Using objTrace As New TraceObject
      Try
        Dim strCommand As String = "UPDATE [PosKitItem] SET " & _
          "[PosKitID] = @PosKitID, " & _
          "[ProductCode] = @ProductCode, " & _
          "[ProductCategoryID] = @ProductCategoryID, " & _
          "[ProductTypeID] = @ProductTypeID, " & _
          "[ProductLocationID] = @ProductLocationID, " & _
          "[ProductGrade] = @ProductGrade, " & _
          "[PosKitItemQty] = @PosKitItemQty, " & _
          "[PosKitItemTolerance] = @PosKitItemTolerance, " & _
          "[PosKitItmeAllowInterchange] = @PosKitItmeAllowInterchange, " & _
          "[PosKitItemIsActive] = @PosKitItemIsActive, " & _
          "[PosKitItemCreated] = @PosKitItemCreated, " & _
          "[PosKitItemModified] = @PosKitItemModified" & _
          " WHERE [PosKitItemID] = @PosKitItemID"

        ' SqlClient requires every command on a connection with a pending local transaction to be
        ' given that transaction. Passing stTransaction here meets that requirement and puts the
        ' UPDATE inside it.
        Using scCommand As New SqlCommand(strCommand, scConnection, stTransaction)
          scCommand.CommandTimeout = 60

          scCommand.Parameters.Add("@PosKitItemID", SqlDbType.UniqueIdentifier).Value = guidPosKitItemID
          scCommand.Parameters.Add("@PosKitID", SqlDbType.UniqueIdentifier).Value = guidPosKitID
          scCommand.Parameters.Add("@ProductCode", SqlDbType.NVarChar).Value = strProductCode

          ' A Nullable with no value is again written as SQL NULL, so a caller clears a column by
          ' passing Nothing for it.
          If intProductCategoryID Is Nothing OrElse Not intProductCategoryID.HasValue Then
            scCommand.Parameters.Add("@ProductCategoryID", SqlDbType.Int).Value = DBNull.Value
          Else
            scCommand.Parameters.Add("@ProductCategoryID", SqlDbType.Int).Value = intProductCategoryID
          End If

          If intProductTypeID Is Nothing OrElse Not intProductTypeID.HasValue Then
            scCommand.Parameters.Add("@ProductTypeID", SqlDbType.Int).Value = DBNull.Value
          Else
            scCommand.Parameters.Add("@ProductTypeID", SqlDbType.Int).Value = intProductTypeID
          End If

          If intProductLocationID Is Nothing OrElse Not intProductLocationID.HasValue Then
            scCommand.Parameters.Add("@ProductLocationID", SqlDbType.Int).Value = DBNull.Value
          Else
            scCommand.Parameters.Add("@ProductLocationID", SqlDbType.Int).Value = intProductLocationID
          End If

          If strProductGrade Is Nothing Then
            scCommand.Parameters.Add("@ProductGrade", SqlDbType.NVarChar).Value = DBNull.Value
          Else
            scCommand.Parameters.Add("@ProductGrade", SqlDbType.NVarChar).Value = strProductGrade
          End If

          scCommand.Parameters.Add("@PosKitItemQty", SqlDbType.Decimal).Value = decPosKitItemQty
          scCommand.Parameters.Add("@PosKitItemTolerance", SqlDbType.Decimal).Value = decPosKitItemTolerance
          scCommand.Parameters.Add("@PosKitItmeAllowInterchange", SqlDbType.Bit).Value = blnPosKitItmeAllowInterchange
          scCommand.Parameters.Add("@PosKitItemIsActive", SqlDbType.Bit).Value = blnPosKitItemIsActive
          scCommand.Parameters.Add("@PosKitItemCreated", SqlDbType.DateTime).Value = dtPosKitItemCreated
          scCommand.Parameters.Add("@PosKitItemModified", SqlDbType.DateTime).Value = dtPosKitItemModified

          ' If no row matches, the transaction still goes on without error. Nothing here reports
          ' whether a row changed.
          scCommand.ExecuteNonQuery()
        End Using

      Catch exThreadAbort As Threading.ThreadAbortException
        objTrace.Exception(exThreadAbort)
        Throw
      Catch ex As Exception
        ' Even inside a transaction, failures are only traced and rethrown, wrapped in an
        ' ApplicationException. No rollback happens here; the caller's transaction is left for the
        ' caller to end.
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosKitItem.Update: Error updating record in table ""PosKitItem"": " & ex.Message, ex)
      End Try
    End Using
  End Sub

#End Region
End Class
