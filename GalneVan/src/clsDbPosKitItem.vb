' Writes one row to the PosKitItem table through six Shared overloads that differ on two points:
' where the connection comes from and where the values come from. Connections are opened here from
' g_strConnectionString, taken already open from the caller, or taken from the caller together
' with a SqlTransaction. Values arrive either as typed arguments or as a clsDrPosKitItem row that
' is read through the FieldName constants. Every overload builds the same INSERT text, binds
' thirteen named parameters and runs ExecuteNonQuery once. Failures are logged through TraceObject
' and rethrown; a ThreadAbortException is rethrown unchanged, and anything else is wrapped in
' ApplicationException.
Imports System.Data
Imports System.Data.SqlClient
Partial Public NotInheritable Class clsDbPosKitItem
    ''' <summary>
    ''' Each column is described by a name constant and a SqlDbType constant. InsertManualKeys reads
    ''' drRow with the name constants, while the Insert methods hard-code their SqlDbType values. A
    ''' column rename or type change therefore has to be made in the constants, the SQL text and
    ''' every Parameters.Add call together.
    ''' </summary>
    Public Const FieldNamePosKitItemID As String = "PosKitItemID"
    Public Const FieldTypePosKitItemID As SqlDbType = SqlDbType.UniqueIdentifier
    Public Const FieldNamePosKitID As String = "PosKitID"
    Public Const FieldTypePosKitID As SqlDbType = SqlDbType.UniqueIdentifier
    Public Const FieldNameProductCode As String = "ProductCode"
    Public Const FieldTypeProductCode As SqlDbType = SqlDbType.NVarChar
    Public Const FieldNameProductCategoryID As String = "ProductCategoryID"
    Public Const FieldTypeProductCategoryID As SqlDbType = SqlDbType.Int
    Public Const FieldNameProductTypeID As String = "ProductTypeID"
    Public Const FieldTypeProductTypeID As SqlDbType = SqlDbType.Int
    Public Const FieldNameProductLocationID As String = "ProductLocationID"
    Public Const FieldTypeProductLocationID As SqlDbType = SqlDbType.Int
    Public Const FieldNameProductGrade As String = "ProductGrade"
    Public Const FieldTypeProductGrade As SqlDbType = SqlDbType.NVarChar
    Public Const FieldNamePosKitItemQty As String = "PosKitItemQty"
    Public Const FieldTypePosKitItemQty As SqlDbType = SqlDbType.Decimal
    Public Const FieldNamePosKitItemTolerance As String = "PosKitItemTolerance"
    Public Const FieldTypePosKitItemTolerance As SqlDbType = SqlDbType.Decimal
    ''' <summary>
    ''' This spelling matches the column name, the @ parameter name and the SQL text in every
    ''' statement below. Changing it here alone would make InsertManualKeys look up a column the row
    ''' does not have.
    ''' </summary>
    Public Const FieldNamePosKitItmeAllowInterchange As String = "PosKitItmeAllowInterchange"
    Public Const FieldTypePosKitItmeAllowInterchange As SqlDbType = SqlDbType.Bit
    Public Const FieldNamePosKitItemIsActive As String = "PosKitItemIsActive"
    Public Const FieldTypePosKitItemIsActive As SqlDbType = SqlDbType.Bit
    ''' <summary>
    ''' Both date columns are sent as SqlDbType.DateTime. A Date outside SQL Server's datetime
    ''' range, such as Date.MinValue, makes ExecuteNonQuery fail, and the caller then sees the
    ''' wrapped ApplicationException.
    ''' </summary>
    Public Const FieldNamePosKitItemCreated As String = "PosKitItemCreated"
    Public Const FieldTypePosKitItemCreated As SqlDbType = SqlDbType.DateTime
    Public Const FieldNamePosKitItemModified As String = "PosKitItemModified"
    Public Const FieldTypePosKitItemModified As SqlDbType = SqlDbType.DateTime

    ''' <summary>
    ''' Opens its own connection and runs the insert outside any transaction, so the row is
    ''' committed as soon as ExecuteNonQuery returns. The three nullable Integer arguments and
    ''' strProductGrade are the only values that can become SQL NULL. The key is supplied by the
    ''' caller, so the caller must produce a new Guid for each row.
    ''' </summary>
    Friend Shared Sub Insert(
        ByVal guidPosKitItemID As Guid,
        ByVal guidPosKitID As Guid,
        ByVal strProductCode As String,
        ByVal intProductCategoryID As Integer?,
        ByVal intProductTypeID As Integer?,
        ByVal intProductLocationID As Integer?,
        ByVal strProductGrade As String,
        ByVal decPosKitItemQty As Decimal,
        ByVal decPosKitItemTolerance As Decimal,
        ByVal blnPosKitItmeAllowInterchange As Boolean,
        ByVal blnPosKitItemIsActive As Boolean,
        ByVal dtPosKitItemCreated As Date,
        ByVal dtPosKitItemModified As Date)

        ' The Try sits inside the Using, so clsTrace is still alive when the Catch blocks log to
        ' it. It is disposed only after the exception has been rethrown.
        Using clsTrace As New TraceObject
            Try

                ' The column list and the VALUES list must stay in the same order. SqlClient
                ' matches parameters by their @ name, so the order of the Parameters.Add calls
                ' below does not matter, but each name must match a placeholder exactly.
                Const strSQLStatement As String = "INSERT INTO [PosKitItem] ([PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified]) VALUES (@PosKitItemID, @PosKitID, @ProductCode, @ProductCategoryID, @ProductTypeID, @ProductLocationID, @ProductGrade, @PosKitItemQty, @PosKitItemTolerance, @PosKitItmeAllowInterchange, @PosKitItemIsActive, @PosKitItemCreated, @PosKitItemModified)"
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQLStatement, scConnection)
                        ' Raises the wait from the SqlCommand default of 30 seconds to 60. When it
                        ' expires, ExecuteNonQuery throws and the error goes through the generic
                        ' Catch.
                        scCommand.CommandTimeout = 60

                        scCommand.Parameters.Add("@PosKitItemID", SqlDbType.UniqueIdentifier).Value = guidPosKitItemID
                        scCommand.Parameters.Add("@PosKitID", SqlDbType.UniqueIdentifier).Value = guidPosKitID
                        ' ProductCode gets no Nothing check. If Nothing is passed, the parameter
                        ' value stays null, SqlClient reports the parameter as not supplied, and
                        ' the insert fails. Callers must always pass a string here. NVarChar with
                        ' no size takes its length from the value.
                        scCommand.Parameters.Add("@ProductCode", SqlDbType.NVarChar).Value = strProductCode
                        ' A null .NET value would leave the parameter unsent rather than sending
                        ' SQL NULL, so Nothing is replaced by DBNull.Value. For example,
                        ' intProductCategoryID = Nothing stores NULL, while intProductCategoryID =
                        ' 5 stores 5.
                        If intProductCategoryID Is Nothing Then
                            scCommand.Parameters.Add("@ProductCategoryID", SqlDbType.Int).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@ProductCategoryID", SqlDbType.Int).Value = intProductCategoryID
                        End If
                        If intProductTypeID Is Nothing Then
                            scCommand.Parameters.Add("@ProductTypeID", SqlDbType.Int).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@ProductTypeID", SqlDbType.Int).Value = intProductTypeID
                        End If
                        If intProductLocationID Is Nothing Then
                            scCommand.Parameters.Add("@ProductLocationID", SqlDbType.Int).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@ProductLocationID", SqlDbType.Int).Value = intProductLocationID
                        End If
                        ' Only Nothing becomes NULL. Any other string, including a zero-length
                        ' one, is stored as given.
                        If strProductGrade Is Nothing Then
                            scCommand.Parameters.Add("@ProductGrade", SqlDbType.NVarChar).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@ProductGrade", SqlDbType.NVarChar).Value = strProductGrade
                        End If
                        ' No Precision or Scale is set, so SqlClient infers them from each value.
                        ' The column definition decides how the stored value is rounded.
                        scCommand.Parameters.Add("@PosKitItemQty", SqlDbType.Decimal).Value = decPosKitItemQty
                        scCommand.Parameters.Add("@PosKitItemTolerance", SqlDbType.Decimal).Value = decPosKitItemTolerance
                        ' Boolean maps to Bit as True = 1 and False = 0.
                        scCommand.Parameters.Add("@PosKitItmeAllowInterchange", SqlDbType.Bit).Value = blnPosKitItmeAllowInterchange
                        scCommand.Parameters.Add("@PosKitItemIsActive", SqlDbType.Bit).Value = blnPosKitItemIsActive
                        scCommand.Parameters.Add("@PosKitItemCreated", SqlDbType.DateTime).Value = dtPosKitItemCreated
                        scCommand.Parameters.Add("@PosKitItemModified", SqlDbType.DateTime).Value = dtPosKitItemModified

                        ' The affected-row count is ignored. A duplicate PosKitItemID, or any
                        ' other constraint the table enforces, raises a SqlException, which is
                        ' handled below.
                        scCommand.ExecuteNonQuery()

                    End Using
                    ' Close returns the connection to the pool on the normal path. If an exception
                    ' skips this line, the enclosing Using still disposes the connection.
                    scConnection.Close()
                End Using
            Catch Exp As System.Threading.ThreadAbortException
                clsTrace.Exception(Exp)
                Throw
            Catch Exp As Exception
                clsTrace.Exception(Exp)
                Throw New System.ApplicationException("clsDbPosKitItem.Insert: Error inserting record to table ""PosKitItem"": " & Exp.Message, Exp)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Same insert as the typed overload above, but each value is read from drRow by its
    ''' column-name constant. There is no Nothing-to-DBNull mapping here, so every value is bound
    ''' exactly as the row's indexer returns it. Columns meant to be NULL must already hold DBNull
    ''' in the row.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(ByVal drRow As clsDrPosKitItem)
        Using clsTrace As New TraceObject
            Try

                Const strSQLStatement As String = "INSERT INTO [PosKitItem] ([PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified]) VALUES (@PosKitItemID, @PosKitID, @ProductCode, @ProductCategoryID, @ProductTypeID, @ProductLocationID, @ProductGrade, @PosKitItemQty, @PosKitItemTolerance, @PosKitItmeAllowInterchange, @PosKitItemIsActive, @PosKitItemCreated, @PosKitItemModified)"
                Using scConnection As New SqlConnection(g_strConnectionString)
                    ' Opened per call and closed before returning, so this overload cannot share
                    ' work with other inserts in one transaction.
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQLStatement, scConnection)
                        scCommand.CommandTimeout = 60

                        ' The primary key comes from the row rather than from the database. A row
                        ' carrying a key that already exists fails with a duplicate-key error.
                        scCommand.Parameters.Add("@PosKitItemID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePosKitItemID)
                        scCommand.Parameters.Add("@PosKitID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePosKitID)
                        scCommand.Parameters.Add("@ProductCode", SqlDbType.NVarChar).Value = drRow(FieldNameProductCode)
                        scCommand.Parameters.Add("@ProductCategoryID", SqlDbType.Int).Value = drRow(FieldNameProductCategoryID)
                        scCommand.Parameters.Add("@ProductTypeID", SqlDbType.Int).Value = drRow(FieldNameProductTypeID)
                        scCommand.Parameters.Add("@ProductLocationID", SqlDbType.Int).Value = drRow(FieldNameProductLocationID)
                        scCommand.Parameters.Add("@ProductGrade", SqlDbType.NVarChar).Value = drRow(FieldNameProductGrade)
                        scCommand.Parameters.Add("@PosKitItemQty", SqlDbType.Decimal).Value = drRow(FieldNamePosKitItemQty)
                        scCommand.Parameters.Add("@PosKitItemTolerance", SqlDbType.Decimal).Value = drRow(FieldNamePosKitItemTolerance)
                        ' The row is read under the same spelled column name as the SQL parameter.
                        ' The lookup fails if the row's table uses a different name.
                        scCommand.Parameters.Add("@PosKitItmeAllowInterchange", SqlDbType.Bit).Value = drRow(FieldNamePosKitItmeAllowInterchange)
                        scCommand.Parameters.Add("@PosKitItemIsActive", SqlDbType.Bit).Value = drRow(FieldNamePosKitItemIsActive)
                        scCommand.Parameters.Add("@PosKitItemCreated", SqlDbType.DateTime).Value = drRow(FieldNamePosKitItemCreated)
                        scCommand.Parameters.Add("@PosKitItemModified", SqlDbType.DateTime).Value = drRow(FieldNamePosKitItemModified)

                        ' Runs outside any transaction on the connection opened above, so the row
                        ' is committed on return.
                        scCommand.ExecuteNonQuery()

                    End Using
                    scConnection.Close()
                End Using
            Catch Exp As System.Threading.ThreadAbortException
                clsTrace.Exception(Exp)
                Throw
            Catch Exp As Exception
                clsTrace.Exception(Exp)
                ' The message prefix reads clsDbPosKitItem.Insert here as well, so the log text
                ' does not tell this overload apart from the Insert overloads.
                Throw New System.ApplicationException("clsDbPosKitItem.Insert: Error inserting record to table ""PosKitItem"": " & Exp.Message, Exp)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Uses a connection that the caller has already opened and still owns. Nothing here opens,
    ''' closes or disposes it, so several inserts can share one connection. If the connection has a
    ''' pending local transaction, use the overload that takes the SqlTransaction instead: SqlClient
    ''' rejects a command on such a connection unless the command is enlisted.
    ''' </summary>
    Friend Shared Sub Insert(
        ByVal scConnection As SqlConnection,
        ByVal guidPosKitItemID As Guid,
        ByVal guidPosKitID As Guid,
        ByVal strProductCode As String,
        ByVal intProductCategoryID As Integer?,
        ByVal intProductTypeID As Integer?,
        ByVal intProductLocationID As Integer?,
        ByVal strProductGrade As String,
        ByVal decPosKitItemQty As Decimal,
        ByVal decPosKitItemTolerance As Decimal,
        ByVal blnPosKitItmeAllowInterchange As Boolean,
        ByVal blnPosKitItemIsActive As Boolean,
        ByVal dtPosKitItemCreated As Date,
        ByVal dtPosKitItemModified As Date)

        Using clsTrace As New TraceObject
            Try

                Const strSQLStatement As String = "INSERT INTO [PosKitItem] ([PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified]) VALUES (@PosKitItemID, @PosKitID, @ProductCode, @ProductCategoryID, @ProductTypeID, @ProductLocationID, @ProductGrade, @PosKitItemQty, @PosKitItemTolerance, @PosKitItmeAllowInterchange, @PosKitItemIsActive, @PosKitItemCreated, @PosKitItemModified)"
                ' The command is bound to the caller's connection without calling Open. A closed
                ' connection makes ExecuteNonQuery throw InvalidOperationException, which reaches
                ' the caller wrapped in ApplicationException.
                Using scCommand As New SqlCommand(strSQLStatement, scConnection)
                    scCommand.CommandTimeout = 60

                    scCommand.Parameters.Add("@PosKitItemID", SqlDbType.UniqueIdentifier).Value = guidPosKitItemID
                    scCommand.Parameters.Add("@PosKitID", SqlDbType.UniqueIdentifier).Value = guidPosKitID
                    scCommand.Parameters.Add("@ProductCode", SqlDbType.NVarChar).Value = strProductCode
                    If intProductCategoryID Is Nothing Then
                        scCommand.Parameters.Add("@ProductCategoryID", SqlDbType.Int).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ProductCategoryID", SqlDbType.Int).Value = intProductCategoryID
                    End If
                    If intProductTypeID Is Nothing Then
                        scCommand.Parameters.Add("@ProductTypeID", SqlDbType.Int).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ProductTypeID", SqlDbType.Int).Value = intProductTypeID
                    End If
                    If intProductLocationID Is Nothing Then
                        scCommand.Parameters.Add("@ProductLocationID", SqlDbType.Int).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ProductLocationID", SqlDbType.Int).Value = intProductLocationID
                    End If
                    ' This Nothing check for ProductGrade matches the one in the first overload,
                    ' so both typed overloads store NULL for the same inputs.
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

                    ' The connection stays open after this call, and any further work on it
                    ' remains the caller's responsibility.
                    scCommand.ExecuteNonQuery()

                End Using
            Catch Exp As System.Threading.ThreadAbortException
                clsTrace.Exception(Exp)
                Throw
            Catch Exp As Exception
                clsTrace.Exception(Exp)
                ' The caller's connection is left as it was, still open, even when the insert
                ' fails.
                Throw New System.ApplicationException("clsDbPosKitItem.Insert: Error inserting record to table ""PosKitItem"": " & Exp.Message, Exp)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Reads the values from drRow like the first InsertManualKeys, but runs on the caller's open
    ''' connection. The caller keeps ownership of that connection.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlConnection, ByVal drRow As clsDrPosKitItem)
        Using clsTrace As New TraceObject
            Try

                Const strSQLStatement As String = "INSERT INTO [PosKitItem] ([PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified]) VALUES (@PosKitItemID, @PosKitID, @ProductCode, @ProductCategoryID, @ProductTypeID, @ProductLocationID, @ProductGrade, @PosKitItemQty, @PosKitItemTolerance, @PosKitItmeAllowInterchange, @PosKitItemIsActive, @PosKitItemCreated, @PosKitItemModified)"
                ' No transaction is attached, so the same rule applies as for the connection
                ' overload of Insert: a pending transaction on scConnection makes this command
                ' fail.
                Using scCommand As New SqlCommand(strSQLStatement, scConnection)
                    scCommand.CommandTimeout = 60

                    scCommand.Parameters.Add("@PosKitItemID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePosKitItemID)
                    scCommand.Parameters.Add("@PosKitID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePosKitID)
                    scCommand.Parameters.Add("@ProductCode", SqlDbType.NVarChar).Value = drRow(FieldNameProductCode)
                    ' ProductCategoryID, ProductTypeID and ProductLocationID are bound from the
                    ' row without any null mapping. A row whose value is DBNull sends SQL NULL.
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

                    ' A failure here does not affect the caller's connection state beyond the
                    ' failed statement itself.
                    scCommand.ExecuteNonQuery()

                End Using
            Catch Exp As System.Threading.ThreadAbortException
                clsTrace.Exception(Exp)
                Throw
            Catch Exp As Exception
                clsTrace.Exception(Exp)
                Throw New System.ApplicationException("clsDbPosKitItem.Insert: Error inserting record to table ""PosKitItem"": " & Exp.Message, Exp)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Enlists the insert in the caller's transaction. The row becomes permanent only when the
    ''' caller commits, and a rollback removes it. This method never commits or rolls back, even on
    ''' failure.
    ''' </summary>
    Friend Shared Sub Insert(
          ByVal scConnection As SqlConnection,
          ByVal stTransaction As SqlTransaction,
          ByVal guidPosKitItemID As Guid,
          ByVal guidPosKitID As Guid,
          ByVal strProductCode As String,
          ByVal intProductCategoryID As Integer?,
          ByVal intProductTypeID As Integer?,
          ByVal intProductLocationID As Integer?,
          ByVal strProductGrade As String,
          ByVal decPosKitItemQty As Decimal,
          ByVal decPosKitItemTolerance As Decimal,
          ByVal blnPosKitItmeAllowInterchange As Boolean,
          ByVal blnPosKitItemIsActive As Boolean,
          ByVal dtPosKitItemCreated As Date,
          ByVal dtPosKitItemModified As Date)

        Using clsTrace As New TraceObject
            Try

                Const strSQLStatement As String = "INSERT INTO [PosKitItem] ([PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified]) VALUES (@PosKitItemID, @PosKitID, @ProductCode, @ProductCategoryID, @ProductTypeID, @ProductLocationID, @ProductGrade, @PosKitItemQty, @PosKitItemTolerance, @PosKitItmeAllowInterchange, @PosKitItemIsActive, @PosKitItemCreated, @PosKitItemModified)"
                ' stTransaction must have been started on scConnection. If it belongs to another
                ' connection, or has already been committed or rolled back, SqlClient throws when
                ' the command runs.
                Using scCommand As New SqlCommand(strSQLStatement, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    scCommand.Parameters.Add("@PosKitItemID", SqlDbType.UniqueIdentifier).Value = guidPosKitItemID
                    scCommand.Parameters.Add("@PosKitID", SqlDbType.UniqueIdentifier).Value = guidPosKitID
                    scCommand.Parameters.Add("@ProductCode", SqlDbType.NVarChar).Value = strProductCode
                    If intProductCategoryID Is Nothing Then
                        scCommand.Parameters.Add("@ProductCategoryID", SqlDbType.Int).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ProductCategoryID", SqlDbType.Int).Value = intProductCategoryID
                    End If
                    If intProductTypeID Is Nothing Then
                        scCommand.Parameters.Add("@ProductTypeID", SqlDbType.Int).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ProductTypeID", SqlDbType.Int).Value = intProductTypeID
                    End If
                    If intProductLocationID Is Nothing Then
                        scCommand.Parameters.Add("@ProductLocationID", SqlDbType.Int).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ProductLocationID", SqlDbType.Int).Value = intProductLocationID
                    End If
                    ' This follows the same Nothing-to-DBNull rule as the other typed overloads,
                    ' so behaviour does not change when a caller moves from the non-transactional
                    ' overloads to this one.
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

                    ' Inside a transaction, the inserted row holds its locks until the caller ends
                    ' the transaction.
                    scCommand.ExecuteNonQuery()

                End Using
            Catch Exp As System.Threading.ThreadAbortException
                clsTrace.Exception(Exp)
                Throw
            Catch Exp As Exception
                ' After a failure the transaction is left open. The caller must catch the
                ' ApplicationException and decide whether to roll back.
                clsTrace.Exception(Exp)
                Throw New System.ApplicationException("clsDbPosKitItem.Insert: Error inserting record to table ""PosKitItem"": " & Exp.Message, Exp)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Transactional form of InsertManualKeys. The row supplies every value and the key, and the
    ''' caller's transaction decides whether the insert is kept.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlConnection,
                                        ByVal stTransaction As SqlTransaction,
                                        ByVal drRow As clsDrPosKitItem)
        Using clsTrace As New TraceObject
            Try

                Const strSQLStatement As String = "INSERT INTO [PosKitItem] ([PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified]) VALUES (@PosKitItemID, @PosKitID, @ProductCode, @ProductCategoryID, @ProductTypeID, @ProductLocationID, @ProductGrade, @PosKitItemQty, @PosKitItemTolerance, @PosKitItmeAllowInterchange, @PosKitItemIsActive, @PosKitItemCreated, @PosKitItemModified)"
                ' Both connection and transaction are passed to the command constructor, so the
                ' command runs inside stTransaction on scConnection without further setup.
                Using scCommand As New SqlCommand(strSQLStatement, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    ' All thirteen values come from the row by name. A column missing from the row
                    ' raises an exception before the command runs, and it is wrapped like any
                    ' other error.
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

                    ' On success nothing is committed here, so a later rollback by the caller
                    ' removes this row along with the rest of the transaction.
                    scCommand.ExecuteNonQuery()

                End Using
            Catch Exp As System.Threading.ThreadAbortException
                clsTrace.Exception(Exp)
                Throw
            Catch Exp As Exception
                clsTrace.Exception(Exp)
                ' Wrapping the error does not end the transaction. The caller still owns the
                ' rollback and must dispose the transaction.
                Throw New System.ApplicationException("clsDbPosKitItem.Insert: Error inserting record to table ""PosKitItem"": " & Exp.Message, Exp)
            End Try
        End Using
    End Sub

End Class
