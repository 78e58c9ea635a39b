''' <summary>
''' One column pair of a foreign key: the column of the child table and the column it points at in
''' the referenced table. A schema file holds it as a Reference element of its ForeignKey.
''' </summary>
Public Class ForeignKeyReference
    Public Property ChildColumn As String
    Public Property ReferencedColumn As String

    Public Sub New()
    End Sub

    Public Sub New(ByVal strChildColumn As String, ByVal strReferencedColumn As String)
        Me.ChildColumn = strChildColumn
        Me.ReferencedColumn = strReferencedColumn
    End Sub

    Friend Function Save(ByVal xdDocument As Xml.XmlDocument) As Xml.XmlElement
        Dim xeElement = xdDocument.CreateElement("Reference")
        xeElement.SetAttribute("child", Me.ChildColumn)
        xeElement.SetAttribute("referenced", Me.ReferencedColumn)
        Return xeElement
    End Function

    ''' <summary>
    ''' Attribute names are matched case-insensitively, as everywhere else in the schema file.
    ''' </summary>
    Friend Shared Function Load(ByVal xnNode As Xml.XmlNode) As ForeignKeyReference
        Dim fkrResult As New ForeignKeyReference
        For Each xaAttribute As Xml.XmlAttribute In xnNode.Attributes
            If xaAttribute.Name.ToLower = "child" Then
                fkrResult.ChildColumn = xaAttribute.Value
            ElseIf xaAttribute.Name.ToLower = "referenced" Then
                fkrResult.ReferencedColumn = xaAttribute.Value
            End If
        Next
        Return fkrResult
    End Function

    Public Overrides Function ToString() As String
        Return Me.ChildColumn & "->" & Me.ReferencedColumn
    End Function
End Class
