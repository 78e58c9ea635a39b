' Writes changes to one POSKit row, matched by POSKitID, through six Update overloads that all
' follow the same steps: build an UPDATE statement, bind named parameters, run ExecuteNonQuery
' with a five-second timeout, and turn any failure into an ApplicationException after handing it
' to a TraceObject. Values come from one of three places: individual typed arguments, a
' clsDrPOSKit row read through the FieldName constants, or caller-built SqlParameters that name
' only the columns to change. The first three overloads open and close their own connection from
' g_strConnectionString, while the last three run on a connection the caller supplies and leave it
' open. None of them returns or checks the affected row count, so an unknown key updates nothing
' and raises no error.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPOSKit
#Region "Constants"
    ''' <summary>
    ''' Column names used as keys when the row-based overloads read values from a clsDrPOSKit, so
    ''' each must match both the row's column name and the table column it is written to.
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

#Region "Update"


    ''' <summary>
    ''' Updates a record in the POSKit table.
    ''' </summary>
    ''' <param name="guidPOSKitID">A Guid holding the POSKitID key.</param>
    ''' <param name="strProductCode">A System.String value holding the ProductCode.</param>
    ''' <param name="strPOSKitDescription">A System.String value holding the POSKitDescription.</param>
    ''' <param name="strPOSKitAltDescription">A System.String value holding the POSKitAltDescription.</param>
    ''' <param name="dtPOSKitStartDate">A System.Nullable(Of DateTime) value holding the POSKitStartDate.</param>
    ''' <param name="dtPOSKitEndDate">A System.Nullable(Of DateTime) value holding the POSKitEndDate.</param>
    ''' <param name="blnPOSKitDateDependent">A System.Nullable(Of Boolean) value holding the POSKitDateDependent.</param>
    ''' <param name="decPOSKitCost">A System.Nullable(Of Decimal) value holding the POSKitCost.</param>
    ''' <param name="blnPOSKitAllowInterchange">A System.Nullable(Of Boolean) value holding the POSKitAllowInterchange.</param>
    ''' <param name="blnPOSKitIsActive">A System.Nullable(Of Boolean) value holding the POSKitIsActive.</param>
    ''' <param name="dtPOSKitCreated">A System.Nullable(Of DateTime) value holding the POSKitCreated.</param>
    ''' <param name="dtPOSKitModified">A System.Nullable(Of DateTime) value holding the POSKitModified.</param>
    ''' <param name="strPosKitForeColor">A System.String value holding the PosKitForeColor.</param>
    ''' <param name="strPosKitBackColor">A System.String value holding the PosKitBackColor.</param>
    ''' <param name="intPosKitSortOrder">A System.Nullable(Of Integer) value holding the PosKitSortOrder.</param>
    ''' <remarks>Any parameter not specified will be set to null in the database.</remarks>
    Friend Shared Sub Update(ByVal guidPOSKitID As Guid, ByVal strProductCode As String, ByVal strPOSKitDescription As String, ByVal strPOSKitAltDescription As String, ByVal dtPOSKitStartDate As DateTime?, ByVal dtPOSKitEndDate As DateTime?, ByVal blnPOSKitDateDependent As Boolean?, ByVal decPOSKitCost As Decimal?, ByVal blnPOSKitAllowInterchange As Boolean?, ByVal blnPOSKitIsActive As Boolean?, ByVal dtPOSKitCreated As DateTime?, ByVal dtPOSKitModified As DateTime?, ByVal strPosKitForeColor As String, ByVal strPosKitBackColor As String, ByVal intPosKitSortOrder As Integer?)

        ' The trace object wraps the whole method, catch blocks included, so both catches can
        ' still report through it before rethrowing; it is disposed only after the exception has
        ' left the Try.
        Using objTrace As New TraceObject

            ' Every column in the SET list is written from the arguments, so an argument left as
            ' Nothing clears that column instead of keeping its stored value; the SqlParameter
            ' overload is the one that changes only some columns.
            Try

                ' Build the query.
                Const strQuery As String = "UPDATE [POSKit] SET [ProductCode] = @ProductCode, [POSKitDescription] = @POSKitDescription, [POSKitAltDescription] = @POSKitAltDescription, [POSKitStartDate] = @POSKitStartDate, [POSKitEndDate] = @POSKitEndDate, [POSKitDateDependent] = @POSKitDateDependent, [POSKitCost] = @POSKitCost, [POSKitAllowInterchange] = @POSKitAllowInterchange, [POSKitIsActive] = @POSKitIsActive, [POSKitCreated] = @POSKitCreated, [POSKitModified] = @POSKitModified, [PosKitForeColor] = @PosKitForeColor, [PosKitBackColor] = @PosKitBackColor, [PosKitSortOrder] = @PosKitSortOrder WHERE [POSKitID] = @POSKitID"

                ' Create a connection.
                Using cnRS As New SqlConnection(g_strConnectionString)

                    ' Open connection.
                    cnRS.Open()

                    ' Create a command with the query and connection.
                    Using cmRS As New SqlClient.SqlCommand(strQuery, cnRS)

                        ' Set command timeout.
                        cmRS.CommandTimeout = 5

                        ' Add Parameters.

                        cmRS.Parameters.Add("@POSKitID", SqlDbType.UniqueIdentifier).Value = guidPOSKitID

                        ' SqlClient binds these parameters by name, not by position, so the Add
                        ' calls need not follow the order of the SET list. A parameter whose Value
                        ' is Nothing counts as not supplied and makes the command fail, which is
                        ' why Nothing is turned into DBNull.Value to write NULL.
                        If strProductCode Is Nothing Then
                            cmRS.Parameters.Add("@ProductCode", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            ' Only Nothing becomes NULL; any other string is written as given.
                            ' ProductCode is sent as non-Unicode VarChar, so characters outside
                            ' the database code page may not survive, while the descriptions below
                            ' use NVarChar.
                            cmRS.Parameters.Add("@ProductCode", SqlDbType.VarChar).Value = strProductCode
                        End If

                        If strPOSKitDescription Is Nothing Then
                            cmRS.Parameters.Add("@POSKitDescription", SqlDbType.NVarChar).Value = DBNull.Value
                        Else
                            cmRS.Parameters.Add("@POSKitDescription", SqlDbType.NVarChar).Value = strPOSKitDescription
                        End If

                        If strPOSKitAltDescription Is Nothing Then
                            cmRS.Parameters.Add("@POSKitAltDescription", SqlDbType.NVarChar).Value = DBNull.Value
                        Else
                            cmRS.Parameters.Add("@POSKitAltDescription", SqlDbType.NVarChar).Value = strPOSKitAltDescription
                        End If

                        ' Boxing a Nullable that has a value yields the plain DateTime, so the
                        ' parameter receives the date itself. SQL Server datetime starts at 1
                        ' January 1753, so a value such as DateTime.MinValue (year 1) fails when
                        ' the command runs and reaches the caller as the wrapped
                        ' ApplicationException.
                        If Not dtPOSKitStartDate.HasValue Then
                            cmRS.Parameters.Add("@POSKitStartDate", SqlDbType.DateTime).Value = DBNull.Value
                        Else
                            cmRS.Parameters.Add("@POSKitStartDate", SqlDbType.DateTime).Value = dtPOSKitStartDate
                        End If

                        If Not dtPOSKitEndDate.HasValue Then
                            cmRS.Parameters.Add("@POSKitEndDate", SqlDbType.DateTime).Value = DBNull.Value
                        Else
                            cmRS.Parameters.Add("@POSKitEndDate", SqlDbType.DateTime).Value = dtPOSKitEndDate
                        End If

                        If Not blnPOSKitDateDependent.HasValue Then
                            cmRS.Parameters.Add("@POSKitDateDependent", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            ' True is stored as 1 and False as 0 in the bit column.
                            cmRS.Parameters.Add("@POSKitDateDependent", SqlDbType.Bit).Value = blnPOSKitDateDependent
                        End If

                        If Not decPOSKitCost.HasValue Then
                            cmRS.Parameters.Add("@POSKitCost", SqlDbType.Decimal).Value = DBNull.Value
                        Else
                            ' No precision or scale is set on this Decimal parameter, so SqlClient
                            ' derives them from the value being sent.
                            cmRS.Parameters.Add("@POSKitCost", SqlDbType.Decimal).Value = decPOSKitCost
                        End If

                        If Not blnPOSKitAllowInterchange.HasValue Then
                            cmRS.Parameters.Add("@POSKitAllowInterchange", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            cmRS.Parameters.Add("@POSKitAllowInterchange", SqlDbType.Bit).Value = blnPOSKitAllowInterchange
                        End If

                        If Not blnPOSKitIsActive.HasValue Then
                            cmRS.Parameters.Add("@POSKitIsActive", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            cmRS.Parameters.Add("@POSKitIsActive", SqlDbType.Bit).Value = blnPOSKitIsActive
                        End If

                        ' A caller that only wants to refresh POSKitModified must still resend the
                        ' stored POSKitCreated; otherwise the creation time is overwritten with
                        ' whatever is passed here, or with NULL.
                        If Not dtPOSKitCreated.HasValue Then
                            cmRS.Parameters.Add("@POSKitCreated", SqlDbType.DateTime).Value = DBNull.Value
                        Else
                            cmRS.Parameters.Add("@POSKitCreated", SqlDbType.DateTime).Value = dtPOSKitCreated
                        End If

                        If Not dtPOSKitModified.HasValue Then
                            cmRS.Parameters.Add("@POSKitModified", SqlDbType.DateTime).Value = DBNull.Value
                        Else
                            cmRS.Parameters.Add("@POSKitModified", SqlDbType.DateTime).Value = dtPOSKitModified
                        End If

                        If strPosKitForeColor Is Nothing Then
                            ' Char is a fixed-length type, so SQL Server pads a shorter colour
                            ' string with spaces up to the column length when it stores it, and
                            ' readers get the padded form back.
                            cmRS.Parameters.Add("@PosKitForeColor", SqlDbType.Char).Value = DBNull.Value
                        Else
                            cmRS.Parameters.Add("@PosKitForeColor", SqlDbType.Char).Value = strPosKitForeColor
                        End If

                        If strPosKitBackColor Is Nothing Then
                            cmRS.Parameters.Add("@PosKitBackColor", SqlDbType.Char).Value = DBNull.Value
                        Else
                            cmRS.Parameters.Add("@PosKitBackColor", SqlDbType.Char).Value = strPosKitBackColor
                        End If

                        If Not intPosKitSortOrder.HasValue Then
                            cmRS.Parameters.Add("@PosKitSortOrder", SqlDbType.Int).Value = DBNull.Value
                        Else
                            cmRS.Parameters.Add("@PosKitSortOrder", SqlDbType.Int).Value = intPosKitSortOrder
                        End If

                        ' Execute the query.
                        cmRS.ExecuteNonQuery()

                    End Using

                    ' Close connection.
                    cnRS.Close()

                End Using

            Catch ex As Threading.ThreadAbortException
                ' Rethrown unchanged so the caller sees the abort itself rather than a wrapper.
                ' This catch must come before the general Exception catch, which would otherwise
                ' take it first.
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                ' Every other failure, whether opening the connection, a type conversion or the
                ' five-second timeout, reaches the caller as one ApplicationException with the
                ' original kept as InnerException. For example, a server message M becomes:
                ' clsDbPOSKit.Update: Error updating record in table "POSKit": M.
                Throw New ApplicationException("clsDbPOSKit.Update: Error updating record in table ""POSKit"": " & ex.Message, ex)
            End Try

        End Using

    End Sub


    ''' <summary>
    ''' Updates a record in the POSKit table.
    ''' </summary>
    ''' <param name="drRow">A clsDrPOSKit representing the record to update.</param>
    Friend Shared Sub Update(ByVal drRow As clsDrPOSKit)

        ' Writes all fourteen non-key columns from the row's current values and matches the record
        ' on the row's own POSKitID, so whatever the row holds, changed or not, replaces what is
        ' stored.
        Using objTrace As New TraceObject

            Try

                ' Build the query.
                Const strQuery As String = "UPDATE [POSKit] SET [ProductCode] = @ProductCode, [POSKitDescription] = @POSKitDescription, [POSKitAltDescription] = @POSKitAltDescription, [POSKitStartDate] = @POSKitStartDate, [POSKitEndDate] = @POSKitEndDate, [POSKitDateDependent] = @POSKitDateDependent, [POSKitCost] = @POSKitCost, [POSKitAllowInterchange] = @POSKitAllowInterchange, [POSKitIsActive] = @POSKitIsActive, [POSKitCreated] = @POSKitCreated, [POSKitModified] = @POSKitModified, [PosKitForeColor] = @PosKitForeColor, [PosKitBackColor] = @PosKitBackColor, [PosKitSortOrder] = @PosKitSortOrder WHERE [POSKitID] = @POSKitID"

                ' Create a connection.
                Using cnRS As New SqlConnection(g_strConnectionString)

                    ' Open connection.
                    cnRS.Open()

                    ' Create a command with the query and connection.
                    Using cmRS As New SqlClient.SqlCommand(strQuery, cnRS)

                        ' Set command timeout.
                        cmRS.CommandTimeout = 5

                        ' Add Parameters.

                        cmRS.Parameters.Add("@POSKitID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePOSKitID)
                        ' Values go to the parameters exactly as drRow returns them for each
                        ' column name. There is no Nothing check here, so a value meant to be NULL
                        ' has to arrive as DBNull.Value.
                        cmRS.Parameters.Add("@ProductCode", SqlDbType.VarChar).Value = drRow(FieldNameProductCode)
                        cmRS.Parameters.Add("@POSKitDescription", SqlDbType.NVarChar).Value = drRow(FieldNamePOSKitDescription)
                        cmRS.Parameters.Add("@POSKitAltDescription", SqlDbType.NVarChar).Value = drRow(FieldNamePOSKitAltDescription)
                        cmRS.Parameters.Add("@POSKitStartDate", SqlDbType.DateTime).Value = drRow(FieldNamePOSKitStartDate)
                        cmRS.Parameters.Add("@POSKitEndDate", SqlDbType.DateTime).Value = drRow(FieldNamePOSKitEndDate)
                        cmRS.Parameters.Add("@POSKitDateDependent", SqlDbType.Bit).Value = drRow(FieldNamePOSKitDateDependent)
                        ' SqlClient converts whatever object the row holds to the parameter's type
                        ' only when the command runs, so a value that cannot become a Decimal
                        ' fails there and is wrapped like any other error.
                        cmRS.Parameters.Add("@POSKitCost", SqlDbType.Decimal).Value = drRow(FieldNamePOSKitCost)
                        cmRS.Parameters.Add("@POSKitAllowInterchange", SqlDbType.Bit).Value = drRow(FieldNamePOSKitAllowInterchange)
                        cmRS.Parameters.Add("@POSKitIsActive", SqlDbType.Bit).Value = drRow(FieldNamePOSKitIsActive)
                        cmRS.Parameters.Add("@POSKitCreated", SqlDbType.DateTime).Value = drRow(FieldNamePOSKitCreated)
                        cmRS.Parameters.Add("@POSKitModified", SqlDbType.DateTime).Value = drRow(FieldNamePOSKitModified)
                        cmRS.Parameters.Add("@PosKitForeColor", SqlDbType.Char).Value = drRow(FieldNamePosKitForeColor)
                        cmRS.Parameters.Add("@PosKitBackColor", SqlDbType.Char).Value = drRow(FieldNamePosKitBackColor)
                        cmRS.Parameters.Add("@PosKitSortOrder", SqlDbType.Int).Value = drRow(FieldNamePosKitSortOrder)

                        ' Execute the query.
                        cmRS.ExecuteNonQuery()

                    End Using

                    ' Close connection.
                    cnRS.Close()

                End Using

            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                ' The message prefix is the same as in the typed overloads, so the text alone does
                ' not show which overload failed.
                Throw New ApplicationException("clsDbPOSKit.Update: Error updating record in table ""POSKit"": " & ex.Message, ex)
            End Try

        End Using

    End Sub


    ''' <summary>
    ''' Updates a record in the POSKit table.
    ''' </summary>
    ''' <param name="guidPOSKitID">A Guid holding the POSKitID key.</param>
    ''' <param name="aspParams">A variable length array of parameters that contains Parameter objects.</param>
    ''' <remarks>Columns not specified keep their values on the table.</remarks>
    Friend Shared Sub Update(ByVal guidPOSKitID As Guid, ByVal ParamArray aspParams() As SqlParameter)
        ' Updates only the columns named by the supplied parameters; the key always comes from
        ' guidPOSKitID and is bound separately from the caller's parameters.
        Using objTrace As New TraceObject

            ' Collects one "[Column] = @Column" fragment per supplied parameter, in the caller's
            ' order, to form the SET list.
            Dim aryFields As New List(Of String)

            Try
                ' With no parameters the loop adds nothing, the SET list comes out empty, and the
                ' server rejects the statement, which surfaces as the wrapped
                ' ApplicationException.
                For Each spCurr As SqlParameter In aspParams
                    If Not spCurr.ParameterName.StartsWith("@") Then
                        ' This is thrown inside the Try, so the general catch below wraps it. A
                        ' parameter named POSKitCost, for example, gives: clsDbPOSKit.Update:
                        ' Error updating record in table "POSKit": Parameter name missing leading
                        ' '@'. Parameter: POSKitCost. The check runs before any connection is
                        ' opened.
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurr.ParameterName)
                    End If

                    ' The column name is the parameter name with its leading @ removed, so names
                    ' must match table columns exactly. For example, @POSKitCost and
                    ' @PosKitSortOrder give "[POSKitCost] = @POSKitCost, [PosKitSortOrder] =
                    ' @PosKitSortOrder" after the join below.
                    aryFields.Add("[" & spCurr.ParameterName.TrimStart("@"c) & "] = " & spCurr.ParameterName)
                Next

                ' Build the query.
                Dim strQuery As String = "UPDATE [POSKit] SET " & String.Join(", ", aryFields.ToArray()) & " WHERE [POSKitID] = @POSKitID"

                ' Create a connection.
                Using cnRS As New SqlConnection(g_strConnectionString)

                    ' Open connection.
                    cnRS.Open()

                    ' Create a command with the query and connection.
                    Using cmRS As New SqlClient.SqlCommand(strQuery, cnRS)

                        ' Set command timeout.
                        cmRS.CommandTimeout = 5

                        ' Add Parameters.
                        cmRS.Parameters.Add("@POSKitID", SqlDbType.UniqueIdentifier).Value = guidPOSKitID
                        ' The key parameter is added first, then the caller's parameters as given,
                        ' each keeping its own type, size and value. A caller value must already
                        ' be DBNull.Value to write NULL, since nothing here replaces Nothing.
                        cmRS.Parameters.AddRange(aspParams)

                        ' Execute the query.
                        cmRS.ExecuteNonQuery()

                    End Using

                    ' Close connection.
                    cnRS.Close()

                End Using

            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPOSKit.Update: Error updating record in table ""POSKit"": " & ex.Message, ex)
            End Try

        End Using
    End Sub

    ''' <summary>
    ''' Updates a record in the POSKit table.
    ''' </summary>
    ''' <param name="scConnection">An SqlConnection to the database.</param>
    ''' <param name="guidPOSKitID">A Guid holding the POSKitID key.</param>
    ''' <param name="strProductCode">A System.String value holding the ProductCode.</param>
    ''' <param name="strPOSKitDescription">A System.String value holding the POSKitDescription.</param>
    ''' <param name="strPOSKitAltDescription">A System.String value holding the POSKitAltDescription.</param>
    ''' <param name="dtPOSKitStartDate">A System.Nullable(Of DateTime) value holding the POSKitStartDate.</param>
    ''' <param name="dtPOSKitEndDate">A System.Nullable(Of DateTime) value holding the POSKitEndDate.</param>
    ''' <param name="blnPOSKitDateDependent">A System.Nullable(Of Boolean) value holding the POSKitDateDependent.</param>
    ''' <param name="decPOSKitCost">A System.Nullable(Of Decimal) value holding the POSKitCost.</param>
    ''' <param name="blnPOSKitAllowInterchange">A System.Nullable(Of Boolean) value holding the POSKitAllowInterchange.</param>
    ''' <param name="blnPOSKitIsActive">A System.Nullable(Of Boolean) value holding the POSKitIsActive.</param>
    ''' <param name="dtPOSKitCreated">A System.Nullable(Of DateTime) value holding the POSKitCreated.</param>
    ''' <param name="dtPOSKitModified">A System.Nullable(Of DateTime) value holding the POSKitModified.</param>
    ''' <param name="strPosKitForeColor">A System.String value holding the PosKitForeColor.</param>
    ''' <param name="strPosKitBackColor">A System.String value holding the PosKitBackColor.</param>
    ''' <param name="intPosKitSortOrder">A System.Nullable(Of Integer) value holding the PosKitSortOrder.</param>
    ''' <remarks>Any parameter not specified will be set to null in the database.</remarks>
    Friend Shared Sub Update(ByVal scConnection As SqlClient.SqlConnection, ByVal guidPOSKitID As Guid, ByVal strProductCode As String, ByVal strPOSKitDescription As String, ByVal strPOSKitAltDescription As String, ByVal dtPOSKitStartDate As DateTime?, ByVal dtPOSKitEndDate As DateTime?, ByVal blnPOSKitDateDependent As Boolean?, ByVal decPOSKitCost As Decimal?, ByVal blnPOSKitAllowInterchange As Boolean?, ByVal blnPOSKitIsActive As Boolean?, ByVal dtPOSKitCreated As DateTime?, ByVal dtPOSKitModified As DateTime?, ByVal strPosKitForeColor As String, ByVal strPosKitBackColor As String, ByVal intPosKitSortOrder As Integer?)
        ' Runs on the caller's connection, which must already be open because nothing here opens
        ' it. The connection is neither closed nor disposed, so the caller keeps ownership of it
        ' and can issue several updates on it. No transaction is set on the command, so SqlClient
        ' rejects it on a connection that has a pending local SqlTransaction.
        Using objTrace As New TraceObject()

            Try

                ' Build the query.
                Const strQuery As String = "UPDATE [POSKit] SET [ProductCode] = @ProductCode, [POSKitDescription] = @POSKitDescription, [POSKitAltDescription] = @POSKitAltDescription, [POSKitStartDate] = @POSKitStartDate, [POSKitEndDate] = @POSKitEndDate, [POSKitDateDependent] = @POSKitDateDependent, [POSKitCost] = @POSKitCost, [POSKitAllowInterchange] = @POSKitAllowInterchange, [POSKitIsActive] = @POSKitIsActive, [POSKitCreated] = @POSKitCreated, [POSKitModified] = @POSKitModified, [PosKitForeColor] = @PosKitForeColor, [PosKitBackColor] = @PosKitBackColor, [PosKitSortOrder] = @PosKitSortOrder WHERE [POSKitID] = @POSKitID"

                ' Create a command with the query and connection.
                Using cmRS As New SqlClient.SqlCommand(strQuery, scConnection)

                    ' Set command timeout.
                    cmRS.CommandTimeout = 5

                    ' Add Parameters.

                    cmRS.Parameters.Add("@POSKitID", SqlDbType.UniqueIdentifier).Value = guidPOSKitID

                    ' Uses the same mapping as the own-connection overload: Nothing, or a Nullable
                    ' without a value, becomes DBNull.Value so the column is set to NULL.
                    If strProductCode Is Nothing Then
                        cmRS.Parameters.Add("@ProductCode", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmRS.Parameters.Add("@ProductCode", SqlDbType.VarChar).Value = strProductCode
                    End If

                    If strPOSKitDescription Is Nothing Then
                        cmRS.Parameters.Add("@POSKitDescription", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        cmRS.Parameters.Add("@POSKitDescription", SqlDbType.NVarChar).Value = strPOSKitDescription
                    End If

                    If strPOSKitAltDescription Is Nothing Then
                        cmRS.Parameters.Add("@POSKitAltDescription", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        cmRS.Parameters.Add("@POSKitAltDescription", SqlDbType.NVarChar).Value = strPOSKitAltDescription
                    End If

                    ' Start and end dates are written independently of each other; nothing here
                    ' compares them.
                    If Not dtPOSKitStartDate.HasValue Then
                        cmRS.Parameters.Add("@POSKitStartDate", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        cmRS.Parameters.Add("@POSKitStartDate", SqlDbType.DateTime).Value = dtPOSKitStartDate
                    End If

                    If Not dtPOSKitEndDate.HasValue Then
                        cmRS.Parameters.Add("@POSKitEndDate", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        cmRS.Parameters.Add("@POSKitEndDate", SqlDbType.DateTime).Value = dtPOSKitEndDate
                    End If

                    If Not blnPOSKitDateDependent.HasValue Then
                        cmRS.Parameters.Add("@POSKitDateDependent", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        cmRS.Parameters.Add("@POSKitDateDependent", SqlDbType.Bit).Value = blnPOSKitDateDependent
                    End If

                    If Not decPOSKitCost.HasValue Then
                        cmRS.Parameters.Add("@POSKitCost", SqlDbType.Decimal).Value = DBNull.Value
                    Else
                        cmRS.Parameters.Add("@POSKitCost", SqlDbType.Decimal).Value = decPOSKitCost
                    End If

                    If Not blnPOSKitAllowInterchange.HasValue Then
                        cmRS.Parameters.Add("@POSKitAllowInterchange", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        cmRS.Parameters.Add("@POSKitAllowInterchange", SqlDbType.Bit).Value = blnPOSKitAllowInterchange
                    End If

                    If Not blnPOSKitIsActive.HasValue Then
                        cmRS.Parameters.Add("@POSKitIsActive", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        cmRS.Parameters.Add("@POSKitIsActive", SqlDbType.Bit).Value = blnPOSKitIsActive
                    End If

                    If Not dtPOSKitCreated.HasValue Then
                        cmRS.Parameters.Add("@POSKitCreated", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        cmRS.Parameters.Add("@POSKitCreated", SqlDbType.DateTime).Value = dtPOSKitCreated
                    End If

                    If Not dtPOSKitModified.HasValue Then
                        cmRS.Parameters.Add("@POSKitModified", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        cmRS.Parameters.Add("@POSKitModified", SqlDbType.DateTime).Value = dtPOSKitModified
                    End If

                    If strPosKitForeColor Is Nothing Then
                        cmRS.Parameters.Add("@PosKitForeColor", SqlDbType.Char).Value = DBNull.Value
                    Else
                        cmRS.Parameters.Add("@PosKitForeColor", SqlDbType.Char).Value = strPosKitForeColor
                    End If

                    If strPosKitBackColor Is Nothing Then
                        cmRS.Parameters.Add("@PosKitBackColor", SqlDbType.Char).Value = DBNull.Value
                    Else
                        cmRS.Parameters.Add("@PosKitBackColor", SqlDbType.Char).Value = strPosKitBackColor
                    End If

                    If Not intPosKitSortOrder.HasValue Then
                        cmRS.Parameters.Add("@PosKitSortOrder", SqlDbType.Int).Value = DBNull.Value
                    Else
                        cmRS.Parameters.Add("@PosKitSortOrder", SqlDbType.Int).Value = intPosKitSortOrder
                    End If

                    ' Execute the query.
                    cmRS.ExecuteNonQuery()

                End Using

            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                ' Failures on a caller-owned connection are wrapped the same way. Only the command
                ' is disposed, so the connection stays open for the caller to reuse or close.
                Throw New ApplicationException("clsDbPOSKit.Update: Error updating record in table ""POSKit"": " & ex.Message, ex)
            End Try

        End Using
    End Sub

    ''' <summary>
    ''' Updates a record in the POSKit table.
    ''' </summary>
    ''' <param name="scConnection">An SqlConnection to the database.</param>
    ''' <param name="drRow">A clsDrPOSKit representing the record to update.</param>
    Friend Shared Sub Update(ByVal scConnection As SqlClient.SqlConnection, ByVal drRow As clsDrPOSKit)

        ' Writes the same column set as the earlier row overload, but on the caller's open
        ' connection; the command is disposed on exit and the connection is left as it was.
        Using objTrace As New TraceObject()

            Try

                ' Build the query.
                Const strQuery As String = "UPDATE [POSKit] SET [ProductCode] = @ProductCode, [POSKitDescription] = @POSKitDescription, [POSKitAltDescription] = @POSKitAltDescription, [POSKitStartDate] = @POSKitStartDate, [POSKitEndDate] = @POSKitEndDate, [POSKitDateDependent] = @POSKitDateDependent, [POSKitCost] = @POSKitCost, [POSKitAllowInterchange] = @POSKitAllowInterchange, [POSKitIsActive] = @POSKitIsActive, [POSKitCreated] = @POSKitCreated, [POSKitModified] = @POSKitModified, [PosKitForeColor] = @PosKitForeColor, [PosKitBackColor] = @PosKitBackColor, [PosKitSortOrder] = @PosKitSortOrder WHERE [POSKitID] = @POSKitID"

                ' Create a command with the query and connection.
                Using cmRS As New SqlClient.SqlCommand(strQuery, scConnection)

                    ' Set command timeout.
                    cmRS.CommandTimeout = 5

                    ' Add Parameters.

                    cmRS.Parameters.Add("@POSKitID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePOSKitID)
                    ' Row values pass through unchanged, so a DBNull in the row writes NULL; the
                    ' five-second timeout applies to this single command.
                    cmRS.Parameters.Add("@ProductCode", SqlDbType.VarChar).Value = drRow(FieldNameProductCode)
                    cmRS.Parameters.Add("@POSKitDescription", SqlDbType.NVarChar).Value = drRow(FieldNamePOSKitDescription)
                    cmRS.Parameters.Add("@POSKitAltDescription", SqlDbType.NVarChar).Value = drRow(FieldNamePOSKitAltDescription)
                    cmRS.Parameters.Add("@POSKitStartDate", SqlDbType.DateTime).Value = drRow(FieldNamePOSKitStartDate)
                    cmRS.Parameters.Add("@POSKitEndDate", SqlDbType.DateTime).Value = drRow(FieldNamePOSKitEndDate)
                    cmRS.Parameters.Add("@POSKitDateDependent", SqlDbType.Bit).Value = drRow(FieldNamePOSKitDateDependent)
                    cmRS.Parameters.Add("@POSKitCost", SqlDbType.Decimal).Value = drRow(FieldNamePOSKitCost)
                    cmRS.Parameters.Add("@POSKitAllowInterchange", SqlDbType.Bit).Value = drRow(FieldNamePOSKitAllowInterchange)
                    cmRS.Parameters.Add("@POSKitIsActive", SqlDbType.Bit).Value = drRow(FieldNamePOSKitIsActive)
                    cmRS.Parameters.Add("@POSKitCreated", SqlDbType.DateTime).Value = drRow(FieldNamePOSKitCreated)
                    cmRS.Parameters.Add("@POSKitModified", SqlDbType.DateTime).Value = drRow(FieldNamePOSKitModified)
                    cmRS.Parameters.Add("@PosKitForeColor", SqlDbType.Char).Value = drRow(FieldNamePosKitForeColor)
                    cmRS.Parameters.Add("@PosKitBackColor", SqlDbType.Char).Value = drRow(FieldNamePosKitBackColor)
                    cmRS.Parameters.Add("@PosKitSortOrder", SqlDbType.Int).Value = drRow(FieldNamePosKitSortOrder)

                    ' Execute the query.
                    cmRS.ExecuteNonQuery()

                End Using

            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPOSKit.Update: Error updating record in table ""POSKit"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Updates a record in the POSKit table.
    ''' </summary>
    ''' <param name="scConnection">An SqlConnection to the database.</param>
    ''' <param name="guidPOSKitID">A Guid holding the POSKitID key.</param>
    ''' <param name="aspParams">A variable length array of parameters that contains Parameter objects.</param>
    ''' <remarks>Columns not specified keep their values on the table.</remarks>
    Friend Shared Sub Update(ByVal scConnection As SqlClient.SqlConnection, ByVal guidPOSKitID As Guid, ByVal ParamArray aspParams() As SqlParameter)
        ' Combines the partial update of the ParamArray overload with a caller-owned connection,
        ' so several partial updates can share one connection that is already open.
        Using objTrace As New TraceObject()

            Dim aryFields As New List(Of String)

            Try
                ' The caller's parameter names decide both the SET columns and the bindings, so
                ' each name must start with @ and name a real column of POSKit.
                For Each spCurr As SqlParameter In aspParams
                    If Not spCurr.ParameterName.StartsWith("@") Then
                        ' Raised before the command is created, so nothing is sent to the server
                        ' for this call; the general catch below wraps it with the standard
                        ' prefix.
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurr.ParameterName)
                    End If

                    ' For example, "@POSKitDescription" becomes "[POSKitDescription] =
                    ' @POSKitDescription"; TrimStart strips every leading @, not just the first.
                    aryFields.Add("[" & spCurr.ParameterName.TrimStart("@"c) & "] = " & spCurr.ParameterName)
                Next

                ' Build the query.
                Dim strQuery As String = "UPDATE [POSKit] SET " & String.Join(", ", aryFields.ToArray()) & " WHERE [POSKitID] = @POSKitID"

                ' Create a command with the query and connection.
                Using cmRS As New SqlClient.SqlCommand(strQuery, scConnection)

                    ' Set command timeout.
                    cmRS.CommandTimeout = 5

                    ' Add Parameters.
                    cmRS.Parameters.Add("@POSKitID", SqlDbType.UniqueIdentifier).Value = guidPOSKitID
                    ' Parameters are attached in the caller's order after the key. If none were
                    ' passed, the query built above already has an empty SET list and fails when
                    ' executed.
                    cmRS.Parameters.AddRange(aspParams)

                    ' Execute the query.
                    cmRS.ExecuteNonQuery()

                End Using

            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                ' The caller gets the same ApplicationException format as from every other
                ' overload, and the connection remains open afterwards.
                Throw New ApplicationException("clsDbPOSKit.Update: Error updating record in table ""POSKit"": " & ex.Message, ex)
            End Try

        End Using
    End Sub

#End Region

End Class
