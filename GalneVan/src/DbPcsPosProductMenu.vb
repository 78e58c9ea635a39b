' Maps rows of the SQL Server table PosProductMenu to change-tracking objects and moves them
' between memory and the database. Rows arrive through a SqlDataReader, either by fixed position
' from the class's own SELECT or by name through the nested Ordinals map. Single records leave
' through parameterized INSERT, UPDATE and DELETE commands. Lists are copied into a DataTable,
' pushed by SqlBulkCopy into a session temp table named #Source, applied with one MERGE or joined
' DELETE, and then the temp table is dropped. Private new and dirty flags decide which statement a
' save issues, and a successful save clears them.
Imports System.Collections.Generic
Imports System.Linq
Imports System.Runtime.InteropServices
Imports System.Threading.Tasks
Imports Microsoft.VisualBasic
Imports System.Drawing
Imports System.Data.SqlClient

''' <summary>
''' Each instance stands for one row keyed by ProductMenuGuid. Several column lists are kept in the
''' same order by hand: the member fields, the SELECT, INSERT and UPDATE texts, the index-based
''' parameter and DataRow writers, the temp-table DDL and CreateBulkMergeTable. Adding or moving a
''' column means editing all of them together, or values land in the wrong column.
''' </summary>
Public Class DbPcsPosProductMenu
    Implements System.ComponentModel.INotifyPropertyChanged

#Region "Constants"

	''' <summary>
	''' CommandTimeout counts seconds, so every command built here may run for up to 30 seconds,
	''' before SqlClient gives up.
	''' </summary>
	Public Const SQLTIMEOUT As Integer = 30
	''' <summary>
	''' Name of the extra BIT column in the merge temp table that carries each record's dirty flag.
	''' The MERGE built in CreateBulkMerge updates a matched row only when this column is 1, so
	''' clean records can be sent along without their rows being rewritten.
	''' </summary>
	Protected Const BULK_MERGE_MODIFIED_FLAG_FIELD As String = "__MODIFIED__"

	''' <summary>
	''' Bracketed column names in the exact order the positional reader constructor expects, from
	''' ordinal 0 for the key to 17 for the background color. This is the same order as the column
	''' list pasted into CreateSelect.
	''' </summary>
	Public Shared ReadOnly EscapedSelectFields As String() = New String() {"[ProductMenuGuid]", "[ProductMenuParentGuid]", "[ProductMenuPage]", "[ProductMenuXPos]", "[ProductMenuYPos]", "[ProductMenuWidth]", "[ProductMenuHeight]", "[ProductMenuText]", "[ProductMenuImage]", "[ProductMenuProductCode]", "[ProductMenuFont]", "[ProductMenuFontSize]", "[ProductMenuFontStyle]", "[ProductMenuFontAlignment]", "[ProductMenuFontColor]", "[ProductMenuFontOutlineColor]", "[ProductMenuOutlineSize]", "[ProductMenuBackgroundColor]"}

#End Region

#Region "Members"

	''' <summary>
	''' Primary key. The parameterless constructor fills it with a fresh Guid, and the positional
	''' reader constructor reads it from column 0.
	''' </summary>
	Private m_gProductMenuGuid As Guid
	''' <summary>
	''' Nothing is written to the database as NULL and read back as Nothing, so a row without a
	''' parent round-trips as an empty Nullable.
	''' </summary>
	Private m_gProductMenuParentGuid As Nullable(Of Guid)
	Private m_intProductMenuPage As Integer
	Private m_intProductMenuXPos As Integer
	Private m_intProductMenuYPos As Integer
	Private m_intProductMenuWidth As Integer
	Private m_intProductMenuHeight As Integer
	''' <summary>
	''' Read and written without a DBNull check, unlike the other reference-type columns, so the
	''' stored column is expected to hold a value in every row.
	''' </summary>
	Private m_strProductMenuText As String
	''' <summary>
	''' Nothing stands for a NULL column. The setter stores and the getter returns the caller's
	''' array reference, so changing the bytes in place does not mark the record dirty or raise
	''' PropertyChanged.
	''' </summary>
	Private m_abytProductMenuImage As Byte()
	Private m_strProductMenuProductCode As String
	Private m_strProductMenuFont As String
	''' <summary>
	''' Sizes travel as DECIMAL(29,9) in the bulk temp table, so digits beyond nine decimal places
	''' are rounded or cut on the bulk paths.
	''' </summary>
	Private m_decProductMenuFontSize As Nullable(Of Decimal)
	Private m_intProductMenuFontStyle As Nullable(Of Integer)
	Private m_intProductMenuFontAlignment As Nullable(Of Integer)
	Private m_intProductMenuFontColor As Nullable(Of Integer)
	Private m_intProductMenuFontOutlineColor As Nullable(Of Integer)
	Private m_decProductMenuOutlineSize As Nullable(Of Decimal)
	Private m_intProductMenuBackgroundColor As Nullable(Of Integer)

	''' <summary>
	''' True from the parameterless constructor until a save succeeds. The reader constructors leave
	''' it at the default False, so loaded records count as existing rows and their first Save
	''' issues an UPDATE, not an INSERT.
	''' </summary>
	Private m_blnIsNew As Boolean
	''' <summary>
	''' Set by the setters of all non-key properties when a value really changes, and cleared after
	''' a successful save or merge. It decides whether Save issues an UPDATE for an existing record,
	''' and it becomes the __MODIFIED__ column in bulk merges.
	''' </summary>
	Private m_blnIsDirty As Boolean

#End Region

#Region "Properties"

    ''' <summary>
    ''' Raised through RaisePropertyChanged with the property's own name, for data binding. It fires
    ''' only when a setter sees a different value, except for ProductMenuImage, which fires on every
    ''' assignment.
    ''' </summary>
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    Public Property ProductMenuGuid As Guid
		Get
			Return m_gProductMenuGuid
		End Get
		Set(gProductMenuGuid As Guid)
			' Guid.Equals compares by value. Unlike the other setters, this one leaves the dirty
			' flag alone. Because the key is also the WHERE value of UPDATE and DELETE, any later
			' statement targets the row with the new key.
			If Not m_gProductMenuGuid.Equals(gProductMenuGuid) Then
				m_gProductMenuGuid = gProductMenuGuid
				RaisePropertyChanged("ProductMenuGuid")
			End If
		End Set
	End Property
	Public Property ProductMenuParentGuid As Nullable(Of Guid)
		Get
			Return m_gProductMenuParentGuid
		End Get
		Set(gProductMenuParentGuid As Nullable(Of Guid))
			' Object.Equals boxes both nullables, and an empty Nullable boxes to Nothing. As a
			' result, two missing parents count as equal, two Guids compare by value, and only a
			' real change marks the record dirty and notifies listeners.
			If Not Object.Equals(m_gProductMenuParentGuid, gProductMenuParentGuid) Then
				m_gProductMenuParentGuid = gProductMenuParentGuid
                m_blnIsDirty = True
                RaisePropertyChanged("ProductMenuParentGuid")
			End If
		End Set
	End Property
	Public Property ProductMenuPage As Integer
		Get
			Return m_intProductMenuPage
		End Get
		Set(intProductMenuPage As Integer)
			' Object.Equals on boxed Integers compares values. For example, setting page 3 when
			' the page already is 3 raises nothing and leaves the dirty flag as it was. The other
			' integer setters follow the same rule.
			If Not Object.Equals(m_intProductMenuPage, intProductMenuPage) Then
				m_intProductMenuPage = intProductMenuPage
                m_blnIsDirty = True
                RaisePropertyChanged("ProductMenuPage")
			End If
		End Set
	End Property
	Public Property ProductMenuXPos As Integer
		Get
			Return m_intProductMenuXPos
		End Get
		Set(intProductMenuXPos As Integer)
			If Not Object.Equals(m_intProductMenuXPos, intProductMenuXPos) Then
				m_intProductMenuXPos = intProductMenuXPos
                m_blnIsDirty = True
                RaisePropertyChanged("ProductMenuXPos")
			End If
		End Set
	End Property
	Public Property ProductMenuYPos As Integer
		Get
			Return m_intProductMenuYPos
		End Get
		Set(intProductMenuYPos As Integer)
			If Not Object.Equals(m_intProductMenuYPos, intProductMenuYPos) Then
				m_intProductMenuYPos = intProductMenuYPos
                m_blnIsDirty = True
                RaisePropertyChanged("ProductMenuYPos")
			End If
		End Set
	End Property
	Public Property ProductMenuWidth As Integer
		Get
			Return m_intProductMenuWidth
		End Get
		Set(intProductMenuWidth As Integer)
			If Not Object.Equals(m_intProductMenuWidth, intProductMenuWidth) Then
				m_intProductMenuWidth = intProductMenuWidth
                m_blnIsDirty = True
                RaisePropertyChanged("ProductMenuWidth")
			End If
		End Set
	End Property
	Public Property ProductMenuHeight As Integer
		Get
			Return m_intProductMenuHeight
		End Get
		Set(intProductMenuHeight As Integer)
			If Not Object.Equals(m_intProductMenuHeight, intProductMenuHeight) Then
				m_intProductMenuHeight = intProductMenuHeight
                m_blnIsDirty = True
                RaisePropertyChanged("ProductMenuHeight")
			End If
		End Set
	End Property
	Public Property ProductMenuText As String
		Get
			Return m_strProductMenuText
		End Get
		Set(strProductMenuText As String)
			' Object.Equals on strings compares ordinally and case-sensitively, so changing "Cola"
			' to "cola" counts as a change. Nothing and an empty string are also treated as
			' different values.
			If Not Object.Equals(m_strProductMenuText, strProductMenuText) Then
				m_strProductMenuText = strProductMenuText
                m_blnIsDirty = True
                RaisePropertyChanged("ProductMenuText")
			End If
		End Set
	End Property
	Public Property ProductMenuImage As Byte()
		Get
			Return m_abytProductMenuImage
		End Get
		Set(abytProductMenuImage As Byte())
            ' There is no equality check here. Arrays would compare by reference anyway, so every
            ' assignment, even of the same array, marks the record dirty and raises the event.
            m_abytProductMenuImage = abytProductMenuImage
            m_blnIsDirty = True
            RaisePropertyChanged("ProductMenuImage")
		End Set
	End Property
	Public Property ProductMenuProductCode As String
		Get
			Return m_strProductMenuProductCode
		End Get
		Set(strProductMenuProductCode As String)
			If Not Object.Equals(m_strProductMenuProductCode, strProductMenuProductCode) Then
				m_strProductMenuProductCode = strProductMenuProductCode
                m_blnIsDirty = True
                RaisePropertyChanged("ProductMenuProductCode")
			End If
		End Set
	End Property
	Public Property ProductMenuFont As String
		Get
			Return m_strProductMenuFont
		End Get
		Set(strProductMenuFont As String)
			If Not Object.Equals(m_strProductMenuFont, strProductMenuFont) Then
				m_strProductMenuFont = strProductMenuFont
                m_blnIsDirty = True
                RaisePropertyChanged("ProductMenuFont")
			End If
		End Set
	End Property
	Public Property ProductMenuFontSize As Nullable(Of Decimal)
		Get
			Return m_decProductMenuFontSize
		End Get
		Set(decProductMenuFontSize As Nullable(Of Decimal))
			' Decimal equality compares numeric value, so replacing 12.0 with 12.00 counts as no
			' change and leaves the dirty flag untouched.
			If Not Object.Equals(m_decProductMenuFontSize, decProductMenuFontSize) Then
				m_decProductMenuFontSize = decProductMenuFontSize
                m_blnIsDirty = True
                RaisePropertyChanged("ProductMenuFontSize")
			End If
		End Set
	End Property
	Public Property ProductMenuFontStyle As Nullable(Of Integer)
		Get
			Return m_intProductMenuFontStyle
		End Get
		Set(intProductMenuFontStyle As Nullable(Of Integer))
			If Not Object.Equals(m_intProductMenuFontStyle, intProductMenuFontStyle) Then
				m_intProductMenuFontStyle = intProductMenuFontStyle
                m_blnIsDirty = True
                RaisePropertyChanged("ProductMenuFontStyle")
			End If
		End Set
	End Property
	Public Property ProductMenuFontAlignment As Nullable(Of Integer)
		Get
			Return m_intProductMenuFontAlignment
		End Get
		Set(intProductMenuFontAlignment As Nullable(Of Integer))
			If Not Object.Equals(m_intProductMenuFontAlignment, intProductMenuFontAlignment) Then
				m_intProductMenuFontAlignment = intProductMenuFontAlignment
                m_blnIsDirty = True
                RaisePropertyChanged("ProductMenuFontAlignment")
			End If
		End Set
	End Property
	Public Property ProductMenuFontColor As Nullable(Of Integer)
		Get
			Return m_intProductMenuFontColor
		End Get
		Set(intProductMenuFontColor As Nullable(Of Integer))
			If Not Object.Equals(m_intProductMenuFontColor, intProductMenuFontColor) Then
				m_intProductMenuFontColor = intProductMenuFontColor
                m_blnIsDirty = True
                RaisePropertyChanged("ProductMenuFontColor")
			End If
		End Set
	End Property
	Public Property ProductMenuFontOutlineColor As Nullable(Of Integer)
		Get
			Return m_intProductMenuFontOutlineColor
		End Get
		Set(intProductMenuFontOutlineColor As Nullable(Of Integer))
			If Not Object.Equals(m_intProductMenuFontOutlineColor, intProductMenuFontOutlineColor) Then
				m_intProductMenuFontOutlineColor = intProductMenuFontOutlineColor
                m_blnIsDirty = True
                RaisePropertyChanged("ProductMenuFontOutlineColor")
			End If
		End Set
	End Property
	Public Property ProductMenuOutlineSize As Nullable(Of Decimal)
		Get
			Return m_decProductMenuOutlineSize
		End Get
		Set(decProductMenuOutlineSize As Nullable(Of Decimal))
			If Not Object.Equals(m_decProductMenuOutlineSize, decProductMenuOutlineSize) Then
				m_decProductMenuOutlineSize = decProductMenuOutlineSize
                m_blnIsDirty = True
                RaisePropertyChanged("ProductMenuOutlineSize")
			End If
		End Set
	End Property
	Public Property ProductMenuBackgroundColor As Nullable(Of Integer)
		Get
			Return m_intProductMenuBackgroundColor
		End Get
		Set(intProductMenuBackgroundColor As Nullable(Of Integer))
			If Not Object.Equals(m_intProductMenuBackgroundColor, intProductMenuBackgroundColor) Then
				m_intProductMenuBackgroundColor = intProductMenuBackgroundColor
                m_blnIsDirty = True
                RaisePropertyChanged("ProductMenuBackgroundColor")
			End If
		End Set
	End Property

