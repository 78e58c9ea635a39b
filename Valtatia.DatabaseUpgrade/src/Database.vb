''' <summary>
''' Models a database schema as tables with columns, primary keys, indexes and foreign keys, and
''' turns it into an XML document and back. Database.Save creates the document and each Table, Index
''' and ForeignKey appends its own element to it. The matching Load methods walk child elements and
''' skip any node that is not an expected element; "Tables" must match exactly, while other names
''' are compared after lowering. ForeignKey can also read every enabled foreign key from SQL Server
''' catalog views in one query, grouped by table name. The Equals overrides compare lists position
''' by position, so element order matters.
''' </summary>
Public Class ForeignKey
    Public Property Name As String
    Public Property ReferencedTableName As String
    Public Property DeleteAction As CascadeAction
    Public Property UpdateAction As CascadeAction
    ''' <summary>
    ''' Filled in document or row order; Save writes one child element per entry and Load adds one
    ''' entry per "reference" element.
    ''' </summary>
    Public ReadOnly Property References As New List(Of ForeignKeyReference)

    ''' <summary>
    ''' Set by the private constructor used for database reads and by Load. Save never writes it,
    ''' because the enclosing Table element carries the table name.
    ''' </summary>
    Private Property TableName As String

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Called only from LoadAllForDatabase, which passes the table name taken straight from the
    ''' catalog row.
    ''' </summary>
    Private Sub New(ByVal strTableName As String, ByVal strName As String, ByVal strReferencedTablName As String, ByVal caDeleteAction As CascadeAction, ByVal caUpdateAction As CascadeAction)
        MyBase.New()

        Me.TableName = strTableName
        Me.Name = strName
        Me.ReferencedTableName = strReferencedTablName
        Me.DeleteAction = caDeleteAction
        Me.UpdateAction = caUpdateAction
    End Sub

    ''' <summary>
    ''' Enum values are written by name through ToString so that Load can parse them back with
    ''' Enum.Parse.
    ''' </summary>
    Friend Function Save(ByVal xdDocument As Xml.XmlDocument) As Xml.XmlElement
        Dim xeElement = xdDocument.CreateElement("ForeignKey")

        Dim xaAttribute = xdDocument.CreateAttribute("name")
        xaAttribute.Value = Me.Name
        xeElement.Attributes.Append(xaAttribute)

        xaAttribute = xdDocument.CreateAttribute("referenced")
        xaAttribute.Value = Me.ReferencedTableName
        xeElement.Attributes.Append(xaAttribute)

        xaAttribute = xdDocument.CreateAttribute("delete")
        xaAttribute.Value = Me.DeleteAction.ToString
        xeElement.Attributes.Append(xaAttribute)

        xaAttribute = xdDocument.CreateAttribute("update")
        xaAttribute.Value = Me.UpdateAction.ToString
        xeElement.Attributes.Append(xaAttribute)

        ' Each reference builds its element from the same document, which is required for
        ' AppendChild to accept it.
        For Each fkrReference In Me.References
            xeElement.AppendChild(fkrReference.Save(xdDocument))
        Next

        Return (xeElement)
    End Function

    Public Overrides Function ToString() As String
        ' String.Join calls ToString on each reference. Update is printed before delete, the
        ' reverse of the property order.
        Return String.Format("{0}: {1}->{2} ({3}), Update={4}, Delete={5}", Name, TableName, ReferencedTableName, String.Join(",", Me.References), UpdateAction, DeleteAction)
    End Function


    ''' <summary>
    ''' Attribute names are compared after lowering, so "Name" and "NAME" both match, and unknown
    ''' attributes are ignored. A missing attribute leaves the string Nothing or the action at the
    ''' enum default. The table name comes from the caller because the element does not hold it.
    ''' </summary>
    Friend Shared Function Load(ByVal xeElement As Xml.XmlElement, ByVal strTableName As String) As ForeignKey
        Dim fkResult As New ForeignKey
        fkResult.TableName = strTableName

        'config:
        For Each xaAttribute As Xml.XmlAttribute In xeElement.Attributes
            If xaAttribute.Name.ToLower = "name" Then
                fkResult.Name = xaAttribute.Value
            ElseIf xaAttribute.Name.ToLower = "referenced" Then
                fkResult.ReferencedTableName = xaAttribute.Value
            ElseIf xaAttribute.Name.ToLower = "delete" Then
                ' ignoreCase True accepts any casing of a member name, but a value that names no
                ' CascadeAction member makes Enum.Parse throw, which aborts the whole load.
                fkResult.DeleteAction = System.Enum.Parse(GetType(CascadeAction), xaAttribute.Value, True)
            ElseIf xaAttribute.Name.ToLower = "update" Then
                fkResult.UpdateAction = System.Enum.Parse(GetType(CascadeAction), xaAttribute.Value, True)
            End If
        Next

        'references:
        For Each xnNode As Xml.XmlNode In xeElement.ChildNodes
            ' Whitespace and comment nodes are skipped, so indented XML loads the same as compact
            ' XML.
            If TypeOf xnNode Is Xml.XmlElement Then
                If xnNode.Name.ToLower = "reference" Then
                    fkResult.References.Add(ForeignKeyReference.Load(xnNode))
                End If
            End If
        Next

        Return fkResult
    End Function

    ''' <summary>
    ''' Retourne un dictionnaire contenant toutes les clés étrangères
    ''' </summary>
    Friend Shared Function LoadAllForDatabase(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As Lookup(Of String, ForeignKey)
        ' Collects the keys as a flat list, which is turned into the lookup only at the end.
        Dim FKLookup As New List(Of ForeignKey)

        ' Returns one row per column pair of each key, and disabled keys are left out. ORDER BY
        ' object_id keeps the rows of one constraint next to each other, which the grouping loop
        ' below relies on. Without it, a key whose rows were split would be created twice.
        Dim strQuery = "SELECT OBJECT_NAME(fk.parent_object_id), fk.[object_id], fk.[name], OBJECT_NAME(fk.[referenced_object_id]), fk.[delete_referential_action], fk.[update_referential_action]," & vbNewLine &
"COL_NAME(fkc.[parent_object_id], fkc.[parent_column_id]), COL_NAME(fkc.[referenced_object_id], fkc.[referenced_column_id])" & vbNewLine &
"FROM [sys].[foreign_keys] fk" & vbNewLine &
"LEFT JOIN [sys].[foreign_key_columns] fkc ON fkc.[constraint_object_id] = fk.[object_id]" & vbNewLine &
"WHERE fk.[type] = 'F'" & vbNewLine &
"AND fk.[is_disabled] = 0" & vbNewLine &
"ORDER BY fk.[object_id]"

        ' Sentinel compared against the first row's object id so that the first row opens a new
        ' key. oCurrentFK stays Nothing until then.
        Dim iID As Integer = -1
        Dim oCurrentFK As ForeignKey = Nothing

        Using scCommand As New SqlClient.SqlCommand(strQuery, scConnection, stTransaction)
            scCommand.CommandTimeout = BUILD_COMMAND_TIMEOUT

            Using srReader As SqlClient.SqlDataReader = scCommand.ExecuteReader
                Try
                    Do While (srReader.Read)
                        ' A change of object id means a new constraint. For example, rows with ids
                        ' 10, 10 and 12 give two keys, the first with two references and the
                        ' second with one.
                        If srReader(1) <> iID Then
                            iID = srReader(1)

                            ' A key is only complete when the next one starts, so each finished
                            ' key is added here and the last one at the end of the loop.
                            If oCurrentFK IsNot Nothing Then FKLookup.Add(oCurrentFK)

                            ' Columns 4 and 5 are the delete and update referential actions,
                            ' passed in the order the constructor expects.
                            oCurrentFK = New ForeignKey(srReader(0), srReader(2), srReader(3), srReader(4), srReader(5))
                        End If

                        ' Runs for every row, including the row that opened the key, so each
                        ' column pair becomes exactly one reference.
                        oCurrentFK.References.Add(New ForeignKeyReference(srReader(6), srReader(7)))
                    Loop

                    ' Adds the final group. When the query returns no rows, nothing is added and
                    ' the lookup is empty.
                    If oCurrentFK IsNot Nothing Then FKLookup.Add(oCurrentFK)
                Finally
                    ' The reader is closed even when building a key throws, before the Using
                    ' blocks dispose the reader and the command.
                    srReader.Close()
                End Try
            End Using
        End Using

        ' Keys are lowercased so callers can look up a table's foreign keys regardless of case. A
        ' Lookup returns an empty sequence for a table that has none.
        Return (FKLookup.ToLookup(Function(x) x.TableName.ToLower))
    End Function
End Class

''' <summary>
''' Classe représentant un sous-ensemble de la base de données. Utilisé pour la mise à jour et la sauvegarde de la DB en XML.
''' </summary>
Public Class Database

    ''' <summary>
    ''' The order of this list is kept by Save and Load and matters to Equals.
    ''' </summary>
    Public Tables As New List(Of Table)

    ''' <summary>
    ''' Builds a new document on each call. The root always holds a Tables element, even when the
    ''' list is empty.
    ''' </summary>
    Friend Function Save() As System.Xml.XmlDocument
        Dim xdDocument As New Xml.XmlDocument

        Dim xeRoot As Xml.XmlElement = xdDocument.CreateElement("Database")

        Dim xeTables = xdDocument.CreateElement("Tables")
        For Each tTable In Me.Tables
            xeTables.AppendChild(tTable.Save(xdDocument))
        Next
        xeRoot.AppendChild(xeTables)

        xdDocument.AppendChild(xeRoot)

        Return (xdDocument)
    End Function

    ''' <summary>
    ''' Requires a document with a root element. Only a child named exactly "Tables" is read, while
    ''' its "table" children are matched in any case.
    ''' </summary>
    Friend Shared Function Load(ByVal xdDocument As Xml.XmlDocument) As Database
        Dim dbDatabase As New Database

        For Each xnNode As Xml.XmlNode In xdDocument.DocumentElement.ChildNodes
            If TypeOf xnNode Is Xml.XmlElement AndAlso xnNode.Name = "Tables" Then
                For Each xnTableNode As Xml.XmlNode In xnNode.ChildNodes
                    If TypeOf xnTableNode Is Xml.XmlElement AndAlso xnTableNode.Name.ToLower = "table" Then
                        ' The TypeOf check above guarantees the node can be passed where
                        ' Table.Load expects an XmlElement.
                        dbDatabase.Tables.Add(Table.Load(xnTableNode))
                    End If
                Next
            End If
        Next

        Return (dbDatabase)
    End Function

    ''' <summary>
    ''' Retourne la table ayant le nom spécifié (si elle existe)
    ''' </summary>
    Public Function GetTable(ByVal strTableName As String) As Table
        ' Linear scan with an ordinal case-insensitive match, so "customers" finds "Customers".
        ' When names are duplicated, the first match wins, and Nothing is returned when no table
        ' matches.
        For Each tTable In Me.Tables
            If tTable.TableName.Equals(strTableName, StringComparison.OrdinalIgnoreCase) Then Return (tTable)
        Next

        Return (Nothing)
    End Function

    Public Overrides Function Equals(obj As Object) As Boolean
        Dim dbObject = TryCast(obj, Database)

        If dbObject Is Nothing Then
            Return (False)
        ElseIf Me.Tables Is Nothing OrElse dbObject.Tables Is Nothing OrElse Me.Tables.Count <> dbObject.Tables.Count Then
            Return (False)
        Else
            ' Compares tables by position, so the same tables in a different order count as
            ' different.
            For iIt = 0 To Me.Tables.Count - 1
                If Not Me.Tables(iIt).Equals(dbObject.Tables(iIt)) Then Return (False)
            Next

            Return (True)
        End If
    End Function
