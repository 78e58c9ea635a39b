' Builds and runs the SQL for PosProductOptionItems: the select, count, insert, update and delete
' commands, the MERGE used by the bulk paths, the joined delete against #Source, and the
' synchronous reader helpers that turn results into records. Each command gets the caller's
' connection and transaction and the shared SQLTIMEOUT, and the caller disposes it. The insert and
' update commands add their parameters in a fixed order that SetParamsInsert and SetParamsUpdate
' fill by index. The select lists its columns in the order the positional reader constructor
' expects.
Option Explicit On
Option Strict On

Imports System.Data.SqlClient

Partial Public Class DbPcsPosProductOptionItem

    ''' <summary>
    ''' Returns the first column of the first row, as ExecuteScalar gives it; callers convert the
    ''' value.
    ''' </summary>
    Protected Shared Function LoadFromScalar(ByVal scCommand As SqlCommand) As Object
        Return scCommand.ExecuteScalar()
    End Function

    ''' <summary>
    ''' Returns Nothing for an empty result and ignores any rows after the first.
    ''' </summary>
    Protected Shared Function LoadFromCommand(ByVal scCommand As SqlCommand) As DbPcsPosProductOptionItem
        Dim objRecord As DbPcsPosProductOptionItem = Nothing

        Using drReader As SqlDataReader = scCommand.ExecuteReader()
            Try
                If drReader.Read() Then
                    objRecord = New DbPcsPosProductOptionItem(drReader)
                End If
            Finally
                drReader.Close()
            End Try
        End Using

        Return objRecord
    End Function

    ''' <summary>
    ''' One record per row via the positional constructor; an empty result gives an empty list.
    ''' </summary>
    Protected Shared Function LoadFromCommandList(ByVal scCommand As SqlCommand) As List(Of DbPcsPosProductOptionItem)
        Dim lstRecords As New List(Of DbPcsPosProductOptionItem)

        Using drReader As SqlDataReader = scCommand.ExecuteReader()
            Try
                While drReader.Read()
                    lstRecords.Add(New DbPcsPosProductOptionItem(drReader))
                End While
            Finally
                drReader.Close()
            End Try
        End Using

        Return lstRecords
    End Function

    ''' <summary>
    ''' Sets the SQL type explicitly instead of leaving SqlClient to infer it from the value.
    ''' </summary>
    Protected Shared Function CreateParam(ByVal strName As String, ByVal sdtType As SqlDbType, ByVal objValue As Object) As SqlParameter
        Return New SqlParameter(strName, sdtType) With {
            .Value = objValue
        }
    End Function

    Protected Shared Function CreateCount(ByVal astrWhere() As String, ByVal aspParams() As SqlParameter, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
        Dim strSQL As String = "SELECT COUNT(*)" & vbCrLf _
            & "FROM [PosProductOptionItems]"

        If astrWhere IsNot Nothing AndAlso astrWhere.Length > 0 Then
            strSQL &= vbCrLf & "WHERE (" & String.Join(")" & vbCrLf & "AND (", astrWhere) & ")"
        End If

        Dim scCount As New SqlCommand(strSQL, scConnection, stTransaction)
        scCount.CommandTimeout = SQLTIMEOUT

        If aspParams IsNot Nothing AndAlso aspParams.Length > 0 Then
            scCount.Parameters.AddRange(aspParams)
        End If

        Return scCount
    End Function

    Protected Shared Function CreateSelect(ByVal astrWhere() As String, ByVal aspParams() As SqlParameter, ByVal astrSort() As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
        Return CreateSelect(astrWhere, aspParams, astrSort, -1, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' A negative intLimit means no TOP; otherwise TOP is added, so 5 gives SELECT TOP (5) and 0
    ''' returns no rows. Sort items are joined with commas after ORDER BY; without them the server
    ''' picks the row order.
    ''' </summary>
    Protected Shared Function CreateSelect(ByVal astrWhere() As String, ByVal aspParams() As SqlParameter, ByVal astrSort() As String, ByVal intLimit As Integer, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
        Dim strSQL As String

        If intLimit < 0 Then
            strSQL = "SELECT "
        Else
            strSQL = "SELECT TOP (" & intLimit & ") "
        End If

        ' This column order is the one the positional reader constructor reads by index.
        strSQL = strSQL & "[PosProductOptionItemID], [PosProductOptionID], [PosProductOptionItemOrder], [PosProductOptionItemName], [ProductCode]" & vbCrLf _
            & "FROM [PosProductOptionItems]"

        If astrWhere IsNot Nothing AndAlso astrWhere.Length > 0 Then
            strSQL &= vbCrLf & "WHERE (" & String.Join(")" & vbCrLf & "AND (", astrWhere) & ")"
        End If

        If astrSort IsNot Nothing AndAlso astrSort.Length > 0 Then
            strSQL &= vbCrLf & "ORDER BY " & String.Join(", ", astrSort)
        End If

        Dim cmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)
        cmdSelect.CommandTimeout = SQLTIMEOUT

        If aspParams IsNot Nothing AndAlso aspParams.Length > 0 Then
            cmdSelect.Parameters.AddRange(aspParams)
        End If

        Return cmdSelect
    End Function

    Protected Shared Function CreateInsert(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
        Dim strSQL As String = "INSERT INTO [PosProductOptionItems] ([PosProductOptionItemID], [PosProductOptionID], [PosProductOptionItemOrder], [PosProductOptionItemName], [ProductCode])" & vbCrLf _
            & "VALUES (@PosProductOptionItemID, @PosProductOptionID, @PosProductOptionItemOrder, @PosProductOptionItemName, @ProductCode)"

        Dim scInsert As New SqlCommand(strSQL, scConnection, stTransaction) With {
            .CommandTimeout = SQLTIMEOUT
        }
        ' Parameters must keep this order, since SetParamsInsert sets them by index 0 to 4.
        scInsert.Parameters.Add("@PosProductOptionItemID", SqlDbType.UniqueIdentifier)
        scInsert.Parameters.Add("@PosProductOptionID", SqlDbType.UniqueIdentifier)
        scInsert.Parameters.Add("@PosProductOptionItemOrder", SqlDbType.Int)
        scInsert.Parameters.Add("@PosProductOptionItemName", SqlDbType.NVarChar)
        scInsert.Parameters.Add("@ProductCode", SqlDbType.VarChar)

        Return scInsert
    End Function

    Protected Shared Function CreateUpdate(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
        Dim strSQL As String = "UPDATE [PosProductOptionItems]" & vbCrLf _
            & "SET [PosProductOptionID] = @PosProductOptionID, [PosProductOptionItemOrder] = @PosProductOptionItemOrder, [PosProductOptionItemName] = @PosProductOptionItemName, [ProductCode] = @ProductCode" & vbCrLf _
            & "WHERE ([PosProductOptionItemID] = @PosProductOptionItemID)"

        Dim scUpdate As New SqlCommand(strSQL, scConnection, stTransaction) With {
            .CommandTimeout = SQLTIMEOUT
        }
        ' The key is added first to match index 0 in SetParamsUpdate, though it appears only in
        ' the WHERE clause.
        scUpdate.Parameters.Add("@PosProductOptionItemID", SqlDbType.UniqueIdentifier)
        scUpdate.Parameters.Add("@PosProductOptionID", SqlDbType.UniqueIdentifier)
        scUpdate.Parameters.Add("@PosProductOptionItemOrder", SqlDbType.Int)
        scUpdate.Parameters.Add("@PosProductOptionItemName", SqlDbType.NVarChar)
        scUpdate.Parameters.Add("@ProductCode", SqlDbType.VarChar)

        Return scUpdate
    End Function

    Protected Shared Function CreateDelete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
        Dim strSQL As String = "DELETE FROM [PosProductOptionItems]" & vbCrLf _
            & "WHERE [PosProductOptionItemID] = @PosProductOptionItemID"

        Dim scDelete As New SqlCommand(strSQL, scConnection, stTransaction) With {
            .CommandTimeout = SQLTIMEOUT
        }
        scDelete.Parameters.Add("@PosProductOptionItemID", SqlDbType.UniqueIdentifier)

        Return scDelete
    End Function

    Protected Shared Function CreateBulkMerge(ByVal blnInsert As Boolean, ByVal blnUpdate As Boolean, ByVal blnDelete As Boolean, ByVal astrPartitionFields As String(), ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
        Dim strSQL As String = "DECLARE @Output TABLE([__Action__] NVARCHAR(10), [__RecordIndex__] BIGINT);" & vbCrLf _
            & "MERGE INTO [PosProductOptionItems] AS d" & vbCrLf _
            & "USING [#Source] AS s" & vbCrLf _
            & "ON (((d.[PosProductOptionItemID] IS NOT NULL AND s.[PosProductOptionItemID] IS NOT NULL AND d.[PosProductOptionItemID] = s.[PosProductOptionItemID]) OR (d.[PosProductOptionItemID] IS NULL AND s.[PosProductOptionItemID] IS NULL)))" & vbCrLf

        If astrPartitionFields IsNot Nothing AndAlso astrPartitionFields.Length > 0 Then
            strSQL &= "AND (" & String.Join(") AND (", astrPartitionFields.Select(Function(strField) "d." & EscapeSqlName(strField) & " = s." & EscapeSqlName(strField)).ToArray()) & ")" & vbCrLf
        End If

        If blnInsert Then
            strSQL &= "WHEN NOT MATCHED BY TARGET" & vbCrLf
            strSQL &= "    THEN INSERT ([PosProductOptionItemID], [PosProductOptionID], [PosProductOptionItemOrder], [PosProductOptionItemName], [ProductCode])" & vbCrLf
            strSQL &= "    VALUES (s.[PosProductOptionItemID], s.[PosProductOptionID], s.[PosProductOptionItemOrder], s.[PosProductOptionItemName], s.[ProductCode])" & vbCrLf
        End If

        ' Without partition fields this deletes every table row absent from #Source, which is how
        ' Sync removes rows missing from its list.
        If blnDelete Then
            If astrPartitionFields IsNot Nothing AndAlso astrPartitionFields.Length > 0 Then
                strSQL &= "WHEN NOT MATCHED BY SOURCE AND (" & String.Join(") AND (", astrPartitionFields.Select(Function(strField) "d." & EscapeSqlName(strField) & " = @" & strField).ToArray()) & ")" & vbCrLf
            Else
                strSQL &= "WHEN NOT MATCHED BY SOURCE" & vbCrLf
            End If

            strSQL &= "    THEN DELETE" & vbCrLf
        End If

        ' Only matched rows flagged 1 in __MODIFIED__ are updated; unflagged matches are left
        ' alone and produce no output row.
        If blnUpdate Then
            strSQL &= "WHEN MATCHED AND " & EscapeSqlName(BULK_MERGE_MODIFIED_FLAG_FIELD) & " = 1" & vbCrLf
            strSQL &= "    THEN UPDATE SET d.[PosProductOptionID] = s.[PosProductOptionID], d.[PosProductOptionItemOrder] = s.[PosProductOptionItemOrder], d.[PosProductOptionItemName] = s.[PosProductOptionItemName], d.[ProductCode] = s.[ProductCode]" & vbCrLf
        End If

        ' A deleted row has no source row, so its __RecordIndex__ is NULL; ProcessMerge reads only
        ' the action.
        strSQL &= "OUTPUT $action, s.[__RecordIndex__] INTO @Output;" & vbCrLf
        strSQL &= "SELECT * FROM @Output"

        Return New SqlCommand(strSQL, scConnection, stTransaction) With {
            .CommandTimeout = SQLTIMEOUT
        }
    End Function

    ''' <summary>
    ''' Uses the same key match as the MERGE, including NULL matching NULL, and removes each joined
    ''' target row.
    ''' </summary>
    Protected Shared Function CreateBulkDelete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
        Dim strSQL As String = "DELETE d" & vbCrLf _
            & "FROM [PosProductOptionItems] d" & vbCrLf _
            & "INNER JOIN [#Source] s ON (((d.[PosProductOptionItemID] IS NOT NULL AND s.[PosProductOptionItemID] IS NOT NULL AND d.[PosProductOptionItemID] = s.[PosProductOptionItemID]) OR (d.[PosProductOptionItemID] IS NULL AND s.[PosProductOptionItemID] IS NULL)))"

        Return New SqlCommand(strSQL, scConnection, stTransaction) With {
            .CommandTimeout = SQLTIMEOUT
        }
    End Function

    ''' <summary>
    ''' Brackets a name and doubles any closing bracket, e.g. a]b becomes [a]]b].
    ''' </summary>
    Protected Shared Function EscapeSqlName(ByVal strName As String) As String
        Return "[" & strName.Replace("]", "]]") & "]"
    End Function

End Class
