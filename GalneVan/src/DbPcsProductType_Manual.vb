' Adds product-type lookups on top of the CRUD partial: all active types, and the single active
' type whose description contains sold or waste, in blocking and Task forms. Each reuses the
' positional loaders, so its select list comes from CreateSelect or EscapedSelectFields, in the
' order those loaders read.
Imports System
Imports System.Data.SqlClient
Imports System.Linq.Enumerable
Imports System.Collections.Generic
Imports System.Threading.Tasks

Partial Public Class DbPcsProductType

#Region " Class Interface "

	''' <summary>
	''' The active filter is a literal condition with no parameters. The list is empty when no type
	''' is active.
	''' </summary>
	Public Shared Function LoadAllActive(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As List(Of DbPcsProductType)
		Using scSelect As SqlCommand = DbPcsProductType.CreateSelect(New String() {"[fldProductTypeActive] = 1"}, Nothing, Nothing, scConnection, stTransaction)
			Return LoadFromCommandList(scSelect)
		End Using
	End Function

	''' <summary>
	''' Matches an active type whose description contains sold anywhere; the column collation
	''' decides case sensitivity. Returns Nothing when none match. The command keeps SqlCommand's
	''' default timeout. Among rows with equal sub-op values, TOP 1 may pick any of them.
	''' </summary>
	Public Shared Function GetSoldProductType(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As DbPcsProductType

		Dim strStatement As String = "SELECT TOP 1 " + String.Join(", ", EscapedSelectFields) + vbCrLf +
									 "FROM [ProductType]" + vbCrLf +
									 "WHERE [fldProductTypeDescription] LIKE '%sold%'" + vbCrLf +
									 "AND [fldProductTypeActive] = 1" + vbCrLf +
									 "ORDER BY ISNULL([fldProductTypeIsSubOp], 0) ASC" ' Should give us the first sold which is not a sub OP

		Using scCommand As New SqlClient.SqlCommand(strStatement, scConnection, stTransaction)

			Return DbPcsProductType.LoadFromCommand(scCommand)

		End Using

	End Function

	''' <summary>
	''' ISNULL sorts a NULL sub-op flag as 0, so in descending order rows flagged 1 come before rows
	''' with 0 or NULL.
	''' </summary>
	Public Shared Function GetWasteProductType(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As DbPcsProductType

		Dim strStatement As String = "SELECT TOP 1 " + String.Join(", ", EscapedSelectFields) + vbCrLf +
									 "FROM [ProductType]" + vbCrLf +
									 "WHERE [fldProductTypeDescription] LIKE '%waste%'" + vbCrLf +
									 "AND [fldProductTypeActive] = 1" + vbCrLf +
									 "ORDER BY ISNULL([fldProductTypeIsSubOp], 0) DESC" ' Sub OP waste types come first

		Using scCommand As New SqlClient.SqlCommand(strStatement, scConnection, stTransaction)

			Return DbPcsProductType.LoadFromCommand(scCommand)

		End Using

	End Function

	''' <summary>
	''' Same query as GetSoldProductType, awaited through LoadFromCommandAsync.
	''' </summary>
	Public Shared Async Function GetSoldProductTypeAsync(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of DbPcsProductType)

		Dim strStatement As String = "SELECT TOP 1 " + String.Join(", ", EscapedSelectFields) + vbCrLf +
									 "FROM [ProductType]" + vbCrLf +
									 "WHERE [fldProductTypeDescription] LIKE '%sold%'" + vbCrLf +
									 "AND [fldProductTypeActive] = 1" + vbCrLf +
									 "ORDER BY ISNULL([fldProductTypeIsSubOp], 0) ASC"

		Using scCommand As New SqlClient.SqlCommand(strStatement, scConnection, stTransaction)

			Return Await DbPcsProductType.LoadFromCommandAsync(scCommand)

		End Using

	End Function

#End Region


End Class
