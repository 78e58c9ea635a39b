Imports System.Data.SqlClient

''' <summary>
''' One column of a table: a Column element of a schema file, or a row of sys.columns.
''' FieldType is the lower-case SQL Server type name. FieldTypeParam1 is the length, precision or
''' scale (-1 for MAX), and FieldTypeParam2 the scale of a decimal or numeric; types that take no
''' parameter leave both empty. DefaultValue is the default's expression without the enclosing
''' DEFAULT ( ), or Nothing when the column has no default.
''' </summary>
Public Class Column
    Public Property FieldName As String
    Public Property FieldType As String
    Public Property FieldTypeParam1 As Integer?
    Public Property FieldTypeParam2 As Integer?
    Public Property DefaultValue As String
    ''' <summary>
    ''' Read from the database only; a schema file does not carry it.
    ''' </summary>
    Public Property DefaultValueConstraintName As String
    Public Property IsNullable As Boolean
    Public Property IsIdentity As Boolean

    ''' <summary>
    ''' Layout: &lt;Column name="ID" type="bigint" param1="" param2="" nullable="0" identity="1"
    ''' default=""/&gt;, where param1, param2 and default are written only when they are set.
    ''' </summary>
    Friend Function Save(ByVal xdDocument As Xml.XmlDocument) As Xml.XmlElement
        Dim xeElement = xdDocument.CreateElement("Column")
        xeElement.SetAttribute("name", Me.FieldName)
        xeElement.SetAttribute("type", Me.FieldType)
        If Me.FieldTypeParam1.HasValue Then xeElement.SetAttribute("param1", Me.FieldTypeParam1.Value.ToString())
        If Me.FieldTypeParam2.HasValue Then xeElement.SetAttribute("param2", Me.FieldTypeParam2.Value.ToString())
        xeElement.SetAttribute("nullable", If(Me.IsNullable, "1", "0"))
        xeElement.SetAttribute("identity", If(Me.IsIdentity, "1", "0"))
        If Me.DefaultValue IsNot Nothing Then xeElement.SetAttribute("default", Me.DefaultValue)
        Return xeElement
    End Function

    ''' <summary>
    ''' Attribute names are matched case-insensitively. A missing nullable or identity attribute
    ''' means False; a missing param or default leaves it empty.
    ''' </summary>
    Friend Shared Function Load(ByVal xnNode As Xml.XmlNode) As Column
        Dim cResult As New Column
        For Each xaAttribute As Xml.XmlAttribute In xnNode.Attributes
            Select Case xaAttribute.Name.ToLower
                Case "name" : cResult.FieldName = xaAttribute.Value
                Case "type" : cResult.FieldType = xaAttribute.Value.ToLower
                Case "param1" : cResult.FieldTypeParam1 = Integer.Parse(xaAttribute.Value)
                Case "param2" : cResult.FieldTypeParam2 = Integer.Parse(xaAttribute.Value)
                Case "nullable" : cResult.IsNullable = xaAttribute.Value = "1"
                Case "identity" : cResult.IsIdentity = xaAttribute.Value = "1"
                Case "default" : cResult.DefaultValue = xaAttribute.Value
            End Select
        Next
        Return cResult
    End Function

    ''' <summary>
    ''' Every column of every user table, keyed by the lower-cased table name, each table's columns
    ''' in column_id order.
    ''' </summary>
    Friend Shared Function LoadAllForDatabase(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Lookup(Of String, Column)
        Dim lstColumns As New List(Of KeyValuePair(Of String, Column))
        Dim strQuery = "SELECT t.[name], c.[name], TYPE_NAME(c.[user_type_id]), c.[max_length], c.[precision], c.[scale], c.[is_nullable], c.[is_identity]," & vbNewLine &
"OBJECT_DEFINITION(c.[default_object_id]), OBJECT_NAME(c.[default_object_id])" & vbNewLine &
"FROM sys.columns c" & vbNewLine &
"INNER JOIN sys.objects t ON t.[object_id] = c.[object_id]" & vbNewLine &
"WHERE t.[type] = 'U'" & vbNewLine &
"ORDER BY c.[object_id], c.[column_id]"

        Using scCommand As New SqlCommand(strQuery, scConnection, stTransaction)
            scCommand.CommandTimeout = BUILD_COMMAND_TIMEOUT
            Using srReader As SqlDataReader = scCommand.ExecuteReader()
                Do While srReader.Read()
                    Dim cColumn As New Column
                    cColumn.FieldName = srReader(1)
                    cColumn.FieldType = CStr(srReader(2)).ToLower
                    cColumn.IsNullable = srReader(6)
                    cColumn.IsIdentity = srReader(7)

                    Select Case GetColumnTypeParams(cColumn.FieldType)
                        Case TypeParams.Size
                            ' max_length is in bytes, so a Unicode type's length is half of it.
                            cColumn.FieldTypeParam1 = CInt(srReader(3))
                            If cColumn.FieldTypeParam1 <> -1 AndAlso (cColumn.FieldType = "nchar" OrElse cColumn.FieldType = "nvarchar") Then
                                cColumn.FieldTypeParam1 \= 2
                            End If
                        Case TypeParams.Precision
                            cColumn.FieldTypeParam1 = CInt(srReader(4))
                        Case TypeParams.Scale
                            cColumn.FieldTypeParam1 = CInt(srReader(5))
                        Case TypeParams.PrecisionScale
                            cColumn.FieldTypeParam1 = CInt(srReader(4))
                            cColumn.FieldTypeParam2 = CInt(srReader(5))
                    End Select

                    If Not srReader.IsDBNull(8) Then
                        ' SQL Server keeps a default as "(expression)"; the outer brackets are
                        ' the ones that Sql adds back with DEFAULT ( ).
                        Dim strDefault As String = srReader(8)
                        If strDefault.StartsWith("(") AndAlso strDefault.EndsWith(")") Then strDefault = strDefault.Substring(1, strDefault.Length - 2)
                        cColumn.DefaultValue = strDefault
                        cColumn.DefaultValueConstraintName = If(srReader.IsDBNull(9), Nothing, CStr(srReader(9)))
                    End If

                    lstColumns.Add(New KeyValuePair(Of String, Column)(CStr(srReader(0)).ToLower, cColumn))
                Loop
                srReader.Close()
            End Using
        End Using

        Return lstColumns.ToLookup(Function(x) x.Key, Function(x) x.Value)
    End Function

    ''' <summary>
    ''' Compares the definition: name, type, parameters, default, nullability and identity, all
    ''' ordinally. The default constraint's name is not part of it.
    ''' </summary>
    Public Overrides Function Equals(obj As Object) As Boolean
        Dim cObject = TryCast(obj, Column)
        If cObject Is Nothing Then Return False
        Return Equals(Me.FieldName, cObject.FieldName) AndAlso Equals(Me.FieldType, cObject.FieldType) AndAlso
            Equals(Me.FieldTypeParam1, cObject.FieldTypeParam1) AndAlso Equals(Me.FieldTypeParam2, cObject.FieldTypeParam2) AndAlso
            Equals(Me.DefaultValue, cObject.DefaultValue) AndAlso Me.IsNullable = cObject.IsNullable AndAlso Me.IsIdentity = cObject.IsIdentity
    End Function
End Class