End Class

Public Class Index
    Public IndexName As String
    Public Columns As New List(Of String)
    Public IsUnique As Boolean

    ''' <summary>
    ''' Matches column names ordinally, ignoring case, unlike Equals, which compares them exactly.
    ''' </summary>
    Friend Function HasColumn(ByVal strColumnName As String) As Boolean
        For Each strColumn In Me.Columns
            If strColumn.Equals(strColumnName, StringComparison.OrdinalIgnoreCase) Then Return (True)
        Next

        Return (False)
    End Function

    ''' <summary>
    ''' Writes Unique as "1" or "0". The Columns element is always written, even when it is empty.
    ''' </summary>
    Friend Function Save(ByVal xdDocument As Xml.XmlDocument) As Xml.XmlElement
        Dim xeResult = xdDocument.CreateElement("Index")

        xeResult.Attributes.Append(CreateAttribute(xdDocument, "Name", Me.IndexName))
        xeResult.Attributes.Append(CreateAttribute(xdDocument, "Unique", If(Me.IsUnique, "1", "0")))

        Dim xeColumns = xdDocument.CreateElement("Columns")
        For Each strColumn In Me.Columns
            xeColumns.AppendChild(CreateElement(xdDocument, "Column", strColumn))
        Next
        xeResult.AppendChild(xeColumns)

        Return (xeResult)
    End Function

    Friend Shared Function Load(ByVal xeElement As Xml.XmlElement) As Index
        Dim iResult As New Index

        'attributes:
        For Each xaAttribute As Xml.XmlAttribute In xeElement.Attributes
            If xaAttribute.Name.ToLower = "name" Then
                iResult.IndexName = xaAttribute.Value
            ElseIf xaAttribute.Name.ToLower = "unique" Then
                ' Only the exact text "1" gives True, so "true" or "yes" load as a non-unique
                ' index.
                iResult.IsUnique = xaAttribute.Value = "1"
            End If
        Next

        'columns:
        For Each xnColumnNode As Xml.XmlNode In xeElement.ChildNodes
            If TypeOf xnColumnNode Is Xml.XmlElement AndAlso xnColumnNode.Name.ToLower = "columns" Then
                For Each xnColumn As Xml.XmlNode In xnColumnNode.ChildNodes
                    If TypeOf xnColumn Is Xml.XmlElement AndAlso xnColumn.Name.ToLower = "column" Then
                        ' InnerText takes the element's text, which is the column name Save wrote
                        ' as a text node.
                        iResult.Columns.Add(xnColumn.InnerText)
                    End If
                Next
            End If
        Next

        Return (iResult)
    End Function

    Private Function CreateAttribute(ByVal xdDocument As Xml.XmlDocument, ByVal strName As String, ByVal strValue As String) As Xml.XmlAttribute
        Dim xaAttribute = xdDocument.CreateAttribute(strName)
        xaAttribute.Value = strValue

        Return (xaAttribute)
    End Function

    Private Function CreateElement(ByVal xdDocument As Xml.XmlDocument, ByVal strName As String, ByVal strValue As String) As Xml.XmlElement
        Dim xeElement = xdDocument.CreateElement(strName)
        xeElement.AppendChild(xdDocument.CreateTextNode(strValue))

        Return (xeElement)
    End Function

    Public Overrides Function ToString() As String
        Return (Me.IndexName & " (" & String.Join(", ", Me.Columns.ToArray()) & ")")
    End Function

    ''' <summary>
    ''' The two-argument Equals calls here resolve to the shared Object.Equals, which treats two
    ''' Nothing values as equal. Names and columns are compared case-sensitively and in order.
    ''' </summary>
    Public Overrides Function Equals(obj As Object) As Boolean
        Dim iObject = TryCast(obj, Index)

        If iObject Is Nothing Then
            Return (False)
        ElseIf Not Equals(Me.IndexName, iObject.IndexName) Then
            Return (False)
        ElseIf Me.Columns Is Nothing OrElse iObject.Columns Is Nothing OrElse Not Equals(Me.Columns.Count, iObject.Columns.Count) Then
            Return (False)
        ElseIf Not Equals(Me.IsUnique, iObject.IsUnique) Then
            Return (False)
        Else
            For iIt = 0 To Me.Columns.Count - 1
                If Not Equals(Me.Columns(iIt), iObject.Columns(iIt)) Then Return (False)
            Next

            Return (True)
        End If
    End Function