#End Region

#Region "Routines"

    ''' <summary>
    ''' Builds a record that is not in the database yet. The key is generated here, so it is known
    ''' before the insert, and the new flag routes the first Save to INSERT. The dirty flag stays
    ''' False. In a bulk merge, that means a new, never-edited record whose key already exists in
    ''' the table is matched but not updated.
    ''' </summary>
    Public Sub New()

        m_gProductMenuGuid = Guid.NewGuid()
        m_blnIsNew = True

    End Sub

	''' <summary>
	''' Reads columns by position, so it only fits readers built from CreateSelect, whose order
	''' matches EscapedSelectFields. Columns 0 to 7 are cast without a DBNull check, and a NULL
	''' there raises InvalidCastException. Fields are written directly, so no PropertyChanged fires,
	''' and the record starts neither new nor dirty.
	''' </summary>
	Protected Sub New(drReader As SqlDataReader)

        m_gProductMenuGuid = CType(drReader(0), Guid)
        ' The null branch wraps the Guid in a Nullable so that the If operator's result type is
        ' Nullable(Of Guid). With a plain Guid in that branch, Nothing would become Guid.Empty
        ' instead of an empty value. The same wrapping is used for every nullable number below.
        m_gProductMenuParentGuid = If(drReader.IsDBNull(1), Nothing, New Nullable(Of Guid)(CType(drReader(1), Guid)))
        m_intProductMenuPage = CType(drReader(2), Integer)
        m_intProductMenuXPos = CType(drReader(3), Integer)
        m_intProductMenuYPos = CType(drReader(4), Integer)
        m_intProductMenuWidth = CType(drReader(5), Integer)
        m_intProductMenuHeight = CType(drReader(6), Integer)
        m_strProductMenuText = CType(drReader(7), String)
        ' If with Nothing and an Object yields Object, which DirectCast then turns into Byte() or
        ' Nothing. A non-binary value in this column would raise InvalidCastException.
        m_abytProductMenuImage = DirectCast(If(drReader.IsDBNull(8), Nothing, drReader(8)), Byte())
        m_strProductMenuProductCode = CType(If(drReader.IsDBNull(9), Nothing, drReader(9)), String)
        m_strProductMenuFont = CType(If(drReader.IsDBNull(10), Nothing, drReader(10)), String)
        m_decProductMenuFontSize = If(drReader.IsDBNull(11), Nothing, New Nullable(Of Decimal)(CType(drReader(11), Decimal)))
        m_intProductMenuFontStyle = If(drReader.IsDBNull(12), Nothing, New Nullable(Of Integer)(CType(drReader(12), Integer)))
        m_intProductMenuFontAlignment = If(drReader.IsDBNull(13), Nothing, New Nullable(Of Integer)(CType(drReader(13), Integer)))
        m_intProductMenuFontColor = If(drReader.IsDBNull(14), Nothing, New Nullable(Of Integer)(CType(drReader(14), Integer)))
        m_intProductMenuFontOutlineColor = If(drReader.IsDBNull(15), Nothing, New Nullable(Of Integer)(CType(drReader(15), Integer)))
        m_decProductMenuOutlineSize = If(drReader.IsDBNull(16), Nothing, New Nullable(Of Decimal)(CType(drReader(16), Decimal)))
        m_intProductMenuBackgroundColor = If(drReader.IsDBNull(17), Nothing, New Nullable(Of Integer)(CType(drReader(17), Integer)))

    End Sub

	''' <summary>
	''' Reads by name through a prebuilt Ordinals map, so it fits any query returning some or all of
	''' the columns in any order, such as a join with prefixed names. An ordinal of -1 means the
	''' column is absent, and the field keeps its default. The key then stays Guid.Empty, because
	''' the generating constructor is not called, and the record is neither new nor dirty.
	''' </summary>
	Public Sub New(drReader As SqlDataReader, oOrdinals As Ordinals)

        If oOrdinals.FieldProductMenuGuid > -1 Then
            m_gProductMenuGuid = CType(drReader(oOrdinals.FieldProductMenuGuid), Guid)
        End If
        If oOrdinals.FieldProductMenuParentGuid > -1 Then
            m_gProductMenuParentGuid = If(drReader.IsDBNull(oOrdinals.FieldProductMenuParentGuid), Nothing, New Nullable(Of Guid)(CType(drReader(oOrdinals.FieldProductMenuParentGuid), Guid)))
        End If
        If oOrdinals.FieldProductMenuPage > -1 Then
            m_intProductMenuPage = CType(drReader(oOrdinals.FieldProductMenuPage), Integer)
        End If
        If oOrdinals.FieldProductMenuXPos > -1 Then
            m_intProductMenuXPos = CType(drReader(oOrdinals.FieldProductMenuXPos), Integer)
        End If
        If oOrdinals.FieldProductMenuYPos > -1 Then
            m_intProductMenuYPos = CType(drReader(oOrdinals.FieldProductMenuYPos), Integer)
        End If
        If oOrdinals.FieldProductMenuWidth > -1 Then
            m_intProductMenuWidth = CType(drReader(oOrdinals.FieldProductMenuWidth), Integer)
        End If
        If oOrdinals.FieldProductMenuHeight > -1 Then
            m_intProductMenuHeight = CType(drReader(oOrdinals.FieldProductMenuHeight), Integer)
        End If
        If oOrdinals.FieldProductMenuText > -1 Then
            ' As in the positional constructor, the text column is cast without a DBNull check, so
            ' a NULL in it raises InvalidCastException.
            m_strProductMenuText = CType(drReader(oOrdinals.FieldProductMenuText), String)
        End If
        If oOrdinals.FieldProductMenuImage > -1 Then
            m_abytProductMenuImage = DirectCast(If(drReader.IsDBNull(oOrdinals.FieldProductMenuImage), Nothing, drReader(oOrdinals.FieldProductMenuImage)), Byte())
        End If
        If oOrdinals.FieldProductMenuProductCode > -1 Then
            m_strProductMenuProductCode = CType(If(drReader.IsDBNull(oOrdinals.FieldProductMenuProductCode), Nothing, drReader(oOrdinals.FieldProductMenuProductCode)), String)
        End If
        If oOrdinals.FieldProductMenuFont > -1 Then
            m_strProductMenuFont = CType(If(drReader.IsDBNull(oOrdinals.FieldProductMenuFont), Nothing, drReader(oOrdinals.FieldProductMenuFont)), String)
        End If
        If oOrdinals.FieldProductMenuFontSize > -1 Then
            m_decProductMenuFontSize = If(drReader.IsDBNull(oOrdinals.FieldProductMenuFontSize), Nothing, New Nullable(Of Decimal)(CType(drReader(oOrdinals.FieldProductMenuFontSize), Decimal)))
        End If
        If oOrdinals.FieldProductMenuFontStyle > -1 Then
            m_intProductMenuFontStyle = If(drReader.IsDBNull(oOrdinals.FieldProductMenuFontStyle), Nothing, New Nullable(Of Integer)(CType(drReader(oOrdinals.FieldProductMenuFontStyle), Integer)))
        End If
        If oOrdinals.FieldProductMenuFontAlignment > -1 Then
            m_intProductMenuFontAlignment = If(drReader.IsDBNull(oOrdinals.FieldProductMenuFontAlignment), Nothing, New Nullable(Of Integer)(CType(drReader(oOrdinals.FieldProductMenuFontAlignment), Integer)))
        End If
        If oOrdinals.FieldProductMenuFontColor > -1 Then
            m_intProductMenuFontColor = If(drReader.IsDBNull(oOrdinals.FieldProductMenuFontColor), Nothing, New Nullable(Of Integer)(CType(drReader(oOrdinals.FieldProductMenuFontColor), Integer)))
        End If
        If oOrdinals.FieldProductMenuFontOutlineColor > -1 Then
            m_intProductMenuFontOutlineColor = If(drReader.IsDBNull(oOrdinals.FieldProductMenuFontOutlineColor), Nothing, New Nullable(Of Integer)(CType(drReader(oOrdinals.FieldProductMenuFontOutlineColor), Integer)))
        End If
        If oOrdinals.FieldProductMenuOutlineSize > -1 Then
            m_decProductMenuOutlineSize = If(drReader.IsDBNull(oOrdinals.FieldProductMenuOutlineSize), Nothing, New Nullable(Of Decimal)(CType(drReader(oOrdinals.FieldProductMenuOutlineSize), Decimal)))
        End If
        If oOrdinals.FieldProductMenuBackgroundColor > -1 Then
            m_intProductMenuBackgroundColor = If(drReader.IsDBNull(oOrdinals.FieldProductMenuBackgroundColor), Nothing, New Nullable(Of Integer)(CType(drReader(oOrdinals.FieldProductMenuBackgroundColor), Integer)))
        End If

    End Sub

    ''' <summary>
    ''' Every setter funnels through here. Handlers run synchronously on the calling thread before
    ''' the setter returns, so a handler that reads the property sees the new value.
    ''' </summary>
    Protected Sub RaisePropertyChanged(strPropertyName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(strPropertyName))
    End Sub

    ''' <summary>
    ''' Fills parameters by index, so their order must match the Add calls in CreateInsert, from 0
    ''' for the key to 17 for the background color. If(x, DBNull.Value) unwraps a filled Nullable or
    ''' reference to its value and turns Nothing into DBNull.Value, which SqlClient sends as SQL
    ''' NULL.
    ''' </summary>
    Protected Sub SetParamsInsert(scCommand As SqlClient.SqlCommand)

        scCommand.Parameters(0).Value = m_gProductMenuGuid
        scCommand.Parameters(1).Value = (If(m_gProductMenuParentGuid, DBNull.Value))
        scCommand.Parameters(2).Value = m_intProductMenuPage
        scCommand.Parameters(3).Value = m_intProductMenuXPos
        scCommand.Parameters(4).Value = m_intProductMenuYPos
        scCommand.Parameters(5).Value = m_intProductMenuWidth
        scCommand.Parameters(6).Value = m_intProductMenuHeight
        ' Text has no DBNull fallback, matching its unchecked read in the reader constructors.
        scCommand.Parameters(7).Value = m_strProductMenuText
        scCommand.Parameters(8).Value = (If(m_abytProductMenuImage, DBNull.Value))
        scCommand.Parameters(9).Value = (If(m_strProductMenuProductCode, DBNull.Value))
        scCommand.Parameters(10).Value = (If(m_strProductMenuFont, DBNull.Value))
        scCommand.Parameters(11).Value = (If(m_decProductMenuFontSize, DBNull.Value))
        scCommand.Parameters(12).Value = (If(m_intProductMenuFontStyle, DBNull.Value))
        scCommand.Parameters(13).Value = (If(m_intProductMenuFontAlignment, DBNull.Value))
        scCommand.Parameters(14).Value = (If(m_intProductMenuFontColor, DBNull.Value))
        scCommand.Parameters(15).Value = (If(m_intProductMenuFontOutlineColor, DBNull.Value))
        scCommand.Parameters(16).Value = (If(m_decProductMenuOutlineSize, DBNull.Value))
        scCommand.Parameters(17).Value = (If(m_intProductMenuBackgroundColor, DBNull.Value))

    End Sub

    ''' <summary>
    ''' Uses the same index layout as SetParamsInsert because CreateUpdate adds its parameters in
    ''' the same order. Parameter 0 appears only in the WHERE clause, so the key column itself is
    ''' never rewritten.
    ''' </summary>
    Protected Sub SetParamsUpdate(scCommand As SqlClient.SqlCommand)

        scCommand.Parameters(0).Value = m_gProductMenuGuid
        scCommand.Parameters(1).Value = (If(m_gProductMenuParentGuid, DBNull.Value))
        scCommand.Parameters(2).Value = m_intProductMenuPage
        scCommand.Parameters(3).Value = m_intProductMenuXPos
        scCommand.Parameters(4).Value = m_intProductMenuYPos
        scCommand.Parameters(5).Value = m_intProductMenuWidth
        scCommand.Parameters(6).Value = m_intProductMenuHeight
        scCommand.Parameters(7).Value = m_strProductMenuText
        scCommand.Parameters(8).Value = (If(m_abytProductMenuImage, DBNull.Value))
        scCommand.Parameters(9).Value = (If(m_strProductMenuProductCode, DBNull.Value))
        scCommand.Parameters(10).Value = (If(m_strProductMenuFont, DBNull.Value))
        scCommand.Parameters(11).Value = (If(m_decProductMenuFontSize, DBNull.Value))
        scCommand.Parameters(12).Value = (If(m_intProductMenuFontStyle, DBNull.Value))
        scCommand.Parameters(13).Value = (If(m_intProductMenuFontAlignment, DBNull.Value))
        scCommand.Parameters(14).Value = (If(m_intProductMenuFontColor, DBNull.Value))
        scCommand.Parameters(15).Value = (If(m_intProductMenuFontOutlineColor, DBNull.Value))
        scCommand.Parameters(16).Value = (If(m_decProductMenuOutlineSize, DBNull.Value))
        scCommand.Parameters(17).Value = (If(m_intProductMenuBackgroundColor, DBNull.Value))

    End Sub

    Protected Sub SetParamsDelete(scCommand As SqlClient.SqlCommand)

        scCommand.Parameters(0).Value = m_gProductMenuGuid

    End Sub

    ''' <summary>
    ''' Writes by index into a row from CreateBulkMergeTable, whose 19 columns end with the modified
    ''' flag at index 18. The temp table's identity column is not part of the DataTable and gets its
    ''' values from the server.
    ''' </summary>
    Protected Sub SetRowMerge(drRow As DataRow)

        drRow(0) = m_gProductMenuGuid
        drRow(1) = (If(m_gProductMenuParentGuid, DBNull.Value))
        drRow(2) = m_intProductMenuPage
        drRow(3) = m_intProductMenuXPos
        drRow(4) = m_intProductMenuYPos
        drRow(5) = m_intProductMenuWidth
        drRow(6) = m_intProductMenuHeight
        drRow(7) = m_strProductMenuText
        drRow(8) = (If(m_abytProductMenuImage, DBNull.Value))
        drRow(9) = (If(m_strProductMenuProductCode, DBNull.Value))
        drRow(10) = (If(m_strProductMenuFont, DBNull.Value))
        drRow(11) = (If(m_decProductMenuFontSize, DBNull.Value))
        drRow(12) = (If(m_intProductMenuFontStyle, DBNull.Value))
        drRow(13) = (If(m_intProductMenuFontAlignment, DBNull.Value))
        drRow(14) = (If(m_intProductMenuFontColor, DBNull.Value))
        drRow(15) = (If(m_intProductMenuFontOutlineColor, DBNull.Value))
        drRow(16) = (If(m_decProductMenuOutlineSize, DBNull.Value))
        drRow(17) = (If(m_intProductMenuBackgroundColor, DBNull.Value))
        ' Becomes the __MODIFIED__ bit. A new but never-edited record sends 0 here and is still
        ' inserted when its key is absent from the table, while a matched row is updated only when
        ' this is 1.
        drRow(18) = m_blnIsDirty

    End Sub

    ''' <summary>
    ''' Fills the single key column of a row from CreateBulkDeleteTable.
    ''' </summary>
    Protected Sub SetRowDelete(drRow As DataRow)

        drRow(0) = m_gProductMenuGuid

    End Sub

    ''' <summary>
    ''' Counts every row of PosProductMenu with no filter. COUNT(*) returns an INT, which arrives as
    ''' Int32 and is converted by CType.
    ''' </summary>
    Public Shared Function GetCount(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Integer
		Using scCommand = CreateCount(Nothing, Nothing, scConnection, stTransaction)
			Return CType(LoadFromScalar(scCommand), Integer)
		End Using
	End Function
    ''' <summary>
    ''' Returns all rows in whatever order the server yields them, since no ORDER BY is passed. An
    ''' empty table gives an empty list, not Nothing.
    ''' </summary>
    Public Shared Function LoadAll(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As List(Of DbPcsPosProductMenu)
        Using scCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
	        Return LoadFromCommandList(scCommand)
        End Using
    End Function
	''' <summary>
	''' Filters on the key through a typed UniqueIdentifier parameter rather than pasted text.
	''' Returns the first row read, or Nothing when no row has that key.
	''' </summary>
	Public Shared Function LoadByID(gProductMenuGuid As Guid, scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing) As DbPcsPosProductMenu
        Dim lstWhere As List(Of String) = New List(Of String)(New String() {"[ProductMenuGuid] = @ProductMenuGuid"})
        Dim lstParams As List(Of SqlParameter) = New List(Of SqlParameter)(New SqlParameter() {CreateParam("@ProductMenuGuid", SqlDbType.UniqueIdentifier, gProductMenuGuid)})
		Using scCommand = CreateSelect(lstWhere.ToArray(), lstParams.ToArray(), Nothing, scConnection, stTransaction)
			Return LoadFromCommand(scCommand)
		End Using
	End Function

	''' <summary>
	''' An unsaved record is inserted, a loaded and changed one is updated, and an unchanged loaded
	''' one is skipped without any database call. Flags are cleared only after ExecuteNonQuery
	''' returns, so if it throws the record keeps its state and a second call issues the same
	''' statement. The UPDATE's row count is not checked, so updating a row that no longer exists
	''' finishes without error.
	''' </summary>
	Public Sub Save(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing)
		If m_blnIsNew Then
			Using scCommand = CreateInsert(scConnection, stTransaction)
				SetParamsInsert(scCommand)
				scCommand.ExecuteNonQuery()
				m_blnIsNew = False
                m_blnIsDirty = False
			End Using
        ElseIf m_blnIsDirty Then
            Using scCommand = CreateUpdate(scConnection, stTransaction)
                SetParamsUpdate(scCommand)
                scCommand.ExecuteNonQuery()
                m_blnIsNew = False
                m_blnIsDirty = False
            End Using
        End If
	End Sub
	''' <summary>
	''' Does nothing for a record that was never saved. Both flags are left as they are, so
	''' afterwards the instance still counts as an existing row.
	''' </summary>
	Public Sub Delete(scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing)
		If Not m_blnIsNew Then
			Using scCommand = CreateDelete(scConnection, stTransaction)
				SetParamsDelete(scCommand)
				scCommand.ExecuteNonQuery()
			End Using
		End If
	End Sub

	''' <summary>
	''' Sends only new or dirty records, then merges with insert and update enabled and delete
	''' disabled, so rows missing from the list stay in the table. Example: of five records, one new
	''' and one edited, two reach #Source and the result is typically one insert and one update,
	''' Total 2. An empty or all-clean list still runs the temp-table round trip and returns zeros.
	''' </summary>
	Public Shared Function Save(lstRecords As List(Of DbPcsPosProductMenu), scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing) As Changes
		Dim lstFiltered As LinkedList(Of DbPcsPosProductMenu) = New LinkedList(Of DbPcsPosProductMenu)()
		For Each oRecord In lstRecords
            If oRecord.m_blnIsNew OrElse oRecord.m_blnIsDirty Then
				lstFiltered.AddLast(oRecord)
			End If
		Next
		Return BulkMerge(lstFiltered.ToArray(), True, True, False, scConnection, stTransaction)
	End Function

	''' <summary>
	''' Makes the table match the list. Every record is sent, unknown keys are inserted, and matched
	''' records with the dirty flag set are updated. Because no partition fields are passed, every
	''' table row whose key is not in the list is deleted, so an empty list deletes all rows of
	''' PosProductMenu.
	''' </summary>
	Public Shared Function Sync(lstRecords As List(Of DbPcsPosProductMenu), scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing) As Changes
		Return BulkMerge(lstRecords.ToArray(), True, True, True, scConnection, stTransaction)
	End Function

	''' <summary>
	''' Deletes by key in one statement and returns the number of rows the server removed. Records
	''' never saved are sent too and simply match nothing, and no flags are changed.
	''' </summary>
	Public Shared Function Delete(lstRecords As List(Of DbPcsPosProductMenu), scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing) As Integer
		Return BulkDelete(lstRecords.ToArray(), scConnection, stTransaction)
	End Function

	''' <summary>
	''' Creates #Source before the Try, so a failed create throws straight out with nothing to drop.
	''' Any later failure is caught so the cleanup can run first, and is then rethrown. On success,
	''' or when there is no transaction, the temp table is dropped. When a caller's transaction is
	''' present and a step fails, the drop is skipped and the table is left to the transaction's
	''' rollback or the end of the session.
	''' </summary>
	Protected Shared Function BulkMerge(atRecords As DbPcsPosProductMenu(), blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, scConnection As SqlConnection, stTransaction As SqlTransaction) As Changes
		Dim oReturn As Changes
		Dim oException As Exception = Nothing
		CreateMergeSourceTempTable(scConnection, stTransaction)
		Try
			UploadMergeRecordsToTemp(atRecords, scConnection, stTransaction)
			Using scMerge = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)
				oReturn = ProcessMerge(atRecords, scMerge, scConnection, stTransaction)
			End Using
		Catch ex As Exception
			oException = ex
		Finally
			If oException Is Nothing OrElse stTransaction Is Nothing Then DropSourceTempTable(scConnection, stTransaction)
		End Try
		If oException IsNot Nothing Then Throw oException
		' Runs only after the merge succeeded. Every record passed in is marked saved and clean,
		' including records the MERGE matched but did not update.
		For Each oRecord In atRecords
			oRecord.m_blnIsNew = False
            oRecord.m_blnIsDirty = False
		Next
		Return oReturn
	End Function
	''' <summary>
	''' Uses the same frame and cleanup rule as BulkMerge, with a key-only temp table. Keys are bulk
	''' copied into #Source, and a joined DELETE removes matching rows. The DataTable is disposed in
	''' its own Finally before the delete runs, since its rows are already on the server by then.
	''' </summary>
	Protected Shared Function BulkDelete(atRecords As DbPcsPosProductMenu(), scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As Integer
		Dim intReturn As Integer
		Dim oException As Exception = Nothing
		CreateDeleteSourceTempTable(scConnection, stTransaction)
		Try
			Dim dtTable As DataTable = CreateBulkDeleteTable()
			Try
				For Each oRecord In atRecords
					Dim drRow As DataRow = dtTable.NewRow()
					oRecord.SetRowDelete(drRow)
					dtTable.Rows.Add(drRow)
				Next
                ' Passing the caller's transaction makes the copy part of it. Create, copy and
                ' delete must all run on this one connection, because #Source exists only in its
                ' session. Mappings are added by column name rather than left to SqlBulkCopy's
                ' default positional mapping.
                Using sbcBulk As SqlBulkCopy = New SqlBulkCopy(scConnection, SqlBulkCopyOptions.[Default], stTransaction)
                    sbcBulk.DestinationTableName = "#Source"
                    For Each dcColumn As DataColumn In dtTable.Columns
                        sbcBulk.ColumnMappings.Add(New SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
                    Next
                    sbcBulk.WriteToServer(dtTable)
                End Using
			Finally
                If dtTable IsNot Nothing Then DirectCast(dtTable, IDisposable).Dispose()
			End Try
			Using scDelete = CreateBulkDelete(scConnection, stTransaction)
				intReturn = CInt(scDelete.ExecuteNonQuery())
			End Using
		Catch ex As Exception
			oException = ex
		Finally
			If oException Is Nothing OrElse stTransaction Is Nothing Then DropSourceTempTable(scConnection, stTransaction)
		End Try
		If oException IsNot Nothing Then Throw oException
		Return intReturn
	End Function

	Protected Shared Function ProcessMerge(atRecords As DbPcsPosProductMenu(), scMerge As SqlCommand, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As Changes
		Dim intInserted As Integer
		Dim intUpdated As Integer
		Dim intDeleted As Integer
		Using drReader = scMerge.ExecuteReader()
			Try
                While drReader.Read()
                    Dim oActionResult As String = CStr(drReader(0)).ToLower()
                    If oActionResult = "insert" Then
                        intInserted = intInserted + 1
                    ElseIf oActionResult = "update" Then
                        intUpdated = intUpdated + 1
                    ElseIf oActionResult = "delete" Then
                        intDeleted = intDeleted + 1
                    End If
                End While
            Finally
				drReader.Close()
			End Try
		End Using
		Return New Changes(intInserted, intUpdated, intDeleted)
	End Function

	''' <summary>
	''' Builds one DataRow per record through SetRowMerge and bulk copies them into #Source. Mapping
	''' by name lines up the 19 DataTable columns with their namesakes in the 20-column temp table
	''' and leaves __RecordIndex__ to its identity default, which the server numbers from 0 upward.
	''' </summary>
	Protected Shared Sub UploadMergeRecordsToTemp(atRecords As DbPcsPosProductMenu(), scConnection As SqlConnection, stTransaction As SqlTransaction)
		Dim dtTable As DataTable = CreateBulkMergeTable()
		Try
			For Each oRecord In atRecords
                Dim drRow As DataRow = dtTable.NewRow()
                oRecord.SetRowMerge(drRow)
                dtTable.Rows.Add(drRow)
			Next
            Using sbcBulk As SqlBulkCopy = New SqlBulkCopy(scConnection, SqlBulkCopyOptions.[Default], stTransaction)
                sbcBulk.DestinationTableName = "#Source"
                For Each dcColumn As DataColumn In dtTable.Columns
				    sbcBulk.ColumnMappings.Add(New SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
			    Next
                sbcBulk.WriteToServer(dtTable)
            End Using
		Finally
			If dtTable IsNot Nothing Then DirectCast(dtTable, IDisposable).Dispose()
		End Try
	End Sub
	''' <summary>
	''' The # prefix makes this a local temp table, visible only to this connection's session. Data
	''' columns mirror PosProductMenu, __RecordIndex__ counts from 0 in steps of 1, and the flag
	''' column is NOT NULL, so every uploaded row must carry a flag. A second create on the same
	''' session before a drop fails because #Source already exists.
	''' </summary>
	Protected Shared Sub CreateMergeSourceTempTable(scConnection As SqlConnection, stTransaction As SqlTransaction)
        Dim strSQL As String = "CREATE TABLE [#Source] ([ProductMenuGuid] UNIQUEIDENTIFIER, [ProductMenuParentGuid] UNIQUEIDENTIFIER, [ProductMenuPage] INT, [ProductMenuXPos] INT, [ProductMenuYPos] INT, [ProductMenuWidth] INT, [ProductMenuHeight] INT, [ProductMenuText] NVARCHAR(MAX), [ProductMenuImage] IMAGE, [ProductMenuProductCode] VARCHAR(MAX), [ProductMenuFont] VARCHAR(MAX), [ProductMenuFontSize] DECIMAL(29,9), [ProductMenuFontStyle] INT, [ProductMenuFontAlignment] INT, [ProductMenuFontColor] INT, [ProductMenuFontOutlineColor] INT, [ProductMenuOutlineSize] DECIMAL(29,9), [ProductMenuBackgroundColor] INT, [__RecordIndex__] BIGINT IDENTITY(0, 1), [" & BULK_MERGE_MODIFIED_FLAG_FIELD & "] BIT NOT NULL)"
		Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
			scCommand.CommandTimeout = SQLTIMEOUT
			scCommand.ExecuteNonQuery()
		End Using
	End Sub
	''' <summary>
	''' Holds only keys for the bulk delete. It shares the name #Source with the merge table, so a
	''' merge and a delete cannot overlap on one connection.
	''' </summary>
	Protected Shared Sub CreateDeleteSourceTempTable(scConnection As SqlConnection, stTransaction As SqlTransaction)
        Dim strSQL As String = "CREATE TABLE [#Source] ([ProductMenuGuid] UNIQUEIDENTIFIER)"
		Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
			scCommand.CommandTimeout = SQLTIMEOUT
			scCommand.ExecuteNonQuery()
		End Using
	End Sub

	''' <summary>
	''' Shared by both bulk paths; it drops whichever #Source the current session created.
	''' </summary>
	Protected Shared Sub DropSourceTempTable(scConnection As SqlConnection, stTransaction As SqlTransaction)
        Dim strSQL As String = "DROP TABLE [#Source]"
		Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
			scCommand.CommandTimeout = SQLTIMEOUT
			scCommand.ExecuteNonQuery()
		End Using
	End Sub
    ''' <summary>
    ''' Column names must equal the temp-table names for the by-name bulk copy mappings, and the
    ''' column order must match the indexes written by SetRowMerge. The DataColumns accept DBNull,
    ''' which is how an absent value reaches #Source as NULL.
    ''' </summary>
    Protected Shared Function CreateBulkMergeTable() As DataTable

        Dim dtReturn As DataTable = New DataTable("PosProductMenu")
        dtReturn.Columns.AddRange(New DataColumn() {
            New DataColumn("ProductMenuGuid", GetType(Guid)),
            New DataColumn("ProductMenuParentGuid", GetType(Guid)),
            New DataColumn("ProductMenuPage", GetType(Integer)),
            New DataColumn("ProductMenuXPos", GetType(Integer)),
            New DataColumn("ProductMenuYPos", GetType(Integer)),
            New DataColumn("ProductMenuWidth", GetType(Integer)),
            New DataColumn("ProductMenuHeight", GetType(Integer)),
            New DataColumn("ProductMenuText", GetType(String)),
            New DataColumn("ProductMenuImage", GetType(Byte())),
            New DataColumn("ProductMenuProductCode", GetType(String)),
            New DataColumn("ProductMenuFont", GetType(String)),
            New DataColumn("ProductMenuFontSize", GetType(Decimal)),
            New DataColumn("ProductMenuFontStyle", GetType(Integer)),
            New DataColumn("ProductMenuFontAlignment", GetType(Integer)),
            New DataColumn("ProductMenuFontColor", GetType(Integer)),
            New DataColumn("ProductMenuFontOutlineColor", GetType(Integer)),
            New DataColumn("ProductMenuOutlineSize", GetType(Decimal)),
            New DataColumn("ProductMenuBackgroundColor", GetType(Integer)),
            New DataColumn(BULK_MERGE_MODIFIED_FLAG_FIELD, GetType(Boolean))
        })
        Return(dtReturn)
    End Function

    Protected Shared Function CreateBulkDeleteTable() As DataTable
        Dim dtReturn As DataTable = New DataTable("PosProductMenu")
        dtReturn.Columns.AddRange(New DataColumn() {
            New DataColumn("ProductMenuGuid", GetType(Guid))
         })
        Return(dtReturn)
    End Function

    ''' <summary>
    ''' ExecuteScalar returns the first column of the first row, or Nothing when the query returns
    ''' no rows.
    ''' </summary>
    Protected Shared Function LoadFromScalar(scCommand As SqlCommand) As Object
        Return scCommand.ExecuteScalar()
    End Function

    ''' <summary>
    ''' Reads at most one row and builds it with the positional constructor, so the command must
    ''' come from CreateSelect. Any further rows are ignored.
    ''' </summary>
    Protected Shared Function LoadFromCommand(scCommand As SqlCommand) As DbPcsPosProductMenu
        Dim oReturn As DbPcsPosProductMenu = Nothing
        Using drReader = scCommand.ExecuteReader()
            Try
                If drReader.Read() Then
                    oReturn = New DbPcsPosProductMenu(drReader)
                End If
            Finally
                drReader.Close()
            End Try
        End Using
        Return oReturn
    End Function

    ''' <summary>
    ''' Builds one record per row with the positional constructor, in reader order. The reader is
    ''' closed even when a cast fails midway, and the exception then escapes with no partial list
    ''' returned.
    ''' </summary>
    Protected Shared Function LoadFromCommandList(scCommand As SqlCommand) As List(Of DbPcsPosProductMenu)
        Dim lstReturn As List(Of DbPcsPosProductMenu) = New List(Of DbPcsPosProductMenu)()
        Using drReader = scCommand.ExecuteReader()
            Try
                While drReader.Read()
                    lstReturn.Add(New DbPcsPosProductMenu(drReader))
                End While
            Finally
                drReader.Close()
            End Try
        End Using
        Return lstReturn
    End Function

    ''' <summary>
    ''' Returns a typed parameter with its value already set. Values are passed as given, so a
    ''' caller wanting SQL NULL supplies DBNull.Value.
    ''' </summary>
    Protected Shared Function CreateParam(strName As String, sdtType As SqlDbType, objValue As Object) As SqlParameter
        Return New SqlParameter(strName, sdtType) With {.Value = objValue}
    End Function

    ''' <summary>
    ''' Each filter string is wrapped in parentheses and joined with AND. For example, {"A = 1", "B
    ''' = 2 OR C = 3"} becomes WHERE (A = 1) AND (B = 2 OR C = 3) on two lines, so an OR inside one
    ''' filter cannot leak into another. Filter text is pasted into the SQL as is, with values
    ''' supplied through aspParams. The caller disposes the returned command.
    ''' </summary>
    Protected Shared Function CreateCount(astrWhere As String(), aspParams As SqlParameter(), scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Dim strSQL As String = "SELECT COUNT(*)" & vbCrLf & "FROM [PosProductMenu]"
        If astrWhere IsNot Nothing AndAlso astrWhere.Length > 0 Then
            strSQL = strSQL & vbCrLf & "WHERE (" & String.Join(")" & vbCrLf & "AND (", astrWhere) & ")"
        End If
        Dim scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
        scCommand.CommandTimeout = SQLTIMEOUT
        If aspParams IsNot Nothing AndAlso aspParams.Length > 0 Then
            scCommand.Parameters.AddRange(aspParams)
        End If
        Return scCommand
    End Function

    ''' <summary>
    ''' Overload without a row limit. Passing -1 selects the branch that omits TOP.
    ''' </summary>
    Protected Shared Function CreateSelect(astrWhere As String(), aspParams As SqlParameter(), astrSort As String(), scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Return CreateSelect(astrWhere, aspParams, astrSort, -1, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Any negative limit omits TOP, while 0 or more adds TOP (n): 10 gives SELECT TOP (10) and 0
    ''' returns no rows. Filters combine as in CreateCount, and sort terms are joined with commas,
    ''' e.g. {"[ProductMenuPage]", "[ProductMenuYPos] DESC"}. The column list keeps the order the
    ''' positional reader constructor relies on.
    ''' </summary>
    Protected Shared Function CreateSelect(astrWhere As String(), aspParams As SqlParameter(), astrSort As String(), intLimit As Integer, scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Dim strSQL As String
        If intLimit < 0 Then
            strSQL = "SELECT "
        Else
            strSQL = "SELECT TOP (" & CStr(intLimit) & ") "
        End If
        strSQL &= "[ProductMenuGuid], [ProductMenuParentGuid], [ProductMenuPage], [ProductMenuXPos], [ProductMenuYPos], [ProductMenuWidth], [ProductMenuHeight], [ProductMenuText], [ProductMenuImage], [ProductMenuProductCode], [ProductMenuFont], [ProductMenuFontSize], [ProductMenuFontStyle], [ProductMenuFontAlignment], [ProductMenuFontColor], [ProductMenuFontOutlineColor], [ProductMenuOutlineSize], [ProductMenuBackgroundColor]" & vbCrLf & "FROM [PosProductMenu]"
        If astrWhere IsNot Nothing AndAlso astrWhere.Length > 0 Then
            strSQL = strSQL & vbCrLf & "WHERE (" & String.Join(")" & vbCrLf & "AND (", astrWhere) & ")"
        End If
        If astrSort IsNot Nothing AndAlso astrSort.Length > 0 Then
            strSQL = strSQL & vbCrLf & "ORDER BY " & String.Join(", ", astrSort)
        End If
        Dim scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
        scCommand.CommandTimeout = SQLTIMEOUT
        If aspParams IsNot Nothing AndAlso aspParams.Length > 0 Then
            scCommand.Parameters.AddRange(aspParams)
        End If
        Return scCommand
    End Function

    ''' <summary>
    ''' Parameters are declared with types but no values or sizes, and SetParamsInsert fills them by
    ''' index, so the Add order here defines that index layout. With no size given, SqlClient takes
    ''' the length of variable-length values from the values themselves.
    ''' </summary>
    Protected Shared Function CreateInsert(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Dim strSQL As String = "INSERT INTO [PosProductMenu] ([ProductMenuGuid], [ProductMenuParentGuid], [ProductMenuPage], [ProductMenuXPos], [ProductMenuYPos], [ProductMenuWidth], [ProductMenuHeight], [ProductMenuText], [ProductMenuImage], [ProductMenuProductCode], [ProductMenuFont], [ProductMenuFontSize], [ProductMenuFontStyle], [ProductMenuFontAlignment], [ProductMenuFontColor], [ProductMenuFontOutlineColor], [ProductMenuOutlineSize], [ProductMenuBackgroundColor])" & vbCrLf & "VALUES (@ProductMenuGuid, @ProductMenuParentGuid, @ProductMenuPage, @ProductMenuXPos, @ProductMenuYPos, @ProductMenuWidth, @ProductMenuHeight, @ProductMenuText, @ProductMenuImage, @ProductMenuProductCode, @ProductMenuFont, @ProductMenuFontSize, @ProductMenuFontStyle, @ProductMenuFontAlignment, @ProductMenuFontColor, @ProductMenuFontOutlineColor, @ProductMenuOutlineSize, @ProductMenuBackgroundColor)"
        Dim scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
        scCommand.CommandTimeout = SQLTIMEOUT
        scCommand.Parameters.Add("@ProductMenuGuid", SqlDbType.UniqueIdentifier)
        scCommand.Parameters.Add("@ProductMenuParentGuid", SqlDbType.UniqueIdentifier)
        scCommand.Parameters.Add("@ProductMenuPage", SqlDbType.Int)
        scCommand.Parameters.Add("@ProductMenuXPos", SqlDbType.Int)
        scCommand.Parameters.Add("@ProductMenuYPos", SqlDbType.Int)
        scCommand.Parameters.Add("@ProductMenuWidth", SqlDbType.Int)
        scCommand.Parameters.Add("@ProductMenuHeight", SqlDbType.Int)
        scCommand.Parameters.Add("@ProductMenuText", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@ProductMenuImage", SqlDbType.Image)
        scCommand.Parameters.Add("@ProductMenuProductCode", SqlDbType.VarChar)
        scCommand.Parameters.Add("@ProductMenuFont", SqlDbType.VarChar)
        scCommand.Parameters.Add("@ProductMenuFontSize", SqlDbType.Decimal)
        scCommand.Parameters.Add("@ProductMenuFontStyle", SqlDbType.Int)
        scCommand.Parameters.Add("@ProductMenuFontAlignment", SqlDbType.Int)
        scCommand.Parameters.Add("@ProductMenuFontColor", SqlDbType.Int)
        scCommand.Parameters.Add("@ProductMenuFontOutlineColor", SqlDbType.Int)
        scCommand.Parameters.Add("@ProductMenuOutlineSize", SqlDbType.Decimal)
        scCommand.Parameters.Add("@ProductMenuBackgroundColor", SqlDbType.Int)
        Return scCommand
    End Function

    ''' <summary>
    ''' Every non-key column is rewritten with the instance's values, whether or not it changed. The
    ''' key appears last in the SQL but is added first, because SqlClient binds by name and only the
    ''' index layout used by SetParamsUpdate matters here.
    ''' </summary>
    Protected Shared Function CreateUpdate(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Dim strSQL As String = "UPDATE [PosProductMenu]" & vbCrLf & "SET [ProductMenuParentGuid] = @ProductMenuParentGuid, [ProductMenuPage] = @ProductMenuPage, [ProductMenuXPos] = @ProductMenuXPos, [ProductMenuYPos] = @ProductMenuYPos, [ProductMenuWidth] = @ProductMenuWidth, [ProductMenuHeight] = @ProductMenuHeight, [ProductMenuText] = @ProductMenuText, [ProductMenuImage] = @ProductMenuImage, [ProductMenuProductCode] = @ProductMenuProductCode, [ProductMenuFont] = @ProductMenuFont, [ProductMenuFontSize] = @ProductMenuFontSize, [ProductMenuFontStyle] = @ProductMenuFontStyle, [ProductMenuFontAlignment] = @ProductMenuFontAlignment, [ProductMenuFontColor] = @ProductMenuFontColor, [ProductMenuFontOutlineColor] = @ProductMenuFontOutlineColor, [ProductMenuOutlineSize] = @ProductMenuOutlineSize, [ProductMenuBackgroundColor] = @ProductMenuBackgroundColor" & vbCrLf & "WHERE ([ProductMenuGuid] = @ProductMenuGuid)"
        Dim scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
        scCommand.CommandTimeout = SQLTIMEOUT
        scCommand.Parameters.Add("@ProductMenuGuid", SqlDbType.UniqueIdentifier)
        scCommand.Parameters.Add("@ProductMenuParentGuid", SqlDbType.UniqueIdentifier)
        scCommand.Parameters.Add("@ProductMenuPage", SqlDbType.Int)
        scCommand.Parameters.Add("@ProductMenuXPos", SqlDbType.Int)
        scCommand.Parameters.Add("@ProductMenuYPos", SqlDbType.Int)
        scCommand.Parameters.Add("@ProductMenuWidth", SqlDbType.Int)
        scCommand.Parameters.Add("@ProductMenuHeight", SqlDbType.Int)
        scCommand.Parameters.Add("@ProductMenuText", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@ProductMenuImage", SqlDbType.Image)
        scCommand.Parameters.Add("@ProductMenuProductCode", SqlDbType.VarChar)
        scCommand.Parameters.Add("@ProductMenuFont", SqlDbType.VarChar)
        scCommand.Parameters.Add("@ProductMenuFontSize", SqlDbType.Decimal)
        scCommand.Parameters.Add("@ProductMenuFontStyle", SqlDbType.Int)
        scCommand.Parameters.Add("@ProductMenuFontAlignment", SqlDbType.Int)
        scCommand.Parameters.Add("@ProductMenuFontColor", SqlDbType.Int)
        scCommand.Parameters.Add("@ProductMenuFontOutlineColor", SqlDbType.Int)
        scCommand.Parameters.Add("@ProductMenuOutlineSize", SqlDbType.Decimal)
        scCommand.Parameters.Add("@ProductMenuBackgroundColor", SqlDbType.Int)
        Return scCommand
    End Function

    ''' <summary>
    ''' A single key parameter at index 0, filled by SetParamsDelete.
    ''' </summary>
    Protected Shared Function CreateDelete(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Dim strSQL As String = "DELETE FROM [PosProductMenu]" & vbCrLf & "WHERE [ProductMenuGuid] = @ProductMenuGuid"
        Dim scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
        scCommand.CommandTimeout = SQLTIMEOUT
        scCommand.Parameters.Add("@ProductMenuGuid", SqlDbType.UniqueIdentifier)
        Return scCommand
    End Function

    Protected Shared Function CreateBulkMerge(blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, astrPartitionFields As String(), scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        ' @Output collects one row per affected record. The ON clause matches keys that are equal
        ' or both NULL, which is a null-safe equality. Records from this class never send a NULL
        ' key, so the second branch only pairs NULL-key rows already present in #Source and the
        ' table.
        Dim strSQL As String = "DECLARE @Output TABLE([__Action__] NVARCHAR(10), [__RecordIndex__] BIGINT);" & vbCrLf & "MERGE INTO [PosProductMenu] AS d" & vbCrLf & "USING [#Source] AS s" & vbCrLf & "ON (((d.[ProductMenuGuid] IS NOT NULL AND s.[ProductMenuGuid] IS NOT NULL AND d.[ProductMenuGuid] = s.[ProductMenuGuid]) OR (d.[ProductMenuGuid] IS NULL AND s.[ProductMenuGuid] IS NULL)))" & vbCrLf
        ' Partition fields add an equality term per field to the ON clause, escaped by
        ' EscapeSqlName, so matching happens only within equal partition values. The callers shown
        ' here always pass Nothing.
        If astrPartitionFields IsNot Nothing AndAlso astrPartitionFields.Length > 0 Then
            strSQL = strSQL & "AND (" & String.Join(") AND (", astrPartitionFields.Select(Function(strField As String) "d." & EscapeSqlName(strField) & " = s." & EscapeSqlName(strField)).ToArray()) & ")" & vbCrLf
        End If
        ' Unmatched source rows are inserted whatever their __MODIFIED__ value, so new records are
        ' written even when never edited.
        If blnInsert Then
            strSQL &= "WHEN NOT MATCHED BY TARGET" & vbCrLf
            strSQL &= "    THEN INSERT ([ProductMenuGuid], [ProductMenuParentGuid], [ProductMenuPage], [ProductMenuXPos], [ProductMenuYPos], [ProductMenuWidth], [ProductMenuHeight], [ProductMenuText], [ProductMenuImage], [ProductMenuProductCode], [ProductMenuFont], [ProductMenuFontSize], [ProductMenuFontStyle], [ProductMenuFontAlignment], [ProductMenuFontColor], [ProductMenuFontOutlineColor], [ProductMenuOutlineSize], [ProductMenuBackgroundColor])" & vbCrLf
            strSQL &= "    VALUES (s.[ProductMenuGuid], s.[ProductMenuParentGuid], s.[ProductMenuPage], s.[ProductMenuXPos], s.[ProductMenuYPos], s.[ProductMenuWidth], s.[ProductMenuHeight], s.[ProductMenuText], s.[ProductMenuImage], s.[ProductMenuProductCode], s.[ProductMenuFont], s.[ProductMenuFontSize], s.[ProductMenuFontStyle], s.[ProductMenuFontAlignment], s.[ProductMenuFontColor], s.[ProductMenuFontOutlineColor], s.[ProductMenuOutlineSize], s.[ProductMenuBackgroundColor])" & vbCrLf
        End If
        ' With partition fields, only destination rows whose partition columns equal parameters
        ' named @field are deleted, and those parameters must be added to the returned command by
        ' the caller. Without partition fields, every destination row missing from #Source is
        ' deleted.
        If blnDelete Then
            If astrPartitionFields IsNot Nothing AndAlso astrPartitionFields.Length > 0 Then
                strSQL = strSQL & "WHEN NOT MATCHED BY SOURCE AND (" & String.Join(") AND (", astrPartitionFields.Select(Function(strField As String) "d." & EscapeSqlName(strField) & " = @" & strField).ToArray()) & ")" & vbCrLf
            Else
                strSQL &= "WHEN NOT MATCHED BY SOURCE" & vbCrLf
            End If
            strSQL &= "    THEN DELETE" & vbCrLf
        End If
        If blnUpdate Then
            ' The flag column is left unqualified. It exists only in #Source, so it resolves to
            ' the source row, and a matched row with flag 0 is left untouched and produces no
            ' output row.
            strSQL = strSQL & "WHEN MATCHED AND " & EscapeSqlName(BULK_MERGE_MODIFIED_FLAG_FIELD) & " = 1" & vbCrLf
            strSQL &= "    THEN UPDATE SET d.[ProductMenuParentGuid] = s.[ProductMenuParentGuid], d.[ProductMenuPage] = s.[ProductMenuPage], d.[ProductMenuXPos] = s.[ProductMenuXPos], d.[ProductMenuYPos] = s.[ProductMenuYPos], d.[ProductMenuWidth] = s.[ProductMenuWidth], d.[ProductMenuHeight] = s.[ProductMenuHeight], d.[ProductMenuText] = s.[ProductMenuText], d.[ProductMenuImage] = s.[ProductMenuImage], d.[ProductMenuProductCode] = s.[ProductMenuProductCode], d.[ProductMenuFont] = s.[ProductMenuFont], d.[ProductMenuFontSize] = s.[ProductMenuFontSize], d.[ProductMenuFontStyle] = s.[ProductMenuFontStyle], d.[ProductMenuFontAlignment] = s.[ProductMenuFontAlignment], d.[ProductMenuFontColor] = s.[ProductMenuFontColor], d.[ProductMenuFontOutlineColor] = s.[ProductMenuFontOutlineColor], d.[ProductMenuOutlineSize] = s.[ProductMenuOutlineSize], d.[ProductMenuBackgroundColor] = s.[ProductMenuBackgroundColor]" & vbCrLf
        End If
        ' For deleted rows there is no source row, so __RecordIndex__ comes out NULL. The
        ' semicolon ends the MERGE, which SQL Server requires, and the SELECT then hands the
        ' collected rows to ProcessMerge as the reader's result set.
        strSQL &= "OUTPUT $action, s.[__RecordIndex__] INTO @Output;" & vbCrLf
        strSQL &= "SELECT * FROM @Output"
        Return New SqlCommand(strSQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
    End Function

    ''' <summary>
    ''' Removes every table row whose key appears in #Source, using the same null-safe match as the
    ''' merge. A key listed twice in #Source still deletes its row only once, so the count reflects
    ''' rows removed, not keys sent.
    ''' </summary>
    Protected Shared Function CreateBulkDelete(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Dim strSQL As String = "DELETE d" & vbCrLf & "FROM [PosProductMenu] d" & vbCrLf & "INNER JOIN [#Source] s ON (((d.[ProductMenuGuid] IS NOT NULL AND s.[ProductMenuGuid] IS NOT NULL AND d.[ProductMenuGuid] = s.[ProductMenuGuid]) OR (d.[ProductMenuGuid] IS NULL AND s.[ProductMenuGuid] IS NULL)))"
        Return New SqlCommand(strSQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
    End Function

    ''' <summary>
    ''' Brackets a name and doubles each closing bracket, so Page]X becomes [Page]]X] and a field
    ''' name cannot end the quoted identifier early.
    ''' </summary>
    Protected Shared Function EscapeSqlName(strName As String) As String
        Return "[" & strName.Replace("]", "]]") & "]"
    End Function

#End Region

#Region "Async Routines"

    ''' <summary>
    ''' Awaitable form of Delete with the same rule: records never saved issue no statement, and
    ''' flags stay as they are.
    ''' </summary>
    Public Async Function DeleteAsync(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task
        If Not m_blnIsNew Then
            Using scCommand = CreateDelete(scConnection, stTransaction)
                SetParamsDelete(scCommand)
                Await scCommand.ExecuteNonQueryAsync()
            End Using
        End If
    End Function

    ''' <summary>
    ''' Same filtering as Save: only new or dirty records are sent, and delete stays off.
    ''' </summary>
    Public Shared Async Function SaveAsync(lstRecords As List(Of DbPcsPosProductMenu), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task(Of Changes)
        Dim lstFiltered As LinkedList(Of DbPcsPosProductMenu) = New LinkedList(Of DbPcsPosProductMenu)()
        For Each oRecord In lstRecords
            If oRecord.m_blnIsNew OrElse oRecord.m_blnIsDirty Then
                lstFiltered.AddLast(oRecord)
            End If
        Next
        Return Await BulkMergeAsync(lstFiltered.ToArray(), True, True, False, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Same semantics as Sync: an empty list removes every row of PosProductMenu.
    ''' </summary>
    Public Shared Async Function SyncAsync(lstRecords As List(Of DbPcsPosProductMenu), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task(Of Changes)
        Return Await BulkMergeAsync(lstRecords.ToArray(), True, True, True, scConnection, stTransaction)
    End Function

    Public Shared Async Function DeleteAsync(lstRecords As List(Of DbPcsPosProductMenu), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task(Of Integer)
        Return Await BulkDeleteAsync(lstRecords.ToArray(), scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Follows the same order of steps and cleanup rule as BulkMerge. Visual Basic does not allow
    ''' Await inside a Finally block, so the temp table is dropped with the synchronous
    ''' DropSourceTempTable.
    ''' </summary>
    Protected Shared Async Function BulkMergeAsync(atRecords As DbPcsPosProductMenu(), blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, scConnection As SqlConnection, stTransaction As SqlTransaction) As Task(Of Changes)
        Dim oReturn As Changes
        Dim oException As Exception = Nothing
        Await CreateMergeSourceTempTableAsync(scConnection, stTransaction)
        Try
            Await UploadMergeRecordsToTempAsync(atRecords, scConnection, stTransaction)
            Using scMerge = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)
                oReturn = Await ProcessMergeAsync(atRecords, scMerge, scConnection, stTransaction)
            End Using
        Catch ex As Exception
            oException = ex
        Finally
            If oException Is Nothing OrElse stTransaction Is Nothing Then DropSourceTempTable(scConnection, stTransaction)
        End Try
        If oException IsNot Nothing Then Throw oException
        For Each oRecord In atRecords
            oRecord.m_blnIsNew = False
            oRecord.m_blnIsDirty = False
        Next
        Return oReturn
    End Function

    ''' <summary>
    ''' Same order, cleanup rule and return value as BulkDelete. The drop in Finally is likewise
    ''' synchronous, because Await cannot appear there.
    ''' </summary>
    Protected Shared Async Function BulkDeleteAsync(atRecords As DbPcsPosProductMenu(), scConnection As SqlConnection, stTransaction As SqlTransaction) As Task(Of Integer)
        Dim intReturn As Integer
        Dim oException As Exception = Nothing
        Await CreateDeleteSourceTempTableAsync(scConnection, stTransaction)
        Try
            Dim dtTable As DataTable = CreateBulkDeleteTable()
            Try
                For Each oRecord In atRecords
                    Dim drRow As DataRow = dtTable.NewRow()
                    oRecord.SetRowDelete(drRow)
                    dtTable.Rows.Add(drRow)
                Next
                Using sbcBulk As SqlBulkCopy = New SqlBulkCopy(scConnection, SqlBulkCopyOptions.[Default], stTransaction)
                    sbcBulk.DestinationTableName = "#Source"
                    For Each dcColumn As DataColumn In dtTable.Columns
                        sbcBulk.ColumnMappings.Add(New SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
                    Next
                    Await sbcBulk.WriteToServerAsync(dtTable)
                End Using
            Finally
                If dtTable IsNot Nothing Then DirectCast(dtTable, IDisposable).Dispose()
            End Try
            Using scDelete = CreateBulkDelete(scConnection, stTransaction)
                intReturn = Await scDelete.ExecuteNonQueryAsync()
            End Using
        Catch ex As Exception
            oException = ex
        Finally
            If oException Is Nothing OrElse stTransaction Is Nothing Then DropSourceTempTable(scConnection, stTransaction)
        End Try
        If oException IsNot Nothing Then Throw oException
        Return intReturn
    End Function

    ''' <summary>
    ''' Same counting as ProcessMerge, with the rows read asynchronously. An unknown action word is
    ''' ignored rather than counted.
    ''' </summary>
    Protected Shared Async Function ProcessMergeAsync(atRecords As DbPcsPosProductMenu(), scMerge As SqlCommand, scConnection As SqlConnection, stTransaction As SqlTransaction) As Task(Of Changes)
        Dim intInserted As Integer
        Dim intUpdated As Integer
        Dim intDeleted As Integer
        Using drReader = Await scMerge.ExecuteReaderAsync()
            Try
                While Await drReader.ReadAsync()
                    Dim oActionResult As String = CStr(drReader(0)).ToLower()
                    If oActionResult = "insert" Then
                        intInserted = intInserted + 1
                    ElseIf oActionResult = "update" Then
                        intUpdated = intUpdated + 1
                    ElseIf oActionResult = "delete" Then
                        intDeleted = intDeleted + 1
                    End If
                End While
            Finally
                drReader.Close()
            End Try
        End Using
        Return New Changes(intInserted, intUpdated, intDeleted)
    End Function

    ''' <summary>
    ''' Same row building and by-name mapping as UploadMergeRecordsToTemp. The DataTable is disposed
    ''' whether or not the copy succeeds.
    ''' </summary>
    Protected Shared Async Function UploadMergeRecordsToTempAsync(atRecords As DbPcsPosProductMenu(), scConnection As SqlConnection, stTransaction As SqlTransaction) As Task
        Dim dtTable As DataTable = CreateBulkMergeTable()
        Try
            For Each oRecord In atRecords
                Dim drRow As DataRow = dtTable.NewRow()
                oRecord.SetRowMerge(drRow)
                dtTable.Rows.Add(drRow)
            Next
            Using sbcBulk As SqlBulkCopy = New SqlBulkCopy(scConnection, SqlBulkCopyOptions.[Default], stTransaction)
                sbcBulk.DestinationTableName = "#Source"
                For Each dcColumn As DataColumn In dtTable.Columns
                    sbcBulk.ColumnMappings.Add(New SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
                Next
                Await sbcBulk.WriteToServerAsync(dtTable)
            End Using
        Finally
            If dtTable IsNot Nothing Then DirectCast(dtTable, IDisposable).Dispose()
        End Try
    End Function

    ''' <summary>
    ''' This DDL has to stay identical to CreateMergeSourceTempTable, because both upload routines
    ''' and CreateBulkMerge assume the same columns.
    ''' </summary>
    Protected Shared Async Function CreateMergeSourceTempTableAsync(scConnection As SqlConnection, stTransaction As SqlTransaction) As Task
        Dim strSQL As String = "CREATE TABLE [#Source] ([ProductMenuGuid] UNIQUEIDENTIFIER, [ProductMenuParentGuid] UNIQUEIDENTIFIER, [ProductMenuPage] INT, [ProductMenuXPos] INT, [ProductMenuYPos] INT, [ProductMenuWidth] INT, [ProductMenuHeight] INT, [ProductMenuText] NVARCHAR(MAX), [ProductMenuImage] IMAGE, [ProductMenuProductCode] VARCHAR(MAX), [ProductMenuFont] VARCHAR(MAX), [ProductMenuFontSize] DECIMAL(29,9), [ProductMenuFontStyle] INT, [ProductMenuFontAlignment] INT, [ProductMenuFontColor] INT, [ProductMenuFontOutlineColor] INT, [ProductMenuOutlineSize] DECIMAL(29,9), [ProductMenuBackgroundColor] INT, [__RecordIndex__] BIGINT IDENTITY(0, 1), [" & BULK_MERGE_MODIFIED_FLAG_FIELD & "] BIT NOT NULL)"
        Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            Await scCommand.ExecuteNonQueryAsync()
        End Using
    End Function

    Protected Shared Async Function CreateDeleteSourceTempTableAsync(scConnection As SqlConnection, stTransaction As SqlTransaction) As Task
        Dim strSQL As String = "CREATE TABLE [#Source] ([ProductMenuGuid] UNIQUEIDENTIFIER)"
        Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            Await scCommand.ExecuteNonQueryAsync()
        End Using
    End Function

    Protected Shared Async Function DropSourceTempTableAsync(scConnection As SqlConnection, stTransaction As SqlTransaction) As Task
        Dim strSQL As String = "DROP TABLE [#Source]"
        Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            Await scCommand.ExecuteNonQueryAsync()
        End Using
    End Function

    Protected Shared Async Function LoadFromScalarAsync(scCommand As SqlCommand) As Task(Of Object)
        Return Await scCommand.ExecuteScalarAsync()
    End Function

    Protected Shared Async Function LoadFromCommandAsync(scCommand As SqlCommand) As Task(Of DbPcsPosProductMenu)
        Dim oReturn As DbPcsPosProductMenu = Nothing
        Using drReader = Await scCommand.ExecuteReaderAsync()
            Try
                If Await drReader.ReadAsync() Then
                    oReturn = New DbPcsPosProductMenu(drReader)
                End If
            Finally
                drReader.Close()
            End Try
        End Using
        Return oReturn
    End Function

    Protected Shared Async Function LoadFromCommandListAsync(scCommand As SqlCommand) As Task(Of List(Of DbPcsPosProductMenu))
        Dim lstReturn As List(Of DbPcsPosProductMenu) = New List(Of DbPcsPosProductMenu)()
        Using drReader = Await scCommand.ExecuteReaderAsync()
            Try
                While Await drReader.ReadAsync()
                    lstReturn.Add(New DbPcsPosProductMenu(drReader))
                End While
            Finally
                drReader.Close()
            End Try
        End Using
        Return lstReturn
    End Function

    Public Shared Async Function GetCountAsync(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task(Of Integer)
        Using scCommand = CreateCount(Nothing, Nothing, scConnection, stTransaction)
            Return CType(Await LoadFromScalarAsync(scCommand), Integer)
        End Using
    End Function

    Public Shared Async Function LoadAllAsync(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task(Of List(Of DbPcsPosProductMenu))
        Using scCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
            Return Await LoadFromCommandListAsync(scCommand)
        End Using
    End Function

    ''' <summary>
    ''' Same key filter as LoadByID. The result is Nothing when no row has the key.
    ''' </summary>
    Public Shared Async Function LoadByIDAsync(gProductMenuGuid As Guid, scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task(Of DbPcsPosProductMenu)
        Dim lstWhere As List(Of String) = New List(Of String)(New String() {"[ProductMenuGuid] = @ProductMenuGuid"})
        Dim lstParams As List(Of SqlParameter) = New List(Of SqlParameter)(New SqlParameter() {CreateParam("@ProductMenuGuid", SqlDbType.UniqueIdentifier, gProductMenuGuid)})
        Using scCommand = CreateSelect(lstWhere.ToArray(), lstParams.ToArray(), Nothing, scConnection, stTransaction)
            Return Await LoadFromCommandAsync(scCommand)
        End Using
    End Function

    ''' <summary>
    ''' Same rule as Save: INSERT for a new record, UPDATE for a dirty loaded one, nothing
    ''' otherwise. Flags are cleared only after the awaited command completes, so a failed call
    ''' leaves the record ready to retry.
    ''' </summary>
    Public Async Function SaveAsync(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task
        If m_blnIsNew Then
            Using scCommand = CreateInsert(scConnection, stTransaction)
                SetParamsInsert(scCommand)
                Await scCommand.ExecuteNonQueryAsync()
                m_blnIsNew = False
                m_blnIsDirty = False
            End Using
        ElseIf m_blnIsDirty Then
            Using scCommand = CreateUpdate(scConnection, stTransaction)
                SetParamsUpdate(scCommand)
                Await scCommand.ExecuteNonQueryAsync()
                m_blnIsNew = False
                m_blnIsDirty = False
            End Using
        End If
    End Function

#End Region

#Region "Classes"

    ''' <summary>
    ''' Maps column names to reader ordinals once per result set, so the name-based constructor can
    ''' run per row without searching names again. Each field holds a zero-based ordinal, or -1 when
    ''' the column is missing.
    ''' </summary>
    Public NotInheritable Class Ordinals

        Public FieldProductMenuGuid As Integer
        Public FieldProductMenuParentGuid As Integer
        Public FieldProductMenuPage As Integer
        Public FieldProductMenuXPos As Integer
        Public FieldProductMenuYPos As Integer
        Public FieldProductMenuWidth As Integer
        Public FieldProductMenuHeight As Integer
        Public FieldProductMenuText As Integer
        Public FieldProductMenuImage As Integer
        Public FieldProductMenuProductCode As Integer
        Public FieldProductMenuFont As Integer
        Public FieldProductMenuFontSize As Integer
        Public FieldProductMenuFontStyle As Integer
        Public FieldProductMenuFontAlignment As Integer
        Public FieldProductMenuFontColor As Integer
        Public FieldProductMenuFontOutlineColor As Integer
        Public FieldProductMenuOutlineSize As Integer
        Public FieldProductMenuBackgroundColor As Integer

        ''' <summary>
        ''' Names are compared in lower case, so matching ignores case, and the optional prefix is
        ''' put in front of each property name before the lookup. Example: with prefix "pm_" and
        ''' columns Id, PM_ProductMenuPage, the page ordinal is 1 and every other field is -1.
        ''' IndexOf returns the first match, so with a repeated name the earlier column wins. A
        ''' Nothing prefix behaves like an empty one.
        ''' </summary>
        Public Sub New(drReader As SqlDataReader, Optional strFieldPrefix As String = Nothing)
            Dim lstNames As List(Of String) = New List(Of String)()
            For intIndex As Integer = 0 To drReader.FieldCount - 1
                lstNames.Add(drReader.GetName(intIndex).ToLower())
            Next
            FieldProductMenuGuid = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "ProductMenuGuid").ToLower())
            FieldProductMenuParentGuid = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "ProductMenuParentGuid").ToLower())
            FieldProductMenuPage = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "ProductMenuPage").ToLower())
            FieldProductMenuXPos = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "ProductMenuXPos").ToLower())
            FieldProductMenuYPos = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "ProductMenuYPos").ToLower())
            FieldProductMenuWidth = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "ProductMenuWidth").ToLower())
            FieldProductMenuHeight = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "ProductMenuHeight").ToLower())
            FieldProductMenuText = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "ProductMenuText").ToLower())
            FieldProductMenuImage = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "ProductMenuImage").ToLower())
            FieldProductMenuProductCode = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "ProductMenuProductCode").ToLower())
            FieldProductMenuFont = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "ProductMenuFont").ToLower())
            FieldProductMenuFontSize = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "ProductMenuFontSize").ToLower())
            FieldProductMenuFontStyle = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "ProductMenuFontStyle").ToLower())
            FieldProductMenuFontAlignment = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "ProductMenuFontAlignment").ToLower())
            FieldProductMenuFontColor = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "ProductMenuFontColor").ToLower())
            FieldProductMenuFontOutlineColor = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "ProductMenuFontOutlineColor").ToLower())
            FieldProductMenuOutlineSize = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "ProductMenuOutlineSize").ToLower())
            FieldProductMenuBackgroundColor = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "ProductMenuBackgroundColor").ToLower())
        End Sub

    End Class

    Public Structure Changes

        Public Total As Integer
        Public Inserted As Integer
        Public Updated As Integer
        Public Deleted As Integer

        ''' <summary>
        ''' Total is the plain sum, e.g. 2 inserted, 1 updated and 0 deleted give Total 3.
        ''' </summary>
        Public Sub New(intInserted As Integer, intUpdated As Integer, intDeleted As Integer)
            Total = intInserted + intUpdated + intDeleted
            Inserted = intInserted
            Updated = intUpdated
            Deleted = intDeleted
        End Sub

    End Structure

#End Region

End Class
