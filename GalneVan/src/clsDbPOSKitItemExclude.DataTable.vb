' Defines the strongly typed DataTable for POSKitItemExclude rows, exposing its six columns as
' read-only DataColumn properties backed by m_dc fields. A table is built empty under the fixed
' name, copied from an existing DataTable's settings, or restored during deserialization. The
' Lookup functions of the outer class filter rows held in such a table.
Partial Public NotInheritable Class clsDbPOSKitItemExclude
    Partial Public Class clsDtPOSKitItemExclude
        Inherits TypedTableBase(Of clsDrPOSKitItemExclude)

        ''' <summary>
        ''' Builds an empty table under the fixed name POSKitItemExclude, the same name the outer
        ''' class's Fill methods load into; InitClass runs between BeginInit and EndInit.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            TableName = "POSKitItemExclude"
            BeginInit()
            InitClass()
            EndInit()
        End Sub
        ''' <summary>
        ''' Copies an existing table's name, prefix and minimum capacity. Case sensitivity, locale
        ''' and namespace are copied only where they differ from the source's DataSet, so otherwise
        ''' they follow whichever DataSet this table joins. The source must belong to a DataSet,
        ''' because its settings are read through table.DataSet.
        ''' </summary>
        Friend Sub New(ByVal table As DataTable)
            MyBase.New()
            TableName = table.TableName
            If table.CaseSensitive <> table.DataSet.CaseSensitive Then
                CaseSensitive = table.CaseSensitive
            End If
            ' Locales are compared by their ToString names, not as objects.
            If table.Locale.ToString <> table.DataSet.Locale.ToString Then
                Locale = table.Locale
            End If
            If table.Namespace <> table.DataSet.Namespace Then
                Me.Namespace = table.Namespace
            End If
            Prefix = table.Prefix
            MinimumCapacity = table.MinimumCapacity
        End Sub
        ''' <summary>
        ''' Serialization constructor: the base restores the table from the serialized data, then
        ''' InitVars runs.
        ''' </summary>
        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
            InitVars()
        End Sub

#Region "Table column accessor properties"
        Public ReadOnly Property POSKitItemExcludeIDColumn() As DataColumn
            Get
                Return m_dcPOSKitItemExcludeID
            End Get
        End Property
        Public ReadOnly Property POSKitItemIDColumn() As DataColumn
            Get
                Return m_dcPOSKitItemID
            End Get
        End Property
        Public ReadOnly Property ProductCodeColumn() As DataColumn
            Get
                Return m_dcProductCode
            End Get
        End Property
        Public ReadOnly Property POSKitItemExcludeIsActiveColumn() As DataColumn
            Get
                Return m_dcPOSKitItemExcludeIsActive
            End Get
        End Property
        Public ReadOnly Property POSKitItemExcludeCreatedColumn() As DataColumn
            Get
                Return m_dcPOSKitItemExcludeCreated
            End Get
        End Property
        Public ReadOnly Property POSKitItemExcludeModifiedColumn() As DataColumn
            Get
                Return m_dcPOSKitItemExcludeModified
            End Get
        End Property
#End Region

        ''' <summary>
        ''' Equals Rows.Count, so rows marked Deleted but not yet accepted are still counted.
        ''' </summary>
        Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property

    End Class

End Class