End Class

Public Class Table
    Public TableName As String
    ''' <summary>
    ''' Column order is kept through Save and Load, and Equals compares it position by position.
    ''' </summary>
    Public Columns As New List(Of Column)
    Public PrimaryKeys As New List(Of String)
    ''' <summary>
    ''' Nothing when the key has no known constraint name. Save then omits the attribute, and Load
    ''' reads the missing attribute back as Nothing.
    ''' </summary>
    Public PrimaryKeyConstraint As String
    Public Indexes As New List(Of Index)
    Public ForeignKeys As New List(Of ForeignKey)

    ''' <summary>
    ''' Columns is always written, while PrimaryKeys, Indexes and ForeignKeys are written only when
    ''' non-empty. Load therefore returns empty lists for the omitted sections, which keeps a round
    ''' trip equal under Equals.
    ''' </summary>
    Friend Function Save(ByVal xdDocument As Xml.XmlDocument) As Xml.XmlElement
        Dim xeTable = xdDocument.CreateElement("Table")

        Dim xaAttribute = xdDocument.CreateAttribute("name")
        xaAttribute.Value = Me.TableName
        xeTable.Attributes.Append(xaAttribute)

        Dim xeColumns = xdDocument.CreateElement("Columns")
        For Each cColumn In Me.Columns
            xeColumns.AppendChild(cColumn.Save(xdDocument))
        Next
        xeTable.AppendChild(xeColumns)

        ' A constraint name with no key columns is not written, so it is lost after a save and
        ' reload.
        If Me.PrimaryKeys IsNot Nothing AndAlso Me.PrimaryKeys.Count > 0 Then
            Dim xePKeys = xdDocument.CreateElement("PrimaryKeys")
            ' The key's constraint name, which only a schema read from a database has.
            If Me.PrimaryKeyConstraint IsNot Nothing Then xePKeys.SetAttribute("name", Me.PrimaryKeyConstraint)

            For Each strKey In Me.PrimaryKeys
                Dim xeKey = xdDocument.CreateElement("Key")
                xeKey.AppendChild(xdDocument.CreateTextNode(strKey))
                xePKeys.AppendChild(xeKey)
            Next

            xeTable.AppendChild(xePKeys)
        End If

        'index:
        If Me.Indexes IsNot Nothing AndAlso Me.Indexes.Count > 0 Then
            Dim xeIndexes = xdDocument.CreateElement("Indexes")

            For Each iIndex In Indexes
                xeIndexes.AppendChild(iIndex.Save(xdDocument))
            Next

            xeTable.AppendChild(xeIndexes)
        End If

        'foreign keys:
        If Me.ForeignKeys IsNot Nothing AndAlso Me.ForeignKeys.Count > 0 Then
            Dim xeForeignKeys = xdDocument.CreateElement("ForeignKeys")

            For Each fkKey In Me.ForeignKeys
                xeForeignKeys.AppendChild(fkKey.Save(xdDocument))
            Next

            xeTable.AppendChild(xeForeignKeys)
        End If

        Return (xeTable)
    End Function

    ''' <summary>
    ''' Reads the name attribute before any child element, because the ForeignKeys branch passes
    ''' tResult.TableName to each key.
    ''' </summary>
    Friend Shared Function Load(ByVal xeElement As Xml.XmlElement) As Table
        Dim tResult As New Table

        'attributes:
        For Each xaAttribute As Xml.XmlAttribute In xeElement.Attributes
            If xaAttribute.Name.ToLower = "name" Then
                tResult.TableName = xaAttribute.Value
            End If
        Next

        For Each xnNode As Xml.XmlNode In xeElement.ChildNodes
            If TypeOf xnNode Is Xml.XmlElement Then
                If xnNode.Name.ToLower = "columns" Then
                    For Each xnColumnNode As Xml.XmlNode In xnNode.ChildNodes
                        If TypeOf xnColumnNode Is Xml.XmlElement AndAlso xnColumnNode.Name.ToLower = "column" Then
                            tResult.Columns.Add(Column.Load(xnColumnNode))
                        End If
                    Next
                ElseIf xnNode.Name.ToLower = "primarykeys" Then
                    ' The null-conditional operator gives Nothing when the attribute is absent
                    ' instead of throwing.
                    tResult.PrimaryKeyConstraint = xnNode.Attributes("name")?.Value
                    For Each xnPKeyNode As Xml.XmlNode In xnNode.ChildNodes
                        If TypeOf xnPKeyNode Is Xml.XmlElement AndAlso xnPKeyNode.Name.ToLower = "key" Then
                            tResult.PrimaryKeys.Add(xnPKeyNode.InnerText)
                        End If
                    Next
                ElseIf xnNode.Name.ToLower = "indexes" Then
                    For Each xnIndexNode As Xml.XmlNode In xnNode.ChildNodes
                        If TypeOf xnIndexNode Is Xml.XmlElement AndAlso xnIndexNode.Name.ToLower = "index" Then
                            tResult.Indexes.Add(Index.Load(xnIndexNode))
                        End If
                    Next
                ElseIf xnNode.Name.ToLower = "foreignkeys" Then
                    For Each xnFKNode As Xml.XmlNode In xnNode.ChildNodes
                        If TypeOf xnFKNode Is Xml.XmlElement AndAlso xnFKNode.Name.ToLower = "foreignkey" Then
                            ' Relies on the name set in the attribute loop above. Without a name
                            ' attribute, each key gets Nothing as its table name.
                            tResult.ForeignKeys.Add(ForeignKey.Load(xnFKNode, tResult.TableName))
                        End If
                    Next
                End If
            End If
        Next

        Return (tResult)
    End Function

    Public Overrides Function ToString() As String
        Return (Me.TableName)
    End Function

    ''' <summary>
    ''' Compares name, constraint name, columns, primary keys and indexes, all in order. Foreign
    ''' keys are not part of the comparison.
    ''' </summary>
    Public Overrides Function Equals(obj As Object) As Boolean
        Dim tObject = TryCast(obj, Table)

        If tObject Is Nothing Then
            Return (False)
        ElseIf Not Equals(Me.TableName, tObject.TableName) OrElse Not Equals(Me.PrimaryKeyConstraint, tObject.PrimaryKeyConstraint) Then
            Return (False)
        ElseIf Me.Columns Is Nothing OrElse tObject.Columns Is Nothing OrElse Me.Columns.Count <> tObject.Columns.Count Then
            Return (False)
        ElseIf Me.PrimaryKeys Is Nothing OrElse tObject.PrimaryKeys Is Nothing OrElse Me.PrimaryKeys.Count <> tObject.PrimaryKeys.Count Then
            Return (False)
        ElseIf Me.Indexes Is Nothing OrElse tObject.Indexes Is Nothing OrElse Me.Indexes.Count <> tObject.Indexes.Count Then
            Return (False)
        Else
            'test columns:
            For iIt = 0 To Me.Columns.Count - 1
                ' Object.Equals with two arguments checks for Nothing and then calls the first
                ' column's own Equals.
                If Not Equals(Me.Columns(iIt), tObject.Columns(iIt)) Then Return (False)
            Next

            'test primary keys:
            For iIt = 0 To Me.PrimaryKeys.Count - 1
                If Not Equals(Me.PrimaryKeys(iIt), tObject.PrimaryKeys(iIt)) Then Return (False)
            Next

            'test indexes:
            For iIt = 0 To Me.Indexes.Count - 1
                If Not Equals(Me.Indexes(iIt), tObject.Indexes(iIt)) Then Return (False)
            Next

            Return (True)
        End If
    End Function
End Class
