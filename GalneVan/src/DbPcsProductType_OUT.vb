' Supplies the Task-based form of GetWasteProductType, building the same query and loading its
' first row.
Imports System
Imports System.Data.SqlClient
Imports System.Threading.Tasks

Partial Public Class DbPcsProductType

#Region " Class Interface "

	

	''' <summary>
	''' Returns Nothing when no active description contains waste; NULL sub-op flags sort as 0.
	''' </summary>
	Public Shared Async Function GetWasteProductTypeAsync(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of DbPcsProductType)

		Dim strStatement As String = "SELECT TOP 1 " + String.Join(", ", EscapedSelectFields) + vbCrLf +
									 "FROM [ProductType]" + vbCrLf +
									 "WHERE [fldProductTypeDescription] LIKE '%waste%'" + vbCrLf +
									 "AND [fldProductTypeActive] = 1" + vbCrLf +
									 "ORDER BY ISNULL([fldProductTypeIsSubOp], 0) DESC"

		Using scCommand As New SqlClient.SqlCommand(strStatement, scConnection, stTransaction)

			Return Await DbPcsProductType.LoadFromCommandAsync(scCommand)

		End Using

	End Function

#End Region

End Class
