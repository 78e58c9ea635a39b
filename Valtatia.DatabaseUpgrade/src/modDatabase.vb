' Holds shared definitions for the upgrade's SQL work: the command timeout, the index description
' that SchemaCache fills, and helpers that escape table names for bracketed identifiers and quoted
' literals. It also provides a user-table listing and a map from SQL Server type names to the
' parameters their declarations take.
Imports System.Data.SqlClient

Module modDatabase
''' <summary>
''' In seconds, as SqlCommand.CommandTimeout expects.
''' </summary>
Friend Const BUILD_COMMAND_TIMEOUT As Integer = 15

''' <summary>
''' Tells which parameters a column type's declaration carries. For instance, nvarchar(50) has a
''' Size, and decimal(18,2) has a precision and a scale.
''' </summary>
Friend Enum TypeParams
	None = 0
	Size = 1
	Precision = 2
	Scale = 3
	PrecisionScale = 4
End Enum

Friend Class IndexDesc
	Public TableName As String
	Public TableID As Integer
	Public IndexID As Integer
	Public Name As String
	Public IsUnique As Boolean
	''' <summary>
	''' Key column names in key order. The list is assigned once in the constructor, and the loader
	''' appends to it.
	''' </summary>
	Public ReadOnly Columns As List(Of String)

	Public Sub New()
		Columns = New List(Of String)
	End Sub
End Class

''' <summary>
''' Doubles each closing bracket so the name can be wrapped in [ ]. For example, a]b becomes a]]b
''' and is written as [a]]b]. The enclosing brackets are not added here.
''' </summary>
Friend Function EscapeTableName(strTableName As String) As String
	Return strTableName.Replace("]", "]]")
End Function

''' <summary>
''' Doubles single quotes for use inside a '...' literal, so O'Neil becomes O''Neil.
''' </summary>
Friend Function EscapeTableNameForQuotedString(strTableName As String) As String
	Return strTableName.Replace("'", "''")
End Function

Friend Function GetListOfTables(scConnection As SqlConnection, stTransaction As SqlTransaction) As List(Of String)
	Dim objList As New List(Of String)
	Dim strSQL As String = "SELECT [name] FROM [sysobjects] WHERE [xtype]='U' ORDER BY [name]"
	Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
		scCommand.CommandTimeout = BUILD_COMMAND_TIMEOUT
		Using drReader As SqlDataReader = scCommand.ExecuteReader()
			Do While drReader.Read()
				objList.Add(drReader(0))
			Loop
			drReader.Close()
		End Using
	End Using

	Return objList
End Function

''' <summary>
''' Matches case-insensitively through ToLower, so DECIMAL gives PrecisionScale. Any name not
''' listed, including user-defined types, falls through to None.
''' </summary>
Friend Function GetColumnTypeParams(strDataType As String) As TypeParams
	Dim strDataTypeLower As String = strDataType.ToLower()
	Select Case strDataTypeLower
		Case "bigint"
			Return TypeParams.None
		Case "binary"
			Return TypeParams.Size
		Case "bit"
			Return TypeParams.None
		Case "char"
			Return TypeParams.Size
		Case "date"
			Return TypeParams.None
		Case "datetime"
			Return TypeParams.None
		Case "datetime2"
			Return TypeParams.Scale
		Case "datetimeoffset"
			Return TypeParams.Scale
		Case "decimal"
			Return TypeParams.PrecisionScale
		Case "float"
			Return TypeParams.None
		Case "geography"
			Return TypeParams.None
		Case "geometry"
			Return TypeParams.None
		Case "hierarchyid"
			Return TypeParams.None
		Case "image"
			Return TypeParams.None
		Case "int"
			Return TypeParams.None
		Case "money"
			Return TypeParams.None
		Case "nchar"
			Return TypeParams.Size
		Case "ntext"
			Return TypeParams.None
		Case "numeric"
			Return TypeParams.PrecisionScale
		Case "nvarchar"
			Return TypeParams.Size
		Case "real"
			Return TypeParams.None
		Case "smalldatetime"
			Return TypeParams.None
		Case "smallint"
			Return TypeParams.None
		Case "smallmoney"
			Return TypeParams.None
		Case "sql_variant"
			Return TypeParams.None
		Case "text"
			Return TypeParams.None
		Case "time"
			Return TypeParams.Scale
		Case "timestamp"
			Return TypeParams.None
		Case "tinyint"
			Return TypeParams.None
		Case "uniqueidentifier"
			Return TypeParams.None
		Case "varbinary"
			Return TypeParams.Size
		Case "varchar"
			Return TypeParams.Size
		Case "xml"
			Return TypeParams.None
	End Select

	Return TypeParams.None
End Function

End Module
