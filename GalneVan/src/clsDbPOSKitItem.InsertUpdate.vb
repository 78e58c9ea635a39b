' Writes rows of the POSKitItem table through parameterized INSERT and UPDATE statements, each
' method building one SqlCommand and running it with ExecuteNonQuery. Inserts take their values
' either as separate nullable arguments or from a clsDrPOSKitItem row, and run on a connection and
' transaction the caller supplies, so the caller opens, commits and closes them. Updates instead
' open their own connection from g_strConnectionString with no transaction, so they commit at once
' and independently of any insert transaction. Every method runs inside a
' modPerformance.TraceObject, hands any exception to it, rethrows ThreadAbortException unchanged
' and wraps other failures in ApplicationException.
Partial Public NotInheritable Class clsDbPOSKitItem

  ''' <summary>
  ''' Column names used to index clsDrPOSKitItem rows; each one equals a column name in the SQL
  ''' below and, with an @ prefix, the matching parameter name, so renaming one means changing all
  ''' three places.
  ''' </summary>
  Public Const FieldNamePOSKitItemID As String = "POSKitItemID"
  Public Const FieldNamePOSKitID As String = "POSKitID"
  Public Const FieldNamePOSKitItemQty As String = "POSKitItemQty"
  Public Const FieldNamePOSKitItemTolerance As String = "POSKitItemTolerance"
  Public Const FieldNamePOSKitItmeAllowInterchange As String = "POSKitItmeAllowInterchange"
  Public Const FieldNamePOSKitItemIsActive As String = "POSKitItemIsActive"
  Public Const FieldNamePOSKitItemCreated As String = "POSKitItemCreated"
  Public Const FieldNamePOSKitItemModified As String = "POSKitItemModified"

  ' Insert method using primary key data to insert
  Friend Shared Sub Insert( _
      ByVal scConnection As SqlClient.SqlConnection, _
      ByVal stTransaction As SqlClient.SqlTransaction, _
      ByVal guidPOSKitItemID As Guid, _
      ByVal guidPOSKitID As Guid?, _
      ByVal strProductCode As String, _
      ByVal intProductCategoryID As Integer?, _
      ByVal intProductTypeID As Integer?, _
      ByVal intProductLocationID As Integer?, _
      ByVal strProductGrade As String, _
      ByVal decPOSKitItemQty As Decimal?, _
      ByVal decPOSKitItemTolerance As Decimal?, _
      ByVal blnPOSKitItmeAllowInterchange As Boolean?, _
      ByVal blnPOSKitItemIsActive As Boolean?, _
      ByVal dtPOSKitItemCreated As DateTime?, _
      ByVal dtPOSKitItemModified As DateTime? _
      )
    ' The trace object spans the whole insert and is disposed when the method exits, whether it
    ' finishes normally or by exception; the catch blocks report the exception to it before
    ' rethrowing.
    Using objPerformanceData As New modPerformance.TraceObject

      Try
        Dim strSQL As String

        ' Create query to insert row
        strSQL = "INSERT INTO [POSKitItem] ([POSKitItemID], [POSKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [POSKitItemQty], [POSKitItemTolerance], [POSKitItmeAllowInterchange], [POSKitItemIsActive], [POSKitItemCreated], [POSKitItemModified]) VALUES (@POSKitItemID, @POSKitID, @ProductCode, @ProductCategoryID, @ProductTypeID, @ProductLocationID, @ProductGrade, @POSKitItemQty, @POSKitItemTolerance, @POSKitItmeAllowInterchange, @POSKitItemIsActive, @POSKitItemCreated, @POSKitItemModified)"

        ' Create command
        Using cmdToExecute As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

          ' Add primary key parameters to command
          cmdToExecute.CommandTimeout = 5
          ' The command times out after 5 seconds. The key is a plain Guid, not nullable, so
          ' unlike every other column it is never sent as NULL, and the caller chooses its value.
          cmdToExecute.Parameters.Add("@POSKitItemID", SqlDbType.UniqueIdentifier).Value = guidPOSKitItemID

          ' Add parameters which will be set from values passed to method for all columns
          If guidPOSKitID Is Nothing Then
            ' A nullable argument that is Nothing has no value; it is sent as DBNull.Value, which
            ' stores SQL NULL. The same mapping repeats for each nullable argument below.
            cmdToExecute.Parameters.Add("@POSKitID", SqlDbType.UniqueIdentifier).Value = DBNull.Value
          Else
            ' Assigning a nullable that has a value boxes the underlying Guid, so the parameter
            ' receives the plain value.
            cmdToExecute.Parameters.Add("@POSKitID", SqlDbType.UniqueIdentifier).Value = guidPOSKitID
          End If

          ' An empty string is not Nothing, so it is stored as an empty NVarChar rather than NULL;
          ' only Nothing becomes NULL.
          If strProductCode Is Nothing Then
            cmdToExecute.Parameters.Add("@ProductCode", SqlDbType.NVarChar).Value = DBNull.Value
          Else
            ' No Size is set, so the parameter length is taken from the length of the string
            ' passed.
            cmdToExecute.Parameters.Add("@ProductCode", SqlDbType.NVarChar).Value = strProductCode
          End If

          If intProductCategoryID Is Nothing Then
            cmdToExecute.Parameters.Add("@ProductCategoryID", SqlDbType.Int).Value = DBNull.Value
          Else
            cmdToExecute.Parameters.Add("@ProductCategoryID", SqlDbType.Int).Value = intProductCategoryID
          End If

          If intProductTypeID Is Nothing Then
            cmdToExecute.Parameters.Add("@ProductTypeID", SqlDbType.Int).Value = DBNull.Value
          Else
            cmdToExecute.Parameters.Add("@ProductTypeID", SqlDbType.Int).Value = intProductTypeID
          End If

          If intProductLocationID Is Nothing Then
            cmdToExecute.Parameters.Add("@ProductLocationID", SqlDbType.Int).Value = DBNull.Value
          Else
            cmdToExecute.Parameters.Add("@ProductLocationID", SqlDbType.Int).Value = intProductLocationID
          End If

          If strProductGrade Is Nothing Then
            cmdToExecute.Parameters.Add("@ProductGrade", SqlDbType.NVarChar).Value = DBNull.Value
          Else
            cmdToExecute.Parameters.Add("@ProductGrade", SqlDbType.NVarChar).Value = strProductGrade
          End If

          ' Example: a quantity of Nothing is stored as NULL, while 0D is stored as 0, so the two
          ' are distinct in the table.
          If decPOSKitItemQty Is Nothing Then
            cmdToExecute.Parameters.Add("@POSKitItemQty", SqlDbType.Decimal).Value = DBNull.Value
          Else
            cmdToExecute.Parameters.Add("@POSKitItemQty", SqlDbType.Decimal).Value = decPOSKitItemQty
          End If

          If decPOSKitItemTolerance Is Nothing Then
            cmdToExecute.Parameters.Add("@POSKitItemTolerance", SqlDbType.Decimal).Value = DBNull.Value
          Else
            cmdToExecute.Parameters.Add("@POSKitItemTolerance", SqlDbType.Decimal).Value = decPOSKitItemTolerance
          End If

          If blnPOSKitItmeAllowInterchange Is Nothing Then
            cmdToExecute.Parameters.Add("@POSKitItmeAllowInterchange", SqlDbType.Bit).Value = DBNull.Value
          Else
            cmdToExecute.Parameters.Add("@POSKitItmeAllowInterchange", SqlDbType.Bit).Value = blnPOSKitItmeAllowInterchange
          End If

          If blnPOSKitItemIsActive Is Nothing Then
            cmdToExecute.Parameters.Add("@POSKitItemIsActive", SqlDbType.Bit).Value = DBNull.Value
          Else
            cmdToExecute.Parameters.Add("@POSKitItemIsActive", SqlDbType.Bit).Value = blnPOSKitItemIsActive
          End If

          ' Created and Modified come only from the arguments; the method stamps no current time
          ' itself, so passing Nothing stores NULL in both.
          If dtPOSKitItemCreated Is Nothing Then
            cmdToExecute.Parameters.Add("@POSKitItemCreated", SqlDbType.DateTime).Value = DBNull.Value
          Else
            cmdToExecute.Parameters.Add("@POSKitItemCreated", SqlDbType.DateTime).Value = dtPOSKitItemCreated
          End If

          If dtPOSKitItemModified Is Nothing Then
            cmdToExecute.Parameters.Add("@POSKitItemModified", SqlDbType.DateTime).Value = DBNull.Value
          Else
            cmdToExecute.Parameters.Add("@POSKitItemModified", SqlDbType.DateTime).Value = dtPOSKitItemModified
          End If

          ' Execute query
          cmdToExecute.ExecuteNonQuery()

        End Using

      Catch Exp As System.Threading.ThreadAbortException
        ' ThreadAbortException is reported and rethrown as is, so it keeps its own type instead of
        ' being wrapped like other failures.
        objPerformanceData.Exception(Exp)
        Throw
      Catch Exp As Exception
        objPerformanceData.Exception(Exp)
        ' Other failures become ApplicationException with the method and table prefixed to the
        ' original text, e.g. a server message M becomes clsDbPOSKitItem.Insert: Error inserting
        ' record to table "POSKitItem": M, with the original exception kept as InnerException.
        Throw New System.ApplicationException("clsDbPOSKitItem.Insert: Error inserting record to table ""POSKitItem"": " & Exp.Message, Exp)
      End Try
    End Using

  End Sub

  ' Overload Insert method which uses the dataset row to get parameter data for insert
  Friend Shared Sub InsertAutoKeys( _
      ByVal scConnection As SqlClient.SqlConnection, _
      ByVal stTransaction As SqlClient.SqlTransaction, _
      ByVal drRow As clsDbPOSKitItem.clsDrPOSKitItem _
      )
    ' Inserts the row's values under a freshly generated key and writes that key back into drRow,
    ' so whatever key the row held before the call is ignored.
    Using objPerformanceData As New modPerformance.TraceObject

      Try
        Dim strSQL As String

        ' Create query to insert row
        strSQL = "INSERT INTO [POSKitItem] ([POSKitItemID], [POSKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [POSKitItemQty], [POSKitItemTolerance], [POSKitItmeAllowInterchange], [POSKitItemIsActive], [POSKitItemCreated], [POSKitItemModified]) VALUES (@POSKitItemID, @POSKitID, @ProductCode, @ProductCategoryID, @ProductTypeID, @ProductLocationID, @ProductGrade, @POSKitItemQty, @POSKitItemTolerance, @POSKitItmeAllowInterchange, @POSKitItemIsActive, @POSKitItemCreated, @POSKitItemModified)"

        ' Generate primary key value
        Dim guidPOSKitItemID As Guid = Guid.NewGuid()

        ' Create command
        Using cmdToExecute As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

          ' Add primary key parameters to command
          cmdToExecute.CommandTimeout = 5
          ' Guid.NewGuid gives a new key on each call, so inserting the same row twice creates two
          ' table rows with different keys. The key is written into drRow only after
          ' ExecuteNonQuery returns, so a failed insert leaves the row's previous key in place.
          cmdToExecute.Parameters.Add("@POSKitItemID", SqlDbType.UniqueIdentifier).Value = guidPOSKitItemID

          ' Add parameters which will be set from values in the table row
          cmdToExecute.Parameters.Add("@POSKitID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePOSKitID)
          ' Row values are passed as read, so a column holding DBNull.Value is sent as NULL
          ' without the Nothing checks used in Insert.
          cmdToExecute.Parameters.Add("@ProductCode", SqlDbType.NVarChar).Value = drRow(FieldNameProductCode)
          cmdToExecute.Parameters.Add("@ProductCategoryID", SqlDbType.Int).Value = drRow(FieldNameProductCategoryID)
          cmdToExecute.Parameters.Add("@ProductTypeID", SqlDbType.Int).Value = drRow(FieldNameProductTypeID)
          cmdToExecute.Parameters.Add("@ProductLocationID", SqlDbType.Int).Value = drRow(FieldNameProductLocationID)
          cmdToExecute.Parameters.Add("@ProductGrade", SqlDbType.NVarChar).Value = drRow(FieldNameProductGrade)
          cmdToExecute.Parameters.Add("@POSKitItemQty", SqlDbType.Decimal).Value = drRow(FieldNamePOSKitItemQty)
          cmdToExecute.Parameters.Add("@POSKitItemTolerance", SqlDbType.Decimal).Value = drRow(FieldNamePOSKitItemTolerance)
          cmdToExecute.Parameters.Add("@POSKitItmeAllowInterchange", SqlDbType.Bit).Value = drRow(FieldNamePOSKitItmeAllowInterchange)
          cmdToExecute.Parameters.Add("@POSKitItemIsActive", SqlDbType.Bit).Value = drRow(FieldNamePOSKitItemIsActive)
          cmdToExecute.Parameters.Add("@POSKitItemCreated", SqlDbType.DateTime).Value = drRow(FieldNamePOSKitItemCreated)
          cmdToExecute.Parameters.Add("@POSKitItemModified", SqlDbType.DateTime).Value = drRow(FieldNamePOSKitItemModified)

          ' Execute query
          cmdToExecute.ExecuteNonQuery()

          ' Update drRow with any auto-increment or default values
          drRow(FieldNamePOSKitItemID) = guidPOSKitItemID

        End Using

      Catch Exp As System.Threading.ThreadAbortException
        ' Same rethrow and wrap pattern as Insert, with the message naming InsertAutoKeys.
        objPerformanceData.Exception(Exp)
        Throw
      Catch Exp As Exception
        objPerformanceData.Exception(Exp)
        Throw New System.ApplicationException("clsDbPOSKitItem.InsertAutoKeys: Error inserting record to table ""POSKitItem"": " & Exp.Message, Exp)
      End Try
    End Using

  End Sub

  ' Overload Insert method which uses the dataset row to get parameter data for insert
  Friend Shared Sub InsertManualKeys( _
    ByVal scConnection As SqlClient.SqlConnection, _
   ByVal stTransaction As SqlClient.SqlTransaction, _
    ByVal drRow As clsDbPOSKitItem.clsDrPOSKitItem _
    )
    ' Inserts exactly the values held in drRow, key included, and changes nothing in the row
    ' itself.
    Using objPerformanceData As New modPerformance.TraceObject

      Try
        Dim strSQL As String

        ' Create query to insert row
        strSQL = "INSERT INTO [POSKitItem] ([POSKitItemID], [POSKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [POSKitItemQty], [POSKitItemTolerance], [POSKitItmeAllowInterchange], [POSKitItemIsActive], [POSKitItemCreated], [POSKitItemModified]) VALUES (@POSKitItemID, @POSKitID, @ProductCode, @ProductCategoryID, @ProductTypeID, @ProductLocationID, @ProductGrade, @POSKitItemQty, @POSKitItemTolerance, @POSKitItmeAllowInterchange, @POSKitItemIsActive, @POSKitItemCreated, @POSKitItemModified)"


        ' Create command
        Using cmdToExecute As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

          ' Add parameters which will be set from values in the table row
          cmdToExecute.CommandTimeout = 5
          ' Unlike InsertAutoKeys, no key is generated; whatever the row holds in its key column,
          ' DBNull.Value included, is sent as the key.
          cmdToExecute.Parameters.Add("@POSKitItemID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePOSKitItemID)
          cmdToExecute.Parameters.Add("@POSKitID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePOSKitID)
          cmdToExecute.Parameters.Add("@ProductCode", SqlDbType.NVarChar).Value = drRow(FieldNameProductCode)
          cmdToExecute.Parameters.Add("@ProductCategoryID", SqlDbType.Int).Value = drRow(FieldNameProductCategoryID)
          cmdToExecute.Parameters.Add("@ProductTypeID", SqlDbType.Int).Value = drRow(FieldNameProductTypeID)
          cmdToExecute.Parameters.Add("@ProductLocationID", SqlDbType.Int).Value = drRow(FieldNameProductLocationID)
          cmdToExecute.Parameters.Add("@ProductGrade", SqlDbType.NVarChar).Value = drRow(FieldNameProductGrade)
          cmdToExecute.Parameters.Add("@POSKitItemQty", SqlDbType.Decimal).Value = drRow(FieldNamePOSKitItemQty)
          cmdToExecute.Parameters.Add("@POSKitItemTolerance", SqlDbType.Decimal).Value = drRow(FieldNamePOSKitItemTolerance)
          cmdToExecute.Parameters.Add("@POSKitItmeAllowInterchange", SqlDbType.Bit).Value = drRow(FieldNamePOSKitItmeAllowInterchange)
          cmdToExecute.Parameters.Add("@POSKitItemIsActive", SqlDbType.Bit).Value = drRow(FieldNamePOSKitItemIsActive)
          cmdToExecute.Parameters.Add("@POSKitItemCreated", SqlDbType.DateTime).Value = drRow(FieldNamePOSKitItemCreated)
          cmdToExecute.Parameters.Add("@POSKitItemModified", SqlDbType.DateTime).Value = drRow(FieldNamePOSKitItemModified)

          ' Execute query
          cmdToExecute.ExecuteNonQuery()

        End Using

      Catch Exp As System.Threading.ThreadAbortException
        objPerformanceData.Exception(Exp)
        Throw
      Catch Exp As Exception
        objPerformanceData.Exception(Exp)
        ' The wrapped message carries the clsDbPOSKitItem.Insert prefix, so failures here read the
        ' same as failures from the argument-based Insert.
        Throw New System.ApplicationException("clsDbPOSKitItem.Insert: Error inserting record to table ""POSKitItem"": " & Exp.Message, Exp)
      End Try
    End Using

  End Sub

  ' Update method using primary key data to update
  Friend Shared Sub Update(ByVal guidPOSKitItemID As Guid, _
                          ByVal guidPOSKitID As Guid?, _
                          ByVal strProductCode As String, _
                          ByVal intProductCategoryID As Integer?, _
                          ByVal intProductTypeID As Integer?, _
                          ByVal intProductLocationID As Integer?, _
                          ByVal strProductGrade As String, _
                          ByVal decPOSKitItemQty As Decimal?, _
                          ByVal decPOSKitItemTolerance As Decimal?, _
                          ByVal blnPOSKitItmeAllowInterchange As Boolean?, _
                          ByVal blnPOSKitItemIsActive As Boolean?, _
                          ByVal dtPOSKitItemCreated As DateTime?, _
                          ByVal dtPOSKitItemModified As DateTime? _
                          )
    ' Overwrites every non-key column of the row whose key equals guidPOSKitItemID. Arguments
    ' passed as Nothing clear their columns to NULL rather than leaving them unchanged, so partial
    ' changes need the ParamArray overload.
    Using objPerformanceData As New modPerformance.TraceObject
      Try

        Dim strSQL As String

        ' Create query to update row
        strSQL = "UPDATE [POSKitItem] SET [POSKitID] = @POSKitID, [ProductCode] = @ProductCode, [ProductCategoryID] = @ProductCategoryID, [ProductTypeID] = @ProductTypeID, [ProductLocationID] = @ProductLocationID, [ProductGrade] = @ProductGrade, [POSKitItemQty] = @POSKitItemQty, [POSKitItemTolerance] = @POSKitItemTolerance, [POSKitItmeAllowInterchange] = @POSKitItmeAllowInterchange, [POSKitItemIsActive] = @POSKitItemIsActive, [POSKitItemCreated] = @POSKitItemCreated, [POSKitItemModified] = @POSKitItemModified WHERE [POSKitItemID] = @POSKitItemID"

        ' Create connection
        Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)

          ' Open connection
          scConnection.Open()

          ' Create command
          Using cmdToExecute As New SqlClient.SqlCommand(strSQL, scConnection)

            ' Add primary key parameters to command
            cmdToExecute.CommandTimeout = 5
            ' The key appears only in the WHERE clause, never in the SET list, so this overload
            ' cannot change a row's key. If no row has this key, ExecuteNonQuery affects zero
            ' rows, the count is discarded and the method returns without error.
            cmdToExecute.Parameters.Add("@POSKitItemID", SqlDbType.UniqueIdentifier).Value = guidPOSKitItemID

            ' Add parameters which will be set from values passed to method for all columns
            If guidPOSKitID Is Nothing Then
              cmdToExecute.Parameters.Add("@POSKitID", SqlDbType.UniqueIdentifier).Value = DBNull.Value
            Else
              cmdToExecute.Parameters.Add("@POSKitID", SqlDbType.UniqueIdentifier).Value = guidPOSKitID
            End If

            If strProductCode Is Nothing Then
              cmdToExecute.Parameters.Add("@ProductCode", SqlDbType.NVarChar).Value = DBNull.Value
            Else
              cmdToExecute.Parameters.Add("@ProductCode", SqlDbType.NVarChar).Value = strProductCode
            End If

            If intProductCategoryID Is Nothing Then
              cmdToExecute.Parameters.Add("@ProductCategoryID", SqlDbType.Int).Value = DBNull.Value
            Else
              cmdToExecute.Parameters.Add("@ProductCategoryID", SqlDbType.Int).Value = intProductCategoryID
            End If

            If intProductTypeID Is Nothing Then
              cmdToExecute.Parameters.Add("@ProductTypeID", SqlDbType.Int).Value = DBNull.Value
            Else
              cmdToExecute.Parameters.Add("@ProductTypeID", SqlDbType.Int).Value = intProductTypeID
            End If

            If intProductLocationID Is Nothing Then
              cmdToExecute.Parameters.Add("@ProductLocationID", SqlDbType.Int).Value = DBNull.Value
            Else
              cmdToExecute.Parameters.Add("@ProductLocationID", SqlDbType.Int).Value = intProductLocationID
            End If

            If strProductGrade Is Nothing Then
              cmdToExecute.Parameters.Add("@ProductGrade", SqlDbType.NVarChar).Value = DBNull.Value
            Else
              cmdToExecute.Parameters.Add("@ProductGrade", SqlDbType.NVarChar).Value = strProductGrade
            End If

            If decPOSKitItemQty Is Nothing Then
              cmdToExecute.Parameters.Add("@POSKitItemQty", SqlDbType.Decimal).Value = DBNull.Value
            Else
              cmdToExecute.Parameters.Add("@POSKitItemQty", SqlDbType.Decimal).Value = decPOSKitItemQty
            End If

            If decPOSKitItemTolerance Is Nothing Then
              cmdToExecute.Parameters.Add("@POSKitItemTolerance", SqlDbType.Decimal).Value = DBNull.Value
            Else
              cmdToExecute.Parameters.Add("@POSKitItemTolerance", SqlDbType.Decimal).Value = decPOSKitItemTolerance
            End If

            If blnPOSKitItmeAllowInterchange Is Nothing Then
              cmdToExecute.Parameters.Add("@POSKitItmeAllowInterchange", SqlDbType.Bit).Value = DBNull.Value
            Else
              cmdToExecute.Parameters.Add("@POSKitItmeAllowInterchange", SqlDbType.Bit).Value = blnPOSKitItmeAllowInterchange
            End If

            If blnPOSKitItemIsActive Is Nothing Then
              cmdToExecute.Parameters.Add("@POSKitItemIsActive", SqlDbType.Bit).Value = DBNull.Value
            Else
              cmdToExecute.Parameters.Add("@POSKitItemIsActive", SqlDbType.Bit).Value = blnPOSKitItemIsActive
            End If

            ' Created is part of the SET list, so passing Nothing here erases the stored creation
            ' time; callers keep it by passing the existing value back.
            If dtPOSKitItemCreated Is Nothing Then
              cmdToExecute.Parameters.Add("@POSKitItemCreated", SqlDbType.DateTime).Value = DBNull.Value
            Else
              cmdToExecute.Parameters.Add("@POSKitItemCreated", SqlDbType.DateTime).Value = dtPOSKitItemCreated
            End If

            If dtPOSKitItemModified Is Nothing Then
              cmdToExecute.Parameters.Add("@POSKitItemModified", SqlDbType.DateTime).Value = DBNull.Value
            Else
              cmdToExecute.Parameters.Add("@POSKitItemModified", SqlDbType.DateTime).Value = dtPOSKitItemModified
            End If

            ' Execute query
            cmdToExecute.ExecuteNonQuery()

          End Using

          ' Close connection
          scConnection.Close()

        End Using

      Catch Exp As System.Threading.ThreadAbortException
        objPerformanceData.Exception(Exp)
        Throw
      Catch Exp As Exception
        objPerformanceData.Exception(Exp)
        ' Any failure, including a failure to open the connection, is wrapped with the Update
        ' prefix; the Using blocks still dispose the command and connection.
        Throw New System.ApplicationException("clsDbPOSKitItem.Update: Error updating record in table ""POSKitItem"": " & Exp.Message, Exp)
      End Try
    End Using

  End Sub

  ' Overload Update method which uses the dataset row to pass in the parameters
  Friend Shared Sub Update(ByVal drRow As clsDbPOSKitItem.clsDrPOSKitItem)
    ' Writes all of drRow's column values to the table row whose key equals the row's own key
    ' column; DBNull values clear their columns.
    Using objPerformanceData As New modPerformance.TraceObject

      Try
        Dim strSQL As String

        ' Create query to update row
        strSQL = "UPDATE [POSKitItem] SET [POSKitID] = @POSKitID, [ProductCode] = @ProductCode, [ProductCategoryID] = @ProductCategoryID, [ProductTypeID] = @ProductTypeID, [ProductLocationID] = @ProductLocationID, [ProductGrade] = @ProductGrade, [POSKitItemQty] = @POSKitItemQty, [POSKitItemTolerance] = @POSKitItemTolerance, [POSKitItmeAllowInterchange] = @POSKitItmeAllowInterchange, [POSKitItemIsActive] = @POSKitItemIsActive, [POSKitItemCreated] = @POSKitItemCreated, [POSKitItemModified] = @POSKitItemModified WHERE [POSKitItemID] = @POSKitItemID"


        ' Create connection
        Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)

          ' Open connection
          scConnection.Open()

          ' Create command
          Using cmdToExecute As New SqlClient.SqlCommand(strSQL, scConnection)

            ' Add parameters which will be set from values in the table row
            cmdToExecute.CommandTimeout = 5
            ' The key read from the row fills only the WHERE clause, so changing the key in drRow
            ' makes the update target a different table row instead of renaming the key.
            cmdToExecute.Parameters.Add("@POSKitItemID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePOSKitItemID)
            cmdToExecute.Parameters.Add("@POSKitID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePOSKitID)
            cmdToExecute.Parameters.Add("@ProductCode", SqlDbType.NVarChar).Value = drRow(FieldNameProductCode)
            cmdToExecute.Parameters.Add("@ProductCategoryID", SqlDbType.Int).Value = drRow(FieldNameProductCategoryID)
            cmdToExecute.Parameters.Add("@ProductTypeID", SqlDbType.Int).Value = drRow(FieldNameProductTypeID)
            cmdToExecute.Parameters.Add("@ProductLocationID", SqlDbType.Int).Value = drRow(FieldNameProductLocationID)
            cmdToExecute.Parameters.Add("@ProductGrade", SqlDbType.NVarChar).Value = drRow(FieldNameProductGrade)
            cmdToExecute.Parameters.Add("@POSKitItemQty", SqlDbType.Decimal).Value = drRow(FieldNamePOSKitItemQty)
            cmdToExecute.Parameters.Add("@POSKitItemTolerance", SqlDbType.Decimal).Value = drRow(FieldNamePOSKitItemTolerance)
            cmdToExecute.Parameters.Add("@POSKitItmeAllowInterchange", SqlDbType.Bit).Value = drRow(FieldNamePOSKitItmeAllowInterchange)
            cmdToExecute.Parameters.Add("@POSKitItemIsActive", SqlDbType.Bit).Value = drRow(FieldNamePOSKitItemIsActive)
            cmdToExecute.Parameters.Add("@POSKitItemCreated", SqlDbType.DateTime).Value = drRow(FieldNamePOSKitItemCreated)
            ' Created is written back as well, so the row must still hold the stored creation time
            ' for it to survive the update.
            cmdToExecute.Parameters.Add("@POSKitItemModified", SqlDbType.DateTime).Value = drRow(FieldNamePOSKitItemModified)
            ' Execute query
            cmdToExecute.ExecuteNonQuery()

          End Using

          ' Close connection
          scConnection.Close()

        End Using

      Catch Exp As System.Threading.ThreadAbortException
        objPerformanceData.Exception(Exp)
        Throw
      Catch Exp As Exception
        objPerformanceData.Exception(Exp)
        Throw New System.ApplicationException("clsDbPOSKitItem.Update: Error updating record in table ""POSKitItem"": " & Exp.Message, Exp)
      End Try
    End Using

  End Sub

  ' Update method using primary key data to update
  ''' <summary>
  ''' Update values in a row by supplying one SqlParameter per column to update. For example, to update the Name column, pass New SqlParameter("@Name", strNewName).
  ''' </summary>
  ''' <param name="guidPOSKitItemID"></param>
  ''' <param name="aspParams">Parameter name and values to update. (For example, pass New SqlParameter("@Name", strNewName) to update the Name column to the value in strNewName.</param>
  ''' <remarks>Allows any column in the table to be updated, by passing an array of SqlParameter objects. Be sure to prefix the parameter name with @; ensure the parameter's data type is set and any string paramaters have a length specified; ensure the parameter name matches the column name.</remarks>
  Friend Shared Sub Update(ByVal guidPOSKitItemID As Guid, ByVal ParamArray aspParams As SqlClient.SqlParameter())
    ' Builds the SET clause from the names of the supplied parameters, so only the columns passed
    ' are changed and all others keep their values.
    Using objPerformanceData As New modPerformance.TraceObject
      Dim strSQL As String
      ' Collects one "[column] = @parameter" fragment per supplied parameter, in argument order.
      Dim aenColumnValues As New Generic.List(Of String)

      ' Example: passing @POSKitItemQty and @POSKitItemIsActive yields UPDATE [POSKitItem] SET
      ' [POSKitItemQty] = @POSKitItemQty, [POSKitItemIsActive] = @POSKitItemIsActive WHERE
      ' [POSKitItemID] = @POSKitItemID. With no parameters the SET list is empty, the statement is
      ' not valid SQL, and the server's error comes back wrapped.
      Try
        ' Construct the list of column name and values
        For Each spParam As SqlClient.SqlParameter In aspParams
          ' Names are checked before any SQL is built. The throw sits inside the Try, so the
          ' caller receives it wrapped in a second ApplicationException whose message ends with
          ' this text.
          If Not spParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          End If
          ' The column name is the parameter name with its leading @ characters removed and put in
          ' brackets, e.g. @POSKitItemTolerance gives [POSKitItemTolerance] =
          ' @POSKitItemTolerance. A name that matches no column is rejected by the server at
          ' execution and arrives wrapped.
          aenColumnValues.Add("[" & spParam.ParameterName.TrimStart(New Char() {CChar("@")}) & "] = " & spParam.ParameterName)
        Next

        ' Create query to update row
        strSQL = "UPDATE [POSKitItem] SET " & String.Join(", ", aenColumnValues.ToArray()) & " WHERE [POSKitItemID] = @POSKitItemID"


        ' Create connection
        Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)

          ' Open connection
          scConnection.Open()

          ' Create command
          Using cmdToExecute As New SqlClient.SqlCommand(strSQL, scConnection)

            ' Add primary key parameters to command
            cmdToExecute.CommandTimeout = 5
            ' @POSKitItemID is added here, so a supplied parameter with that name would add a
            ' second parameter of the same name and also put the key in the SET list.
            cmdToExecute.Parameters.Add("@POSKitItemID", SqlDbType.UniqueIdentifier).Value = guidPOSKitItemID
            ' AddRange attaches the caller's SqlParameter objects themselves, so the values and
            ' types they carry are sent unchanged. ADO.NET lets a parameter belong to only one
            ' collection at a time, so the same objects cannot be added to another command while
            ' this one holds them.
            cmdToExecute.Parameters.AddRange(aspParams)

            ' Execute query
            cmdToExecute.ExecuteNonQuery()
          End Using
          ' Close connection
          scConnection.Close()
        End Using

      Catch Exp As System.Threading.ThreadAbortException
        objPerformanceData.Exception(Exp)
        Throw
      Catch Exp As Exception
        objPerformanceData.Exception(Exp)
        ' Validation errors raised above are wrapped here too, with the same Update prefix as
        ' server errors.
        Throw New System.ApplicationException("clsDbPOSKitItem.Update: Error updating record in table ""POSKitItem"": " & Exp.Message, Exp)
      End Try
    End Using

  End Sub

End Class
