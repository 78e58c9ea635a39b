Option Explicit On
Option Infer Off
Option Strict On

Imports System.Runtime.Serialization

Partial Public NotInheritable Class clsDbPosAdvert

    Partial Public Class clsDtPosAdvert
        Inherits TypedTableBase(Of clsDrPosAdvert)

        ''' <summary>
        ''' Each column field caches a column of this table, so the column properties do not look it
        ''' up by name on every call; the fields are set either by InitClass when the columns are
        ''' created or by InitVars when existing columns are rebound.
        ''' </summary>
        Private m_dcAdvertGuid As DataColumn
        Private m_dcAdvertLength As DataColumn
        Private m_dcAdvertFrequency As DataColumn
        Private m_dcAdvertDisplayCount As DataColumn
        Private m_dcAdvertFileName As DataColumn
        Private m_dcAdvertEnabled As DataColumn

        ''' <summary>
        ''' Builds a table named PosAdvert with all six columns; wrapping InitClass in
        ''' BeginInit/EndInit lets the schema be built in one initialisation pass.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Me.TableName = "PosAdvert"
            Me.BeginInit()
            Me.InitClass()
            Me.EndInit()
        End Sub

        ''' <summary>
        ''' Copies only the name, prefix, capacity and any case-sensitivity, locale or namespace
        ''' that differ from the owning DataSet; it creates no columns and leaves the column fields
        ''' unset. The passed table must belong to a DataSet, because its DataSet settings are read
        ''' for the comparisons.
        ''' </summary>
        Friend Sub New(ByVal table As DataTable)
            MyBase.New()
            Me.TableName = table.TableName
            If (table.CaseSensitive <> table.DataSet.CaseSensitive) Then
                Me.CaseSensitive = table.CaseSensitive
            End If
            If (table.Locale.ToString <> table.DataSet.Locale.ToString) Then
                Me.Locale = table.Locale
            End If
            If (table.Namespace <> table.DataSet.Namespace) Then
                Me.Namespace = table.Namespace
            End If
            Me.Prefix = table.Prefix
            Me.MinimumCapacity = table.MinimumCapacity
        End Sub

        ''' <summary>
        ''' The base constructor restores the serialized columns, and InitVars then binds the cached
        ''' fields to them by name, since InitClass is not run on this path.
        ''' </summary>
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
            Me.InitVars()
        End Sub


        Public ReadOnly Property AdvertGuidColumn() As DataColumn
            Get
                Return Me.m_dcAdvertGuid
            End Get
        End Property


        Public ReadOnly Property AdvertLengthColumn() As DataColumn
            Get
                Return Me.m_dcAdvertLength
            End Get
        End Property


        Public ReadOnly Property AdvertFrequencyColumn() As DataColumn
            Get
                Return Me.m_dcAdvertFrequency
            End Get
        End Property


        Public ReadOnly Property AdvertDisplayCountColumn() As DataColumn
            Get
                Return Me.m_dcAdvertDisplayCount
            End Get
        End Property


        Public ReadOnly Property AdvertFileNameColumn() As DataColumn
            Get
                Return Me.m_dcAdvertFileName
            End Get
        End Property

        Public ReadOnly Property AdvertEnabledColumn() As DataColumn
            Get
                Return Me.m_dcAdvertEnabled
            End Get
        End Property

        ''' <summary>
        ''' Mirrors Rows.Count, including rows marked deleted but not yet accepted.
        ''' </summary>
        Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property

        ''' <summary>
        ''' Casts the underlying row, so an index outside 0 to Count - 1 fails inside Rows before
        ''' any cast.
        ''' </summary>
        Public Default ReadOnly Property Item(ByVal index As Integer) As clsDrPosAdvert
            Get
                Return CType(Me.Rows(index), clsDrPosAdvert)
            End Get
        End Property


        Public Event PosAdvertRowChanging As PosAdvertRowChangeEventHandler
        Public Event PosAdvertRowChanged As PosAdvertRowChangeEventHandler
        Public Event PosAdvertRowDeleting As PosAdvertRowChangeEventHandler
        Public Event PosAdvertRowDeleted As PosAdvertRowChangeEventHandler


        Public Overloads Sub AddPosAdvertRow(ByVal row As clsDrPosAdvert)
            Me.Rows.Add(row)
        End Sub


        ''' <summary>
        ''' Creates the row from NewRow so it has this table's schema and row type, fills it
        ''' positionally and appends it, returning the added row.
        ''' </summary>
        Public Overloads Function AddPosAdvertRow(ByVal AdvertGuid As System.Guid, ByVal AdvertLength As Date, ByVal AdvertFrequency As Double, ByVal AdvertDisplayCount As Integer, ByVal AdvertFileName As String, ByVal AdvertEnabled As Boolean) As clsDrPosAdvert
            Dim rowPosAdvert As clsDrPosAdvert = CType(Me.NewRow, clsDrPosAdvert)
            ' ItemArray assigns by position, so this order must match the order InitClass adds the
            ' columns: guid, length, frequency, display count, file name, enabled.
            Dim columnValuesArray() As Object = New Object() {AdvertGuid, AdvertLength, AdvertFrequency, AdvertDisplayCount, AdvertFileName, AdvertEnabled}
            rowPosAdvert.ItemArray = columnValuesArray
            Me.Rows.Add(rowPosAdvert)
            Return rowPosAdvert
        End Function

        ''' <summary>
        ''' After the base clone, InitVars rebinds the cached fields by name so the clone's column
        ''' properties return the clone's own columns.
        ''' </summary>
        Public Overrides Function Clone() As DataTable
            Dim cln As clsDtPosAdvert = CType(MyBase.Clone, clsDtPosAdvert)
            cln.InitVars()
            Return cln
        End Function

        ''' <summary>
        ''' Lets the base DataTable create this typed table, not a plain DataTable, when it needs a
        ''' new instance such as during Clone.
        ''' </summary>
        Protected Overrides Function CreateInstance() As DataTable
            Return New clsDtPosAdvert()
        End Function

        ''' <summary>
        ''' Looks each column up by its FieldName constant; a name not present in Columns leaves
        ''' that field Nothing.
        ''' </summary>
        Friend Sub InitVars()
            m_dcAdvertGuid = Me.Columns(FieldNameAdvertGuid)
            m_dcAdvertLength = Me.Columns(FieldNameAdvertLength)
            m_dcAdvertFrequency = Me.Columns(FieldNameAdvertFrequency)
            m_dcAdvertDisplayCount = Me.Columns(FieldNameAdvertDisplayCount)
            m_dcAdvertFileName = Me.Columns(FieldNameAdvertFileName)
            m_dcAdvertEnabled = Me.Columns(FieldNameAdvertEnabled)
        End Sub

        ''' <summary>
        ''' Adds the columns in a fixed order that positional filling in AddPosAdvertRow depends on.
        ''' </summary>
        Private Sub InitClass()
            m_dcAdvertGuid = New DataColumn(FieldNameAdvertGuid, GetType(System.Guid), Nothing, MappingType.Element)
            ' Every column here disallows DBNull, so adding a row with any column left unset is
            ' rejected by the table.
            m_dcAdvertGuid.AllowDBNull = False
            Me.Columns.Add(m_dcAdvertGuid)

            m_dcAdvertLength = New DataColumn(FieldNameAdvertLength, GetType(System.DateTime), Nothing, MappingType.Element)
            m_dcAdvertLength.AllowDBNull = False
            Me.Columns.Add(m_dcAdvertLength)

            m_dcAdvertFrequency = New DataColumn(FieldNameAdvertFrequency, GetType(Double), Nothing, MappingType.Element)
            m_dcAdvertFrequency.AllowDBNull = False
            Me.Columns.Add(m_dcAdvertFrequency)

            m_dcAdvertDisplayCount = New DataColumn(FieldNameAdvertDisplayCount, GetType(Integer), Nothing, MappingType.Element)
            m_dcAdvertDisplayCount.AllowDBNull = False
            Me.Columns.Add(m_dcAdvertDisplayCount)

            m_dcAdvertFileName = New DataColumn(FieldNameAdvertFileName, GetType(String), Nothing, MappingType.Element)
            m_dcAdvertFileName.AllowDBNull = False
            Me.Columns.Add(m_dcAdvertFileName)

            m_dcAdvertEnabled = New DataColumn(FieldNameAdvertEnabled, GetType(Boolean), Nothing, MappingType.Element)
            m_dcAdvertEnabled.AllowDBNull = False
            Me.Columns.Add(m_dcAdvertEnabled)
        End Sub


        ''' <summary>
        ''' The returned row is detached; since no column accepts DBNull, set all six values before
        ''' passing it to AddPosAdvertRow.
        ''' </summary>
        Public Function NewPosAdvertRow() As clsDrPosAdvert
            Return CType(Me.NewRow, clsDrPosAdvert)
        End Function

    End Class

End Class
