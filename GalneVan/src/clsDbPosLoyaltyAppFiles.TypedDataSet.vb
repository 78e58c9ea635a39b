' Typed ADO.NET data set holding one table of files, where each row carries a Guid ID, a file name
' and the file's bytes. The table class re-raises the base DataTable row events as typed events
' whose arguments carry the row already cast to clsDrPosLoyaltyAppFiles. Each row caches its
' owning table once and reaches its columns through it. clsDsPosLoyaltyAppFiles builds the table
' in InitClass and keeps its dtPosLoyaltyAppFiles field bound to the table named
' "PosLoyaltyAppFiles" through InitVars. It calls InitVars after cloning, after reading XML and
' binary streams, and whenever a table is removed. It also supplies its XML schema to a schema set
' without adding a byte-identical copy twice.
Partial Public NotInheritable Class clsDbPosLoyaltyAppFiles

    Partial Public Class clsDtPosLoyaltyAppFiles
        Inherits Global.System.Data.TypedTableBase(Of clsDrPosLoyaltyAppFiles)

        ''' <summary>
        ''' The base call comes first so the plain DataTable handlers run before the typed event.
        ''' The CType cast throws InvalidCastException if a row that is not a
        ''' clsDrPosLoyaltyAppFiles reaches this table.
        ''' </summary>
        Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            RaiseEvent PosLoyaltyAppFilesRowChanging(Me, New clsDtPosLoyaltyAppFilesRowChangeEventArgs(CType(e.Row, clsDrPosLoyaltyAppFiles), e.Action))
        End Sub

        ''' <summary>
        ''' Follows the same pattern as OnRowChanging, after the row has been marked deleted;
        ''' e.Action passes the DataRowAction through unchanged to typed subscribers.
        ''' </summary>
        Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            RaiseEvent PosLoyaltyAppFilesRowDeleted(Me, New clsDtPosLoyaltyAppFilesRowChangeEventArgs(CType(e.Row, clsDrPosLoyaltyAppFiles), e.Action))
        End Sub

        ''' <summary>
        ''' Fires before the row changes state, so typed subscribers can still read the row's
        ''' current values here.
        ''' </summary>
        Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            RaiseEvent PosLoyaltyAppFilesRowDeleting(Me, New clsDtPosLoyaltyAppFilesRowChangeEventArgs(CType(e.Row, clsDrPosLoyaltyAppFiles), e.Action))
        End Sub

        ''' <summary>
        ''' DataRowCollection.Remove acts as Delete followed by AcceptChanges, so no Deleted row is
        ''' left for a later data adapter update to send as a delete.
        ''' </summary>
        Public Sub RemovePosLoyaltyAppFilesRow(ByVal row As clsDrPosLoyaltyAppFiles)
            Me.Rows.Remove(row)
        End Sub

        ''' <summary>
        ''' Signature shared by the typed row events raised above; the event arguments carry the
        ''' typed row and the DataRowAction.
        ''' </summary>
        Public Delegate Sub PosLoyaltyAppFilesRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDbPosLoyaltyAppFiles.clsDtPosLoyaltyAppFilesRowChangeEventArgs)

    End Class

    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Public Class clsDrPosLoyaltyAppFiles
        Inherits Global.System.Data.DataRow

        ''' <summary>
        ''' Set once in the constructor, so every property accessor reaches the typed column objects
        ''' without casting Me.Table on each call.
        ''' </summary>
        Private m_dtPosLoyaltyAppFiles As clsDtPosLoyaltyAppFiles

        ''' <summary>
        ''' Rows come from the framework through a DataRowBuilder. By the time the cast runs, the
        ''' base constructor has already set Me.Table, and the cast fails if that table is not a
        ''' clsDtPosLoyaltyAppFiles.
        ''' </summary>
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.m_dtPosLoyaltyAppFiles = CType(Me.Table, clsDtPosLoyaltyAppFiles)
        End Sub

        Public Property PosLoyaltyAppFileID() As Guid

            Get
                ' A null cell comes back from the indexer as DBNull.Value, which CType cannot turn
                ' into a Guid, so reading an unset ID throws InvalidCastException.
                Return CType(Me(Me.m_dtPosLoyaltyAppFiles.PosLoyaltyAppFileIDColumn), Guid)
            End Get
            Set
                Me(Me.m_dtPosLoyaltyAppFiles.PosLoyaltyAppFileIDColumn) = value
            End Set
            
        End Property

        Public Property FileName() As String

            Get
                ' VB cannot convert DBNull to String, so reading a null FileName throws instead of
                ' returning Nothing.
                Return CType(Me(Me.m_dtPosLoyaltyAppFiles.FileNameColumn), String)
            End Get
            Set
                Me(Me.m_dtPosLoyaltyAppFiles.FileNameColumn) = value
            End Set
            
        End Property

        Public Property FileData() As Byte()

            Get
                ' Like the other getters, this throws InvalidCastException when the cell holds
                ' DBNull.
                Return CType(Me(Me.m_dtPosLoyaltyAppFiles.FileDataColumn), Byte())
            End Get
            Set
                ' Assigning through the indexer checks the value against the column's type and
                ' raises the table's row-change events, which the overrides above pass on as typed
                ' events.
                Me(Me.m_dtPosLoyaltyAppFiles.FileDataColumn) = value
            End Set
            
        End Property

    End Class

    '''<summary>
    '''Row event argument class
    '''</summary>
    Public Class clsDtPosLoyaltyAppFilesRowChangeEventArgs
        Inherits Global.System.EventArgs

        ''' <summary>
        ''' Both fields are set only in the constructor and exposed read-only, so a handler cannot
        ''' swap the row or action seen by later handlers.
        ''' </summary>
        Private eventRow As clsDrPosLoyaltyAppFiles

        Private eventAction As Global.System.Data.DataRowAction

        Public Sub New(ByVal row As clsDrPosLoyaltyAppFiles, ByVal action As Global.System.Data.DataRowAction)
            MyBase.New()
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        Public ReadOnly Property Row() As clsDrPosLoyaltyAppFiles
            Get
                Return Me.eventRow
            End Get
        End Property

        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
        
    End Class

End Class

''' <summary>
''' The string "PosLoyaltyAppFiles" names the data set in InitClass and is also the table key in
''' InitVars and both deserialization paths; changing one without the others leaves the typed
''' property Nothing.
''' </summary>
Public Class clsDsPosLoyaltyAppFiles
    Inherits Global.System.Data.DataSet

    ''' <summary>
    ''' Can become Nothing after the table is removed or a stream lacks it; all typed access goes
    ''' through this field via the PosLoyaltyAppFiles property.
    ''' </summary>
    Private dtPosLoyaltyAppFiles As clsDbPosLoyaltyAppFiles.clsDtPosLoyaltyAppFiles

    ''' <summary>
    ''' Decides whether serialized output carries the schema along with the data; Clone copies it to
    ''' the new instance.
    ''' </summary>
    Private _schemaSerializationMode As Global.System.Data.SchemaSerializationMode = Global.System.Data.SchemaSerializationMode.IncludeSchema

    <Global.System.Diagnostics.DebuggerStepThrough()> _
    Public Sub New()
        MyBase.New()
        ' BeginInit/EndInit bracket table creation so the set's initialization completes as one
        ' step.
        Me.BeginInit()
        Me.InitClass()
        ' Hooked after InitClass has already added the table; SchemaChanged reacts only to
        ' removals anyway.
        Dim schemaChangedHandler As Global.System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
        AddHandler MyBase.Relations.CollectionChanged, schemaChangedHandler
        Me.EndInit()
    End Sub

    <Global.System.Diagnostics.DebuggerStepThrough()> _
    Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
        ' The false argument stops the base from building a schema, because this constructor
        ' builds one itself from the stream.
        MyBase.New(info, context, false)
        ' In the binary form only the field is rebound, because InitVars(False) skips the table's
        ' own InitVars before the handlers are attached.
        If (Me.IsBinarySerialized(info, context) = true) Then
            Me.InitVars(false)
            Dim schemaChangedHandler1 As Global.System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
            AddHandler Me.Tables.CollectionChanged, schemaChangedHandler1
            AddHandler Me.Relations.CollectionChanged, schemaChangedHandler1
            Return
        End If
        ' The XML form stores its schema as a string under the key "XmlSchema".
        Dim strSchema As String = CType(info.GetValue("XmlSchema", GetType(String)), String)
        ' The schema is parsed into a scratch DataSet, and the typed table is built from its
        ' untyped copy. The set-level settings are copied over, and Merge with
        ' MissingSchemaAction.Add keeps any extra tables or columns the stream defines.
        If (Me.DetermineSchemaSerializationMode(info, context) = Global.System.Data.SchemaSerializationMode.IncludeSchema) Then
            Dim ds As Global.System.Data.DataSet = New Global.System.Data.DataSet()
            ds.ReadXmlSchema(New Global.System.Xml.XmlTextReader(New Global.System.IO.StringReader(strSchema)))
            If (Not (ds.Tables("PosLoyaltyAppFiles")) Is Nothing) Then
                MyBase.Tables.Add(New clsDbPosLoyaltyAppFiles.clsDtPosLoyaltyAppFiles(ds.Tables("PosLoyaltyAppFiles")))
            End If
            Me.DataSetName = ds.DataSetName
            Me.Prefix = ds.Prefix
            Me.Namespace = ds.Namespace
            Me.Locale = ds.Locale
            Me.CaseSensitive = ds.CaseSensitive
            Me.EnforceConstraints = ds.EnforceConstraints
            Me.Merge(ds, false, Global.System.Data.MissingSchemaAction.Add)
            Me.InitVars()
        Else
            Me.ReadXmlSchema(New Global.System.Xml.XmlTextReader(New Global.System.IO.StringReader(strSchema)))
        End If
        ' Row data is restored only after the schema above is in place, so the rows have columns
        ' to land in.
        Me.GetSerializationData(info, context)
        Dim schemaChangedHandler As Global.System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
        AddHandler Me.Relations.CollectionChanged, schemaChangedHandler
    End Sub

    ''' <summary>Contains the typed Datatable.</summary>
    <Global.System.ComponentModel.Browsable(false)> _
    <Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)> _
    Public ReadOnly Property PosLoyaltyAppFiles() As clsDbPosLoyaltyAppFiles.clsDtPosLoyaltyAppFiles
        Get
            Return Me.dtPosLoyaltyAppFiles
        End Get
    End Property

    <Global.System.ComponentModel.BrowsableAttribute(true)> _
    <Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    Public Overrides Property SchemaSerializationMode() As Global.System.Data.SchemaSerializationMode
        Get
            Return Me._schemaSerializationMode
        End Get
        Set
            Me._schemaSerializationMode = value
        End Set
    End Property

    ''' <summary>
    ''' Hidden from designer serialization, just as ShouldSerializeTables returns False, because
    ''' InitClass rebuilds the tables.
    ''' </summary>
    <Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows ReadOnly Property Tables() As Global.System.Data.DataTableCollection
        Get
            Return MyBase.Tables
        End Get
    End Property

    <Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows ReadOnly Property Relations() As Global.System.Data.DataRelationCollection
        Get
            Return MyBase.Relations
        End Get
    End Property

    <Global.System.Diagnostics.DebuggerStepThrough()> _
    Protected Overrides Sub InitializeDerivedDataSet()
        ' Rebuilds the typed structure through the same InitClass path that the public constructor
        ' uses.
        Me.BeginInit()
        Me.InitClass()
        Me.EndInit()
    End Sub

    <Global.System.Diagnostics.DebuggerStepThrough()> _
    Public Overrides Function Clone() As Global.System.Data.DataSet
        ' After the base copies the schema, InitVars re-reads "PosLoyaltyAppFiles" from the
        ' clone's own collection so the clone's typed property returns the clone's table.
        Dim cln As clsDsPosLoyaltyAppFiles = CType(MyBase.Clone, clsDsPosLoyaltyAppFiles)
        cln.InitVars()
        cln.SchemaSerializationMode = Me.SchemaSerializationMode
        Return cln
    End Function

    <Global.System.Diagnostics.DebuggerStepThrough()> _
    Protected Overrides Function ShouldSerializeTables() As Boolean
        ' Returning False keeps the table collection out of serialization, because the schema is
        ' recreated in code.
        Return false
    End Function

    <Global.System.Diagnostics.DebuggerStepThrough()> _
    Protected Overrides Function ShouldSerializeRelations() As Boolean
        Return false
    End Function

    <Global.System.Diagnostics.DebuggerStepThrough()> _
    Protected Overrides Sub ReadXmlSerializable(ByVal reader As Global.System.Xml.XmlReader)
        ' Reset empties the set first, so the table built from the stream is not added beside the
        ' one InitClass created.
        If (Me.DetermineSchemaSerializationMode(reader) = Global.System.Data.SchemaSerializationMode.IncludeSchema) Then
            Me.Reset()
            Dim ds As Global.System.Data.DataSet = New Global.System.Data.DataSet()
            ds.ReadXml(reader)
            If (Not (ds.Tables("PosLoyaltyAppFiles")) Is Nothing) Then
                MyBase.Tables.Add(New clsDbPosLoyaltyAppFiles.clsDtPosLoyaltyAppFiles(ds.Tables("PosLoyaltyAppFiles")))
            End If
            Me.DataSetName = ds.DataSetName
            Me.Prefix = ds.Prefix
            Me.Namespace = ds.Namespace
            Me.Locale = ds.Locale
            Me.CaseSensitive = ds.CaseSensitive
            Me.EnforceConstraints = ds.EnforceConstraints
            Me.Merge(ds, false, Global.System.Data.MissingSchemaAction.Add)
            Me.InitVars()
        Else
            ' Without an embedded schema, the data is read into the existing typed table and only
            ' the field is refreshed.
            Me.ReadXml(reader)
            Me.InitVars()
        End If
    End Sub

    <Global.System.Diagnostics.DebuggerStepThrough()> _
    Protected Overrides Function GetSchemaSerializable() As Global.System.Xml.Schema.XmlSchema
        Dim stream As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
        Me.WriteXmlSchema(New Global.System.Xml.XmlTextWriter(stream, Nothing))
        ' Rewinding to 0 is needed because WriteXmlSchema left the position at the end, and
        ' XmlSchema.Read would otherwise find nothing to parse.
        stream.Position = 0
        Return Global.System.Xml.Schema.XmlSchema.Read(New Global.System.Xml.XmlTextReader(stream), Nothing)
    End Function

    <Global.System.Diagnostics.DebuggerStepThrough()> _
    Friend Overloads Sub InitVars()
        Me.InitVars(true)
    End Sub

    <Global.System.Diagnostics.DebuggerStepThrough()> _
    Friend Overloads Sub InitVars(ByVal initTable As Boolean)
        ' CType yields Nothing when no such table exists, but it throws if a table of that name
        ' exists with a different type.
        Me.dtPosLoyaltyAppFiles = CType(MyBase.Tables("PosLoyaltyAppFiles"), clsDbPosLoyaltyAppFiles.clsDtPosLoyaltyAppFiles)
        If (initTable = true) Then
            If (Not (Me.dtPosLoyaltyAppFiles) Is Nothing) Then
                Me.dtPosLoyaltyAppFiles.InitVars()
            End If
        End If
    End Sub

    <Global.System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitClass()
        Me.DataSetName = "PosLoyaltyAppFiles"
        Me.Prefix = ""
        Me.Namespace = "http://tempuri.org/PosLoyaltyAppFiles.xsd"
        ' Constraints are enforced from the start, so loading rows that break a unique or
        ' foreign-key rule throws.
        Me.EnforceConstraints = true
        Me.SchemaSerializationMode = Global.System.Data.SchemaSerializationMode.IncludeSchema
        Me.dtPosLoyaltyAppFiles = New clsDbPosLoyaltyAppFiles.clsDtPosLoyaltyAppFiles()
        MyBase.Tables.Add(Me.dtPosLoyaltyAppFiles)
    End Sub

    <Global.System.Diagnostics.DebuggerStepThrough()> _
    Private Function ShouldSerializePosLoyaltyAppFiles() As Boolean
        Return false
    End Function

    <Global.System.Diagnostics.DebuggerStepThrough()> _
    Private Sub SchemaChanged(ByVal sender As Object, ByVal e As Global.System.ComponentModel.CollectionChangeEventArgs)
        ' Only removals need handling. After a removal the field may still point at a table no
        ' longer in the set, and InitVars resets it to the current table or to Nothing.
        If (e.Action = Global.System.ComponentModel.CollectionChangeAction.Remove) Then
            Me.InitVars()
        End If
    End Sub

    <Global.System.Diagnostics.DebuggerStepThrough()> _
    Public Shared Function GetTypedDataSetSchema(ByVal xs As Global.System.Xml.Schema.XmlSchemaSet) As Global.System.Xml.Schema.XmlSchemaComplexType
        Dim ds As clsDsPosLoyaltyAppFiles = New clsDsPosLoyaltyAppFiles()
        Dim type As Global.System.Xml.Schema.XmlSchemaComplexType = New Global.System.Xml.Schema.XmlSchemaComplexType()
        Dim sequence As Global.System.Xml.Schema.XmlSchemaSequence = New Global.System.Xml.Schema.XmlSchemaSequence()
        Dim any As Global.System.Xml.Schema.XmlSchemaAny = New Global.System.Xml.Schema.XmlSchemaAny()
        any.Namespace = ds.Namespace
        sequence.Items.Add(any)
        type.Particle = sequence
        Dim dsSchema As Global.System.Xml.Schema.XmlSchema = ds.GetSchemaSerializable
        If xs.Contains(dsSchema.TargetNamespace) Then
            Dim s1 As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
            Dim s2 As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
            Try
                Dim schema As Global.System.Xml.Schema.XmlSchema = Nothing
                dsSchema.Write(s1)
                ' Each schema already registered under the same target namespace is serialized and
                ' compared with this set's schema.
                Dim schemas As Global.System.Collections.IEnumerator = xs.Schemas(dsSchema.TargetNamespace).GetEnumerator
                Do While schemas.MoveNext
                    schema = CType(schemas.Current, Global.System.Xml.Schema.XmlSchema)
                    ' SetLength(0) clears the bytes of the previous candidate, so s2 holds only
                    ' the current schema.
                    s2.SetLength(0)
                    schema.Write(s2)
                    ' Lengths are compared first as a cheap filter; only schemas of equal size are
                    ' compared byte by byte.
                    If (s1.Length = s2.Length) Then
                        s1.Position = 0
                        s2.Position = 0

                        Do While ((s1.Position <> s1.Length) _
                                    AndAlso (s1.ReadByte = s2.ReadByte))


                        Loop
                        ' The byte loop stops at the first mismatch. For two 100-byte schemas that
                        ' differ at the 41st byte, s1.Position ends at 41, not 100, so the next
                        ' schema is tried; reaching 100 means an identical copy is already
                        ' registered.
                        If (s1.Position = s1.Length) Then
                            Return type
                        End If
                    End If

                Loop
            Finally
                ' Runs on the early Return as well, so both memory streams are closed on every
                ' path.
                If (Not (s1) Is Nothing) Then
                    s1.Close()
                End If
                If (Not (s2) Is Nothing) Then
                    s2.Close()
                End If
            End Try
        End If
        ' Reached when the namespace is absent or no registered schema matches byte for byte.
        xs.Add(dsSchema)
        Return type
    End Function

    ''' <summary>
    ''' Same signature as the delegate nested in clsDtPosLoyaltyAppFiles, declared again at data set
    ''' level.
    ''' </summary>
    Public Delegate Sub PosLoyaltyAppFilesRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDbPosLoyaltyAppFiles.clsDtPosLoyaltyAppFilesRowChangeEventArgs)

End Class
