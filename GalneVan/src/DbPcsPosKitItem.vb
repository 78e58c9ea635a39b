Imports System.ComponentModel
Imports System.Data.SqlClient

''' <summary>
''' One row of [PosKitItem]. It tracks two flags: new, meaning no row exists yet, and dirty, meaning
''' changed since load or save. Every database method uses the caller's connection and optional
''' transaction, and none opens or closes the connection.
''' </summary>
Public Class DbPcsPosKitItem
	Implements INotifyPropertyChanged

	''' <summary>
	''' Raised when a property value changes.
	''' </summary>
	Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

	''' <summary>
	''' Timeout to use on SQL commands.
	''' </summary>
	Public Const SQLTIMEOUT As Integer = 30

    ''' <summary>
    ''' Name of extra field to use to mark records to update in bulk merge temp table.
    ''' </summary>
    Protected Const BULK_MERGE_MODIFIED_FLAG_FIELD As String = "__MODIFIED__"

    ''' <summary>
    ''' Escaped names of all fields selected from the table.
    ''' </summary>
    Public Shared ReadOnly EscapedSelectFields As String() = New String() {"[PosKitItemID]", "[PosKitID]", "[ProductCode]", "[ProductCategoryID]", "[ProductTypeID]", "[ProductLocationID]", "[ProductGrade]", "[PosKitItemQty]", "[PosKitItemTolerance]", "[PosKitItmeAllowInterchange]", "[PosKitItemIsActive]", "[PosKitItemCreated]", "[PosKitItemModified]"}


#Region " Private data "

    ''' <summary>
    ''' Holds value for <see cref="PosKitItemID"/>.
    ''' </summary>
    Private m_gPosKitItemID As Guid

	''' <summary>
	''' Holds value for <see cref="PosKitID"/>.
	''' </summary>
	Private m_gPosKitID As Guid

	''' <summary>
	''' Holds value for <see cref="ProductCode"/>.
	''' </summary>
	Private m_strProductCode As String

	''' <summary>
	''' Holds value for <see cref="ProductCategoryID"/>.
	''' </summary>
	Private m_intProductCategoryID As System.Nullable(Of Integer)

	''' <summary>
	''' Holds value for <see cref="ProductTypeID"/>.
	''' </summary>
	Private m_intProductTypeID As System.Nullable(Of Integer)

	''' <summary>
	''' Holds value for <see cref="ProductLocationID"/>.
	''' </summary>
	Private m_intProductLocationID As System.Nullable(Of Integer)

	''' <summary>
	''' Holds value for <see cref="ProductGrade"/>.
	''' </summary>
	Private m_strProductGrade As String

	''' <summary>
	''' Holds value for <see cref="PosKitItemQty"/>.
	''' </summary>
	Private m_decPosKitItemQty As Decimal

	''' <summary>
	''' Holds value for <see cref="PosKitItemTolerance"/>.
	''' </summary>
	Private m_decPosKitItemTolerance As Decimal

	''' <summary>
	''' Holds value for <see cref="PosKitItmeAllowInterchange"/>.
	''' </summary>
	Private m_blnPosKitItmeAllowInterchange As Boolean

    ''' <summary>
    ''' Holds value for <see cref="PosKitItemIsActive"/>.
    ''' </summary>
    Private m_blnPosKitItemIsActive As Boolean

    ''' <summary>
    ''' Holds value for <see cref="PosKitItemCreated"/>.
    ''' </summary>
    Private m_dPosKitItemCreated As Date

    ''' <summary>
    ''' Holds value for <see cref="PosKitItemModified"/>.
    ''' </summary>
    Private m_dPosKitItemModified As Date

	''' <summary>
	''' Flag set when this object has not been saved.
	''' </summary>
	Private m_blnIsNew As Boolean

	''' <summary>
	''' Flag set when object has been changed and not saved.
	''' </summary>
	Private m_blnIsDirty As Boolean

#End Region

#Region " Public properties "

    ''' <summary>
    ''' Get/set PosKitItemID
    ''' </summary>
    Public Property PosKitItemID() As Guid
        Get
            Return m_gPosKitItemID
        End Get
        Set( ByVal gNewValue As Guid )
            ' Unlike the other setters, this one does not mark the record dirty. Updates find the
            ' row by this key, so changing it on a loaded record makes the next Save target the
            ' row with the new key.
            If Not Object.Equals( m_gPosKitItemID, gNewValue ) Then
                m_gPosKitItemID = gNewValue
                RaisePropertyChanged( "PosKitItemID" )
            End If
        End Set
    End Property

	''' <summary>
	''' Get/set PosKitID
	''' </summary>
	Public Property PosKitID() As Guid
		Get
			Return m_gPosKitID
		End Get
		Set( ByVal gNewValue As Guid )
			' Object.Equals compares the boxed values, so assigning the current value raises
			' nothing and leaves the dirty flag as it was. The same test is used by every setter
			' below.
			If Not Object.Equals( m_gPosKitID, gNewValue ) Then
				m_gPosKitID = gNewValue
				m_blnIsDirty = True
				RaisePropertyChanged( "PosKitID" )
			End If
		End Set
	End Property

	''' <summary>
	''' Get/set ProductCode
	''' </summary>
	Public Property ProductCode() As String
		Get
			Return m_strProductCode
		End Get
		Set( ByVal strNewValue As String )
			' The string test is ordinal and case-sensitive, so changing "ab" to "AB" counts as a
			' change.
			If Not Object.Equals( m_strProductCode, strNewValue ) Then
				m_strProductCode = strNewValue
				m_blnIsDirty = True
				RaisePropertyChanged( "ProductCode" )
			End If
		End Set
	End Property

	''' <summary>
	''' Get/set ProductCategoryID
	''' </summary>
	Public Property ProductCategoryID() As System.Nullable(Of Integer)
		Get
			Return m_intProductCategoryID
		End Get
		Set( ByVal intNewValue As System.Nullable(Of Integer) )
			' Two Nothing values compare equal, so clearing an already empty value raises nothing.
			If Not Object.Equals( m_intProductCategoryID, intNewValue ) Then
				m_intProductCategoryID = intNewValue
				m_blnIsDirty = True
				RaisePropertyChanged( "ProductCategoryID" )
			End If
		End Set
	End Property

	''' <summary>
	''' Get/set ProductTypeID
	''' </summary>
	Public Property ProductTypeID() As System.Nullable(Of Integer)
		Get
			Return m_intProductTypeID
		End Get
		Set( ByVal intNewValue As System.Nullable(Of Integer) )
			If Not Object.Equals( m_intProductTypeID, intNewValue ) Then
				m_intProductTypeID = intNewValue
				m_blnIsDirty = True
				RaisePropertyChanged( "ProductTypeID" )
			End If
		End Set
	End Property

	''' <summary>
	''' Get/set ProductLocationID
	''' </summary>
	Public Property ProductLocationID() As System.Nullable(Of Integer)
		Get
			Return m_intProductLocationID
		End Get
		Set( ByVal intNewValue As System.Nullable(Of Integer) )
			If Not Object.Equals( m_intProductLocationID, intNewValue ) Then
				m_intProductLocationID = intNewValue
				m_blnIsDirty = True
				RaisePropertyChanged( "ProductLocationID" )
			End If
		End Set
	End Property

	''' <summary>
	''' Get/set ProductGrade
	''' </summary>
	Public Property ProductGrade() As String
		Get
			Return m_strProductGrade
		End Get
		Set( ByVal strNewValue As String )
			If Not Object.Equals( m_strProductGrade, strNewValue ) Then
				m_strProductGrade = strNewValue
				m_blnIsDirty = True
				RaisePropertyChanged( "ProductGrade" )
			End If
		End Set
	End Property

	''' <summary>
	''' Get/set PosKitItemQty
	''' </summary>
	Public Property PosKitItemQty() As Decimal
		Get
			Return m_decPosKitItemQty
		End Get
		Set( ByVal decNewValue As Decimal )
			' Decimals compare by value, so changing 1.0 to 1.00 is not a change, and the stored
			' scale stays as it was.
			If Not Object.Equals( m_decPosKitItemQty, decNewValue ) Then
				m_decPosKitItemQty = decNewValue
				m_blnIsDirty = True
				RaisePropertyChanged( "PosKitItemQty" )
			End If
		End Set
	End Property

	''' <summary>
	''' Get/set PosKitItemTolerance
	''' </summary>
	Public Property PosKitItemTolerance() As Decimal
		Get
			Return m_decPosKitItemTolerance
		End Get
		Set( ByVal decNewValue As Decimal )
			If Not Object.Equals( m_decPosKitItemTolerance, decNewValue ) Then
				m_decPosKitItemTolerance = decNewValue
				m_blnIsDirty = True
				RaisePropertyChanged( "PosKitItemTolerance" )
			End If
		End Set
	End Property

	''' <summary>
	''' Get/set PosKitItmeAllowInterchange
	''' </summary>
	Public Property PosKitItmeAllowInterchange() As Boolean
		Get
			Return m_blnPosKitItmeAllowInterchange
		End Get
		Set( ByVal blnNewValue As Boolean )
			If Not Object.Equals( m_blnPosKitItmeAllowInterchange, blnNewValue ) Then
				m_blnPosKitItmeAllowInterchange = blnNewValue
				m_blnIsDirty = True
				RaisePropertyChanged( "PosKitItmeAllowInterchange" )
			End If
		End Set
    End Property

    ''' <summary>
    ''' Get/set PosKitItemIsActive
    ''' </summary>
    Public Property PosKitItemIsActive() As Boolean
        Get
            Return m_blnPosKitItemIsActive
        End Get
        Set( ByVal blnNewValue As Boolean )
            If Not Object.Equals( m_blnPosKitItemIsActive, blnNewValue ) Then
                m_blnPosKitItemIsActive = blnNewValue
                m_blnIsDirty = True
                RaisePropertyChanged( "PosKitItemIsActive" )
            End If
        End Set
    End Property

    ''' <summary>
    ''' Get/set PosKitItemCreated
    ''' </summary>
    Public Property PosKitItemCreated() As Date
        Get
            Return m_dPosKitItemCreated
        End Get
        Set( ByVal dNewValue As Date )
            ' No code here fills the created or modified dates. An unassigned Date holds its
            ' default value, which is below the earliest value a DATETIME parameter or column
            ' accepts. Both dates must therefore be set before any save.
            If Not Object.Equals( m_dPosKitItemCreated, dNewValue ) Then
                m_dPosKitItemCreated = dNewValue
                m_blnIsDirty = True
                RaisePropertyChanged( "PosKitItemCreated" )
            End If
        End Set
    End Property

    ''' <summary>
    ''' Get/set PosKitItemModified
    ''' </summary>
    Public Property PosKitItemModified() As Date
        Get
            Return m_dPosKitItemModified
        End Get
        Set( ByVal dNewValue As Date )
            If Not Object.Equals( m_dPosKitItemModified, dNewValue ) Then
                m_dPosKitItemModified = dNewValue
                m_blnIsDirty = True
                RaisePropertyChanged( "PosKitItemModified" )
            End If
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Create a new <see cref="DbPcsPosKitItem"/>.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        ' A fresh key is generated so the caller never has to supply one. The new flag makes Save
        ' issue an INSERT even though the dirty flag is still False.
        m_gPosKitItemID = Guid.NewGuid()
        m_blnIsNew = True

    End Sub

    ''' <summary>
    ''' Create a <see cref="DbPcsPosKitItem"/> instance from current row in the passed datareader.
    ''' </summary>
    ''' <param name="drReader">Datareader to load record from. It MUST contain all columns in the order they are defined in the database.</param>
    Protected Sub New(drReader As SqlDataReader)

        ' The reader is read by position, so its columns must come in the order of
        ' EscapedSelectFields and of the SELECT list in CreateSelect. Adding or moving a column
        ' means changing all three. The object ends up with both flags False, so Save writes it
        ' again only after a property changes.
        m_gPosKitItemID = drReader(0)
		m_gPosKitID = drReader(1)
		' ProductCode, the quantities, the flags and the dates are read without a DBNull check, so
		' those columns are expected never to be NULL.
		m_strProductCode = drReader(2)
			' The three nullable integers and the grade get Nothing when the column is DBNull.
			If Not drReader.IsDBNull(3) Then m_intProductCategoryID = drReader(3) Else m_intProductCategoryID = Nothing
			If Not drReader.IsDBNull(4) Then m_intProductTypeID = drReader(4) Else m_intProductTypeID = Nothing
			If Not drReader.IsDBNull(5) Then m_intProductLocationID = drReader(5) Else m_intProductLocationID = Nothing
		m_strProductGrade = If(drReader.IsDBNull(6), Nothing, drReader(6))
		m_decPosKitItemQty = drReader(7)
		m_decPosKitItemTolerance = drReader(8)
		m_blnPosKitItmeAllowInterchange = drReader(9)
        m_blnPosKitItemIsActive = drReader(10)
        m_dPosKitItemCreated = drReader(11)
        m_dPosKitItemModified = drReader(12)

    End Sub

    ''' <summary>
    ''' Class to hold oridnals of fields in a <see cref="SqlDataReader"/>.
    ''' </summary>
    Public NotInheritable Class Ordinals

        ''' <summary>
        ''' Each field holds the reader index of its column, or -1 when the reader has no such
        ''' column.
        ''' </summary>
        Public FieldPosKitItemID As Integer
        Public FieldPosKitID As Integer
        Public FieldProductCode As Integer
        Public FieldProductCategoryID As Integer
        Public FieldProductTypeID As Integer
        Public FieldProductLocationID As Integer
        Public FieldProductGrade As Integer
        Public FieldPosKitItemQty As Integer
        Public FieldPosKitItemTolerance As Integer
        Public FieldPosKitItmeAllowInterchange As Integer
        Public FieldPosKitItemIsActive As Integer
        Public FieldPosKitItemCreated As Integer
        Public FieldPosKitItemModified As Integer

        Sub New(drReader As SqlDataReader, Optional strFieldPrefix As String = Nothing)
            Dim lstNames As New List(Of String)

            For intIndex As Integer = 0 To drReader.FieldCount - 1
                lstNames.Add(drReader.GetName(intIndex).ToLower())
            Next

            ' Both sides of the lookup are lower-cased, so "POSKITITEMID" is found. With prefix
            ' "i_" the lookup is for "i_poskititemid", which lets aliased columns from a joined
            ' query be used. If a name occurs twice, IndexOf returns the first.
            FieldPosKitItemID = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "PosKitItemID").ToLower())
			FieldPosKitID = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "PosKitID").ToLower())
            FieldProductCode = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "ProductCode").ToLower())
            FieldProductCategoryID = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "ProductCategoryID").ToLower())
            FieldProductTypeID = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "ProductTypeID").ToLower())
            FieldProductLocationID = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "ProductLocationID").ToLower())
            FieldProductGrade = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "ProductGrade").ToLower())
            FieldPosKitItemQty = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "PosKitItemQty").ToLower())
            FieldPosKitItemTolerance = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "PosKitItemTolerance").ToLower())
            FieldPosKitItmeAllowInterchange = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "PosKitItmeAllowInterchange").ToLower())
            FieldPosKitItemIsActive = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "PosKitItemIsActive").ToLower())
            FieldPosKitItemCreated = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "PosKitItemCreated").ToLower())
            FieldPosKitItemModified = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "PosKitItemModified").ToLower())

        End Sub

    End Class

    ''' <summary>
    ''' Summary of changes made by a bulk operation.
    ''' </summary>
    Public Structure Changes

        Public Total As Integer
        Public Inserted As Integer
        Public Updated As Integer
        Public Deleted As Integer

        ''' <summary>
        ''' Total is fixed when the structure is built. For example, 2 inserted, 3 updated and 1
        ''' deleted give a Total of 6. Setting a field later does not change Total.
        ''' </summary>
        Public Sub New(intInserted As Integer, intUpdated As Integer, intDeleted As Integer)
            Total = intInserted + intUpdated + intDeleted
            Inserted = intInserted
            Updated = intUpdated
            Deleted = intDeleted
        End Sub

    End Structure

    ''' <summary>
    ''' Create a <see cref="DbPcsPosKitItem"/> instance from current row in the passed datareader.
    ''' </summary>
    ''' <param name="drReader">Datareader to load record from.</param>
    Public Sub New(drReader As SqlDataReader, oOrdinals As Ordinals)

            ' A column absent from the reader (ordinal -1) leaves its field at the default, e.g.
            ' Guid.Empty for the key or Nothing for ProductCode. The object is neither new nor
            ' dirty. If a property is changed later, Save issues a full UPDATE that writes those
            ' defaults over the stored row.
            If oOrdinals.FieldPosKitItemID > -1 Then m_gPosKitItemID = drReader(oOrdinals.FieldPosKitItemID)
			If oOrdinals.FieldPosKitID > -1 Then m_gPosKitID = drReader(oOrdinals.FieldPosKitID)
            If oOrdinals.FieldProductCode > -1 Then m_strProductCode = drReader(oOrdinals.FieldProductCode)
            If oOrdinals.FieldProductCategoryID > -1 Then
                If Not drReader.IsDBNull(oOrdinals.FieldProductCategoryID) Then m_intProductCategoryID = drReader(oOrdinals.FieldProductCategoryID) Else m_intProductCategoryID = Nothing
            End If
            If oOrdinals.FieldProductTypeID > -1 Then
                If Not drReader.IsDBNull(oOrdinals.FieldProductTypeID) Then m_intProductTypeID = drReader(oOrdinals.FieldProductTypeID) Else m_intProductTypeID = Nothing
            End If
            If oOrdinals.FieldProductLocationID > -1 Then
                If Not drReader.IsDBNull(oOrdinals.FieldProductLocationID) Then m_intProductLocationID = drReader(oOrdinals.FieldProductLocationID) Else m_intProductLocationID = Nothing
            End If
            If oOrdinals.FieldProductGrade > -1 Then m_strProductGrade = If(drReader.IsDBNull(oOrdinals.FieldProductGrade), Nothing, drReader(oOrdinals.FieldProductGrade))
            If oOrdinals.FieldPosKitItemQty > -1 Then m_decPosKitItemQty = drReader(oOrdinals.FieldPosKitItemQty)
            If oOrdinals.FieldPosKitItemTolerance > -1 Then m_decPosKitItemTolerance = drReader(oOrdinals.FieldPosKitItemTolerance)
            If oOrdinals.FieldPosKitItmeAllowInterchange > -1 Then m_blnPosKitItmeAllowInterchange = drReader(oOrdinals.FieldPosKitItmeAllowInterchange)
            If oOrdinals.FieldPosKitItemIsActive > -1 Then m_blnPosKitItemIsActive = drReader(oOrdinals.FieldPosKitItemIsActive)
            If oOrdinals.FieldPosKitItemCreated > -1 Then m_dPosKitItemCreated = drReader(oOrdinals.FieldPosKitItemCreated)
            If oOrdinals.FieldPosKitItemModified > -1 Then m_dPosKitItemModified = drReader(oOrdinals.FieldPosKitItemModified)

        End Sub

        ''' <summary>
        ''' Raise <see cref="PropertyChanged"/> for specified property.
        ''' </summary>
        ''' <param name="strPropertyName">Name of property that was updated. Should match actual property name.</param>
        Protected Sub RaisePropertyChanged(strPropertyName As String)
            ' Setters raise this after the field and the dirty flag are already updated. Handlers
            ' run on the thread that set the property.
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(strPropertyName))
        End Sub

        ''' <summary>
        ''' Set parameters on specifiec <see cref="SqlCommand"/> using fields from this instance. Use data from <see cref="CreateInsert"/>.
        ''' </summary>
        Protected Sub SetParamsInsert(scCommand As SqlCommand)
            ' Indexes follow the Add order in CreateInsert.
            scCommand.Parameters(0).Value = m_gPosKitItemID
            scCommand.Parameters(1).Value = m_gPosKitID
            scCommand.Parameters(2).Value = m_strProductCode
            scCommand.Parameters(3).Value = If(m_intProductCategoryID.HasValue, m_intProductCategoryID.Value, DBNull.Value)
            scCommand.Parameters(4).Value = If(m_intProductTypeID.HasValue, m_intProductTypeID.Value, DBNull.Value)
            scCommand.Parameters(5).Value = If(m_intProductLocationID.HasValue, m_intProductLocationID.Value, DBNull.Value)
            ' A Nothing grade is sent as NULL. An empty string is sent as an empty string, not as
            ' NULL.
            scCommand.Parameters(6).Value = If(m_strProductGrade, DBNull.Value)
            scCommand.Parameters(7).Value = m_decPosKitItemQty
            scCommand.Parameters(8).Value = m_decPosKitItemTolerance
            scCommand.Parameters(9).Value = m_blnPosKitItmeAllowInterchange
            scCommand.Parameters(10).Value = m_blnPosKitItemIsActive
            scCommand.Parameters(11).Value = m_dPosKitItemCreated
            scCommand.Parameters(12).Value = m_dPosKitItemModified

        End Sub

        ''' <summary>
        ''' Set parameters on specifiec <see cref="SqlCommand"/> using fields from this instance. Use data from <see cref="CreateUpdate"/>.
        ''' </summary>
        Protected Sub SetParamsUpdate(scCommand As SqlCommand)
            ' Indexes follow the Add order in CreateUpdate, where the key is added first.
            scCommand.Parameters(0).Value = m_gPosKitItemID
            scCommand.Parameters(1).Value = m_gPosKitID
            scCommand.Parameters(2).Value = m_strProductCode
            scCommand.Parameters(3).Value = If(m_intProductCategoryID.HasValue, m_intProductCategoryID.Value, DBNull.Value)
            scCommand.Parameters(4).Value = If(m_intProductTypeID.HasValue, m_intProductTypeID.Value, DBNull.Value)
            scCommand.Parameters(5).Value = If(m_intProductLocationID.HasValue, m_intProductLocationID.Value, DBNull.Value)
            scCommand.Parameters(6).Value = If(m_strProductGrade, DBNull.Value)
            scCommand.Parameters(7).Value = m_decPosKitItemQty
            scCommand.Parameters(8).Value = m_decPosKitItemTolerance
            scCommand.Parameters(9).Value = m_blnPosKitItmeAllowInterchange
            scCommand.Parameters(10).Value = m_blnPosKitItemIsActive
            scCommand.Parameters(11).Value = m_dPosKitItemCreated
            scCommand.Parameters(12).Value = m_dPosKitItemModified

        End Sub

        ''' <summary>
        ''' Set parameters on specifiec <see cref="SqlCommand"/> using fields from this instance. Use data from <see cref="CreateDelete"/>.
        ''' </summary>
        Protected Sub SetParamsDelete(scCommand As SqlCommand)
            scCommand.Parameters(0).Value = m_gPosKitItemID

        End Sub

        ''' <summary>
        ''' Set values of fields on specified <see cref="DataRow"/> from values of this instance. Fields align with those created in <see cref="CreateBulkMergeTable"/>.
        ''' </summary>
        ''' <param name="drRow">Row to update.</param>
        Protected Sub SetRowMerge(drRow As DataRow)
            ' Indexes follow the column order of CreateBulkMergeTable.
            drRow(0) = m_gPosKitItemID
            drRow(1) = m_gPosKitID
            drRow(2) = m_strProductCode
            drRow(3) = If(m_intProductCategoryID.HasValue, m_intProductCategoryID.Value, DBNull.Value)
            drRow(4) = If(m_intProductTypeID.HasValue, m_intProductTypeID.Value, DBNull.Value)
            drRow(5) = If(m_intProductLocationID.HasValue, m_intProductLocationID.Value, DBNull.Value)
            drRow(6) = If(m_strProductGrade, DBNull.Value)
            drRow(7) = m_decPosKitItemQty
            drRow(8) = m_decPosKitItemTolerance
            drRow(9) = m_blnPosKitItmeAllowInterchange
            drRow(10) = m_blnPosKitItemIsActive
            drRow(11) = m_dPosKitItemCreated
            drRow(12) = m_dPosKitItemModified

            ' Column 13 is the modified flag. It carries the dirty flag, not the new flag, so the
            ' merge's update branch acts only on records changed since they were loaded or saved.
            drRow(13) = m_blnIsDirty

        End Sub

        ''' <summary>
        ''' Set values of fields on specified <see cref="DataRow"/> from values of this instance. Fields align with those created in <see cref="CreateBulkDeleteTable"/>.
        ''' </summary>
        ''' <param name="drRow">Row to update.</param>
        Protected Sub SetRowDelete(drRow As DataRow)
            drRow(0) = m_gPosKitItemID

        End Sub

#Region " Static loading methods "

        ''' <summary>
        ''' Get count of objects of this type in database.
        ''' </summary>
        ''' <param name="scConnection">Connection to database to use.</param>
        ''' <param name="stTransaction">Optional transaction to make call under.</param>
        ''' <returns>Number of objects.</returns>
        Public Shared Function GetCount(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Integer
            Using scCommand As SqlCommand = CreateCount(Nothing, Nothing, scConnection, stTransaction)

                ' The object returned for COUNT(*) is converted to Integer on return.
                Return LoadFromScalar(scCommand)
            End Using
        End Function

        ''' <summary>
        ''' Get list of all objects of this type in database.
        ''' </summary>
        ''' <param name="scConnection">Connection to database to use.</param>
        ''' <param name="stTransaction">Optional transaction to make call under.</param>
        ''' <returns>List of objects loaded from database.</returns>
        Public Shared Function LoadAll(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As List(Of DbPcsPosKitItem)
            Using scCommand As SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)

                Return LoadFromCommandList(scCommand)
            End Using
        End Function

        ''' <summary>
        ''' Get list of all active objects of this type in database.
        ''' </summary>
        ''' <param name="scConnection">Connection to database to use.</param>
        ''' <param name="stTransaction">Optional transaction to make call under.</param>
        ''' <returns>List of objects loaded from database.</returns>
        Public Shared Function LoadAllActive(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As List(Of DbPcsPosKitItem)
            Using scCommand As SqlCommand = CreateSelect(New String() {"[PosKitItemIsActive] = 1"}, Nothing, Nothing, scConnection, stTransaction)

                Return LoadFromCommandList(scCommand)
            End Using
        End Function

		''' <summary>
		''' Load <see cref="DbPcsPosKitItem"/> based upon primary key fields.
		''' </summary>
        Public Shared Function LoadByID( _
         ByVal gPosKitItemID As Guid, _
         scConnection As SqlConnection, _
         Optional stTransaction As SqlTransaction = Nothing _
         ) As DbPcsPosKitItem
            Using scCommand As SqlCommand = CreateSelect( _
             New String() {"[PosKitItemID] = @PosKitItemID"}, _
             New SqlParameter() {CreateParam("@PosKitItemID", SqlDbType.UniqueIdentifier, gPosKitItemID)}, _
             Nothing, scConnection, stTransaction)

                ' Returns Nothing when no row has the key.
                Return LoadFromCommand(scCommand)
            End Using
        End Function

		''' <summary>
		''' Load all <see cref="DbPcsPosKitItem"/> objects belonging to a kit.
		''' </summary>
        Public Shared Function LoadByPosKitID( _
         ByVal gPosKitID As Guid, _
         scConnection As SqlConnection, _
         Optional stTransaction As SqlTransaction = Nothing _
         ) As List(Of DbPcsPosKitItem)
            Using scCommand As SqlCommand = CreateSelect( _
             New String() {"[PosKitID] = @PosKitID"}, _
             New SqlParameter() {CreateParam("@PosKitID", SqlDbType.UniqueIdentifier, gPosKitID)}, _
             Nothing, scConnection, stTransaction)

                Return LoadFromCommandList(scCommand)
            End Using
        End Function

#End Region

#Region " Instance Save, Delete "

		''' <summary>
		''' Save if changes have been made.
		''' </summary>
		''' <param name="scConnection">Connection to use to connect to database.</param>
		''' <param name="stTransaction">Optional transactio to make call under.</param>
		Public Sub Save( _
		 scConnection As SqlConnection, _
		 Optional stTransaction As SqlTransaction = Nothing _
		 )
			' The new flag takes precedence over the dirty flag. Flags are cleared only after
			' ExecuteNonQuery returns, so a failed command leaves them set and a retry sends the
			' same statement again.
			If m_blnIsNew Then
				Using scCommand As SqlCommand = CreateInsert(scConnection, stTransaction)
					SetParamsInsert(scCommand)
					scCommand.ExecuteNonQuery()

					m_blnIsNew = False
					m_blnIsDirty = False
				End Using
			ElseIf m_blnIsDirty Then
				Using scCommand As SqlCommand = CreateUpdate(scConnection, stTransaction)
					SetParamsUpdate(scCommand)
					scCommand.ExecuteNonQuery()

					m_blnIsNew = False
					m_blnIsDirty = False
				End Using
			End If
		End Sub

		''' <summary>
		''' Delete object from database.
		''' </summary>
		''' <param name="scConnection">Connection to use to connect to database.</param>
		''' <param name="stTransaction">Optional transactio to make call under.</param>
		Public Sub Delete( _
		 scConnection As SqlConnection, _
		 Optional stTransaction As SqlTransaction = Nothing _
		 )
			' A record that was never inserted has no row, so no command is sent. Deleting does
			' not change the flags, so the object still counts as existing afterwards.
			If m_blnIsNew Then Return

			Using scCommand As SqlCommand = CreateDelete(scConnection, stTransaction)
				SetParamsDelete(scCommand)
				scCommand.ExecuteNonQuery()
			End Using

		End Sub

#End Region

#Region " Bulk loading methods "

		''' <summary>
		''' Save all unsaved changes in list of <see cref="DbPcsPosKitItem"/>.
		''' </summary>
		''' <param name="lstRecords">List of <see cref="DbPcsPosKitItem"/> objects to save.</param>
		''' <param name="scConnection">Connection to database to use.</param>
		''' <param name="stTransaction">Optional different to make call under.</param>
		''' <returns>Summary of changes made.</returns>
		Public Shared Function Save(lstRecords As List(Of DbPcsPosKitItem), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Changes
			' Only new or dirty records are uploaded, and delete is off, so rows missing from the
			' list stay in the table. If nothing has changed, the temp table is still created and
			' dropped, but the merge changes no rows.
			Dim llsChanges As New LinkedList(Of DbPcsPosKitItem)

            For Each drOne As DbPcsPosKitItem In lstRecords
                If (drOne.m_blnIsNew OrElse drOne.m_blnIsDirty) Then llsChanges.AddLast(drOne)
            Next

			Return BulkMerge(llsChanges.ToArray(), True, True, False, scConnection, stTransaction)
		End Function

		''' <summary>
		''' Make table match list of <see cref="DbPcsPosKitItem"/>, inserting, updating and deleting as needed.
		''' </summary>
		''' <param name="lstRecords">List of <see cref="DbPcsPosKitItem"/> objects to sync.</param>
		''' <param name="scConnection">Connection to database to use.</param>
		''' <param name="stTransaction">Optional different to make call under.</param>
		''' <returns>Summary of changes made.</returns>
		Public Shared Function Sync(lstRecords As List(Of DbPcsPosKitItem), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Changes
			' Every record in the list is uploaded, changed or not, and the merge deletes every
			' table row whose key is not among them. No partition limits this, so the list must
			' hold the whole [PosKitItem] table, not one kit's items. An empty list deletes every
			' row in the table. Unchanged records still keep their rows from being deleted, but
			' those rows are not rewritten, because the records go up with the modified flag at 0.
			Return BulkMerge(lstRecords.ToArray(), True, True, True, scConnection, stTransaction)
		End Function

        ''' <summary>
        ''' Delete all records in table that match an element in the passed list.
        ''' </summary>
        ''' <param name="lstRecords">List of <see cref="DbPcsPosKitItem"/> objects to delete.</param>
        ''' <param name="scConnection">Connection to database to use.</param>
        ''' <param name="stTransaction">Optional different to make call under.</param>
        ''' <returns>Number of records deleted.</returns>
        Public Shared Function Delete(lstRecords As List(Of DbPcsPosKitItem), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Integer
            Return BulkDelete(lstRecords.ToArray(), scConnection, stTransaction)
        End Function

        ''' <summary>
        ''' Save data using bulk merge. Procedure varies slightly depending on flags specified, but
        ''' generally (1) build temp table, (2) insert into temp table, (3) bulk merge, (4) delete temp table.
        ''' </summary>
        ''' <param name="atRecords">Array of <see cref="DbPcsPosKitItem"/> objects to save.</param>
        ''' <param name="blnInsert">Flag if records SHOULD be inserted.</param>
        ''' <param name="blnUpdate">Flag if records SHOULD be updated.</param>
        ''' <param name="blnDelete">Flag if records SHOULD be deleted.</param>
        ''' <param name="scConnection">Connection to database to use.</param>
        ''' <param name="stTransaction">Transaction to make call under.</param>
        ''' <returns>Summary of changes made.</returns>
        Protected Shared Function BulkMerge(atRecords As DbPcsPosKitItem(), blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, scConnection As SqlConnection, stTransaction As SqlTransaction) As Changes
            'we must create these temp tables because sql server does not support parameterized
            'tables, and must then blow them away at the end. fun, isn't it?
            Dim oChanges As Changes
            ' The exception is held instead of thrown so the Finally block can decide whether to
            ' drop the temp table first.
            Dim oException As Exception = Nothing

            'create the temp table
            CreateMergeSourceTempTable(scConnection, stTransaction)

            ' The temp table is created outside the Try, so a failure there skips the drop; in
            ' that case no table was created.
            Try
                'insert the data into the temp table
                UploadMergeRecordsToTemp(atRecords, scConnection, stTransaction)

                'now call the big-ass sql statement that pulls it all together
                Using scCommand As SqlCommand = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)
                    oChanges = ProcessMerge(atRecords, scCommand, scConnection, stTransaction)
                End Using
            Catch ex2 As Exception
                oException = ex2
            Finally
                ' The temp table is dropped after success, or after any failure when no
                ' transaction was passed. When a transaction was passed and a step failed, the
                ' drop is skipped and the caller is expected to roll back. Rolling back also
                ' undoes the CREATE TABLE. A DROP sent first could throw from inside Finally, and
                ' that exception would replace the one held in oException. If the caller neither
                ' rolls back nor drops #Source, the next CREATE TABLE [#Source] on this connection
                ' fails because the name is already taken.
                If oException Is Nothing OrElse stTransaction Is Nothing Then DropSourceTempTable(scConnection, stTransaction)
            End Try

            If oException IsNot Nothing Then
                Throw oException
            Else
                ' Flags are cleared on every passed record only once the whole merge has
                ' succeeded, including records the merge left untouched.
                For Each oRecord As DbPcsPosKitItem In atRecords
                    oRecord.m_blnIsNew = False
                    oRecord.m_blnIsDirty = False
                Next
            End If

            Return oChanges
        End Function

        ''' <summary>
        ''' Delete a number of records using bulk.
        ''' </summary>
        ''' <param name="atRecords">Array of <see cref="DbPcsPosKitItem"/> objects to delete.</param>
        ''' <param name="scConnection">Connection to database to use.</param>
        ''' <param name="stTransaction">Transaction to make call under.</param>
        ''' <returns>Number of records deleted.</returns>
        Protected Shared Function BulkDelete(atRecords As DbPcsPosKitItem(), scConnection As SqlConnection, stTransaction As SqlTransaction) As Integer
            Dim intDeleted As Integer
            Dim oException As Exception = Nothing

            'create the temp table
            CreateDeleteSourceTempTable(scConnection, stTransaction)

            Try
                'insert the data into the temp table
                Using dtValues As DataTable = CreateBulkDeleteTable()
                    Dim drRow As DataRow

                    For Each oRecord As DbPcsPosKitItem In atRecords
                        drRow = dtValues.NewRow()
                        oRecord.SetRowDelete(drRow)
                        dtValues.Rows.Add(drRow)
                    Next

                    ' The delete temp table has a single key column, and mapping by name ties it
                    ' to "PosKitItemID".
                    Using bcCopy As SqlBulkCopy = New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                        bcCopy.DestinationTableName = "#Source" ' insert into temp table

                        For Each dcFields As DataColumn In dtValues.Columns
                            bcCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(dcFields.ColumnName, dcFields.ColumnName))
                        Next

                        bcCopy.WriteToServer(dtValues)
                    End Using
                End Using

                'now call the big-ass sql statement that pulls it all together
                Using scCommand As SqlCommand = CreateBulkDelete(scConnection, stTransaction)
                    ' The count is the number of rows deleted from [PosKitItem]. A target row is
                    ' deleted once even when its key appears several times in the list, and keys
                    ' not in the table add nothing, so the count can be lower than the list
                    ' length. The flags of the passed records are left unchanged.
                    intDeleted = scCommand.ExecuteNonQuery()
                End Using

            Catch ex2 As Exception
                oException = ex2
            Finally
                If oException Is Nothing OrElse stTransaction Is Nothing Then DropSourceTempTable(scConnection, stTransaction)
            End Try

            If oException IsNot Nothing Then
                Throw oException
            Else
                Return intDeleted
            End If

        End Function

        ''' <summary>
        ''' Run merge command and count rows inserted, updated and deleted.
        ''' </summary>
        ''' <param name="atRecords">Array of <see cref="DbPcsPosKitItem"/> objects which have been updated.</param>
        ''' <param name="scMerge">Command to run.</param>
        ''' <param name="scConnection">Connection to database to use.</param>
        ''' <param name="stTransaction">Transaction to make call under.</param>
        ''' <returns>Summary of changes made.</returns>
        Protected Shared Function ProcessMerge(atRecords As DbPcsPosKitItem(), scMerge As SqlCommand, scConnection As SqlConnection, stTransaction As SqlTransaction) As Changes
            Dim intRowInserted As Integer = 0
            Dim intRowUpdated As Integer = 0
            Dim intRowDeleted As Integer = 0

            Using drResults As SqlDataReader = scMerge.ExecuteReader()
                Try
                    Do While drResults.Read()
                        ' The action values are lowered before matching. Any value other than the
                        ' three actions is not counted.
                        Select Case CStr(drResults(0)).ToLowerInvariant()
                            Case "insert"
                                intRowInserted += 1
                            Case "update"
                                intRowUpdated += 1
                            Case "delete"
                                intRowDeleted += 1
                        End Select
                    Loop

                Finally
                    drResults.Close()
                End Try
            End Using

            Return New Changes(intRowInserted, intRowUpdated, intRowDeleted)
        End Function

        ''' <summary>
        ''' Upload records to merge in temp table so they can be bulk merged.
        ''' </summary>
        ''' <param name="atRecords">Array of <see cref="DbPcsPosKitItem"/> objects which have been updated.</param>
        ''' <param name="scConnection">Connection to database to use.</param>
        ''' <param name="stTransaction">Transaction to make call under.</param>
        Protected Shared Sub UploadMergeRecordsToTemp(atRecords As DbPcsPosKitItem(), scConnection As SqlConnection, stTransaction As SqlTransaction)
            Dim drRow As DataRow

            Using dtValues As DataTable = CreateBulkMergeTable()

                'put each record in table
                For Each oRecord As DbPcsPosKitItem In atRecords
                    drRow = dtValues.NewRow()
                    oRecord.SetRowMerge(drRow)
                    dtValues.Rows.Add(drRow)
                Next

                'write all data into temp table
                Using bcCopy As SqlBulkCopy = New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                    ' #Source is a session temp table. The bulk copy therefore works only on the
                    ' connection that created it, and when a transaction is passed, the copy runs
                    ' inside it.
                    bcCopy.DestinationTableName = "#Source" ' insert into temp table

                    ' Columns must be mapped by name. The temp table has __RecordIndex__ before
                    ' __MODIFIED__, so mapping by position would send the modified flag toward the
                    ' identity column. Renaming a column on one side only breaks the copy.
                    For Each dcFields As DataColumn In dtValues.Columns
                        bcCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(dcFields.ColumnName, dcFields.ColumnName))
                    Next

                    bcCopy.WriteToServer(dtValues)
                End Using
            End Using
        End Sub

        ''' <summary>
        ''' Create temp table to store changes to be made by bulk merge.
        ''' </summary>
        ''' <param name="scConnection">Connection to database to use.</param>
        ''' <param name="stTransaction">Optional different to make call under.</param>
        Protected Shared Sub CreateMergeSourceTempTable(scConnection As SqlConnection, stTransaction As SqlTransaction)
            ' __RecordIndex__ is an IDENTITY starting at 0, so uploaded rows are numbered 0, 1, 2
            ' and upward. It is not in CreateBulkMergeTable; the server fills it, and that is why
            ' the bulk copy maps columns by name. Text columns are NVARCHAR(MAX), and the decimals
            ' are DECIMAL(29,9), which allows at most 20 digits before the point and 9 after, e.g.
            ' 12345.123456789. Column names here must match CreateBulkMergeTable, and the last one
            ' must match BULK_MERGE_MODIFIED_FLAG_FIELD.
            Dim strSql As String = "CREATE TABLE [#Source] ([PosKitItemID] UNIQUEIDENTIFIER, [PosKitID] UNIQUEIDENTIFIER, [ProductCode] NVARCHAR(MAX), [ProductCategoryID] INT, [ProductTypeID] INT, [ProductLocationID] INT, [ProductGrade] NVARCHAR(MAX), [PosKitItemQty] DECIMAL(29,9), [PosKitItemTolerance] DECIMAL(29,9), [PosKitItmeAllowInterchange] BIT, [PosKitItemIsActive] BIT, [PosKitItemCreated] DATETIME, [PosKitItemModified] DATETIME, [__RecordIndex__] BIGINT IDENTITY(0, 1), [__MODIFIED__] BIT NOT NULL)"

            Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
                scCommand.CommandTimeout = SQLTIMEOUT
                scCommand.ExecuteNonQuery()
            End Using
        End Sub

        ''' <summary>
        ''' Create temp table to store deletes to be made by bulk merge.
        ''' </summary>
        ''' <param name="scConnection">Connection to database to use.</param>
        ''' <param name="stTransaction">Optional different to make call under.</param>
        Protected Shared Sub CreateDeleteSourceTempTable(scConnection As SqlConnection, stTransaction As SqlTransaction)
            Dim strSql As String = "CREATE TABLE [#Source] ([PosKitItemID] UNIQUEIDENTIFIER)"

            Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
                scCommand.CommandTimeout = SQLTIMEOUT
                scCommand.ExecuteNonQuery()
            End Using
        End Sub

        ''' <summary>
        ''' Drop temp table used to merge records in.
        ''' </summary>
        ''' <param name="scConnection">Connection to database to use.</param>
        ''' <param name="stTransaction">Transaction to make call under.</param>
        Protected Shared Sub DropSourceTempTable(scConnection As SqlConnection, stTransaction As SqlTransaction)
            ' The merge and the delete both use the name #Source, so only one bulk operation can
            ' be in progress on a connection at a time. This one drop serves both.
            Dim strSql As String = "DROP TABLE [#Source]"

            Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
                scCommand.CommandTimeout = SQLTIMEOUT
                scCommand.ExecuteNonQuery()
            End Using
        End Sub

        ''' <summary>
        ''' Create table for bulk merging.
        ''' </summary>
        ''' <returns>Empty table with the columns of the bulk merge temp table.</returns>
        Protected Shared Function CreateBulkMergeTable() As DataTable
            'column names and case should match those of the temp table
            Dim oTable As New DataTable("PosKitItem")
            oTable.Columns.Add("PosKitItemID", GetType(Guid))
			oTable.Columns.Add("PosKitID", GetType(Guid))
			oTable.Columns.Add("ProductCode", GetType(String))
			oTable.Columns.Add("ProductCategoryID", GetType(Integer))
			oTable.Columns.Add("ProductTypeID", GetType(Integer))
			oTable.Columns.Add("ProductLocationID", GetType(Integer))
			oTable.Columns.Add("ProductGrade", GetType(String))
			oTable.Columns.Add("PosKitItemQty", GetType(Decimal))
			oTable.Columns.Add("PosKitItemTolerance", GetType(Decimal))
			oTable.Columns.Add("PosKitItmeAllowInterchange", GetType(Boolean))
            oTable.Columns.Add("PosKitItemIsActive", GetType(Boolean))
            oTable.Columns.Add("PosKitItemCreated", GetType(Date))
            oTable.Columns.Add("PosKitItemModified", GetType(Date))
            oTable.Columns.Add(BULK_MERGE_MODIFIED_FLAG_FIELD, GetType(Boolean))
            Return oTable
        End Function

        ''' <summary>
        ''' Create table for bulk deleting.
        ''' </summary>
        ''' <returns>Empty table with the columns of the bulk delete temp table.</returns>
        Protected Shared Function CreateBulkDeleteTable() As DataTable
            Dim oTable As New DataTable("PosKitItem")
            oTable.Columns.Add("PosKitItemID", GetType(Guid))
            Return oTable
        End Function

#End Region

#Region " Static private select methods "

        ''' <summary>
        ''' Run command and return its scalar result.
        ''' </summary>
        ''' <param name="scCommand">Command to read state from.</param>
        ''' <returns>Object, null if not found.</returns>
        Protected Shared Function LoadFromScalar(scCommand As SqlCommand) As Object
            Return scCommand.ExecuteScalar()
        End Function

        ''' <summary>
        ''' Load a single <see cref="DbPcsPosKitItem"/> from a command.
        ''' </summary>
        ''' <param name="scCommand">Command to run.</param>
        ''' <returns>First row converted to <see cref="DbPcsPosKitItem"/>, null if not found.</returns>
        Protected Shared Function LoadFromCommand(scCommand As SqlCommand) As DbPcsPosKitItem
            Dim oNewItem As DbPcsPosKitItem = Nothing

            Using drData As SqlDataReader = scCommand.ExecuteReader()
                Try
                    ' Only the first row is read; any further rows are ignored.
                    If drData.Read() Then
                        oNewItem = New DbPcsPosKitItem(drData)
                    End If
                Finally
                    drData.Close()
                End Try
            End Using

            Return oNewItem

        End Function

        ''' <summary>
        ''' Load all <see cref="DbPcsPosKitItem"/> objects from a command.
        ''' </summary>
        ''' <param name="scCommand">Command to run.</param>
        ''' <returns>List of all <see cref="DbPcsPosKitItem"/> objects returned. Do not return null.</returns>
        Protected Shared Function LoadFromCommandList(scCommand As SqlCommand) As List(Of DbPcsPosKitItem)
            Dim lstNewItems As New List(Of DbPcsPosKitItem)

            Using drData As SqlDataReader = scCommand.ExecuteReader()
                Try
                    Do While drData.Read()
                        lstNewItems.Add(New DbPcsPosKitItem(drData))
                    Loop
                Finally
                    drData.Close()
                End Try
            End Using

            Return lstNewItems

        End Function

        ''' <summary>
        ''' Create a <see cref="SqlParameter"/>
        ''' </summary>
        ''' <param name="strName">Name of parameter.</param>
        ''' <param name="sdtType">Type of parameter.</param>
        ''' <param name="objValue">Value of parameter.</param>
        ''' <returns>A <see cref="SqlParameter"/> to add to sql command.</returns>
        Protected Shared Function CreateParam(strName As String, sdtType As SqlDbType, objValue As Object) As SqlParameter
            Dim oParam As New SqlParameter(strName, sdtType)

            oParam.Value = objValue

            Return oParam
        End Function

#End Region

#Region " Static public select/count methods "

        ''' <summary>
        ''' Create a <see cref="SqlCommand"/> to count records in table, adding a where clause if supplied.
        ''' </summary>
        ''' <param name="astrWhere">Where clauses, joined with AND. May be null or empty, must NOT contain the word WHERE.</param>
        ''' <param name="aspParams">Parameters used in where statement. May be null or empty.</param>
        ''' <param name="scConnection">Connection to use.</param>
        ''' <param name="stTransaction">Optional transaction to make call under.</param>
        ''' <returns>A <see cref="SqlCommand"/>.</returns>
        Protected Shared Function CreateCount(astrWhere() As String, aspParams() As SqlParameter, scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
            Dim strSql As String = "SELECT COUNT(*)" & vbCrLf & _
             "FROM [PosKitItem]"
            Dim scCommand As SqlCommand

            If (Not astrWhere Is Nothing) AndAlso astrWhere.Length > 0 Then
                ' Clauses are joined the same way as in CreateSelect.
                strSql &= vbCrLf & "WHERE (" & String.Join(")" & vbCrLf & "AND (", astrWhere) & ")"
			End If

			scCommand = New SqlCommand(strSql, scConnection, stTransaction)
			scCommand.CommandTimeout = SQLTIMEOUT

            If (Not aspParams Is Nothing) AndAlso aspParams.Length > 0 Then scCommand.Parameters.AddRange(aspParams)

            Return scCommand
        End Function

        ''' <summary>
        ''' Create a <see cref="SqlCommand"/> to select rows, adding a where clause if supplied.
        ''' </summary>
        ''' <param name="astrWhere">Where clauses, joined with AND. May be null or empty, must NOT contain the word WHERE.</param>
        ''' <param name="aspParams">Parameters used in where statement. May be null or empty.</param>
        ''' <param name="astrSort">Sort statement, joined with commas. May be null or empty, must NOT contain the word ORDER BY.</param>
        ''' <param name="scConnection">Connection to use.</param>
        ''' <param name="stTransaction">Optional transaction to make call under.</param>
        ''' <returns>A <see cref="SqlCommand"/>.</returns>
        Protected Shared Function CreateSelect(astrWhere() As String, aspParams() As SqlParameter, astrSort() As String, scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
            Return CreateSelect(astrWhere, aspParams, astrSort, -1, scConnection, stTransaction)
        End Function

        ''' <summary>
        ''' Create a <see cref="SqlCommand"/> to select rows, adding a where clause if supplied.
        ''' </summary>
        ''' <param name="astrWhere">Where clauses, joined with AND. May be null or empty, must NOT contain the word WHERE.</param>
        ''' <param name="aspParams">Parameters used in where statement. May be null or empty.</param>
        ''' <param name="astrSort">Sort statement, joined with commas. May be null or empty, must NOT contain the word ORDER BY.</param>
        ''' <param name="intLimit">Maximum number of records to fetch.</param>
        ''' <param name="scConnection">Connection to use.</param>
        ''' <param name="stTransaction">Optional transaction to make call under.</param>
        ''' <returns>A <see cref="SqlCommand"/>.</returns>
        Protected Shared Function CreateSelect(astrWhere() As String, aspParams() As SqlParameter, astrSort() As String, intLimit As Integer, scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
            Dim strSql As String

            ' A negative limit means no TOP clause. A limit of 0 gives TOP (0), which returns no
            ' rows.
            If intLimit < 0 Then
                strSql = "SELECT "
            Else
                strSql = "SELECT TOP (" & intLimit & ") "
            End If

			strSql &= "[PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified]" & vbCrLf & _
             "FROM [PosKitItem]"

            ' Each clause is wrapped in its own parentheses so an OR inside one does not spread to
            ' the others. For example, {"A = 1 OR B = 2", "C = 3"} becomes WHERE (A = 1 OR B = 2)
            ' AND (C = 3). Clauses go into the text as given, so values belong in aspParams.
            If (Not astrWhere Is Nothing) AndAlso astrWhere.Length > 0 Then strSql &= vbCrLf & "WHERE (" & String.Join(")" & vbCrLf & "AND (", astrWhere) & ")"

            ' Sort entries are inserted as given and joined with commas, e.g. {"[ProductCode]",
            ' "[PosKitItemQty] DESC"}.
            If (Not astrSort Is Nothing) AndAlso astrSort.Length > 0 Then strSql &= vbCrLf & "ORDER BY " & String.Join(", ", astrSort)

            Dim scCommand As New SqlCommand(strSql, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT

            If (Not aspParams Is Nothing) AndAlso aspParams.Length > 0 Then scCommand.Parameters.AddRange(aspParams)

            Return scCommand

        End Function

#End Region

#Region " Static CRUD command methods"

        ''' <summary>
        ''' Create the insert sql statement.
        ''' </summary>
        ''' <param name="scConnection">Connection to use.</param>
        ''' <param name="stTransaction">Optional different to make call under.</param>
        ''' <returns>A <see cref="SqlCommand"/>.</returns>
        Protected Shared Function CreateInsert( _
         scConnection As SqlConnection, _
         stTransaction As SqlTransaction _
         ) As SqlCommand
            Dim strSql As String = "INSERT INTO [PosKitItem] ([PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified])" & vbCrLf &
            "VALUES (@PosKitItemID, @PosKitID, @ProductCode, @ProductCategoryID, @ProductTypeID, @ProductLocationID, @ProductGrade, @PosKitItemQty, @PosKitItemTolerance, @PosKitItmeAllowInterchange, @PosKitItemIsActive, @PosKitItemCreated, @PosKitItemModified)"

			Dim scCommand As New SqlCommand(strSql, scConnection, stTransaction)
			scCommand.CommandTimeout = SQLTIMEOUT

			' SetParamsInsert fills values by index, so the order of these Add calls must stay
			' aligned with it. The SQL text uses names, so its order is free.
			scCommand.Parameters.Add("@PosKitItemID", SqlDbType.UniqueIdentifier)
			scCommand.Parameters.Add("@PosKitID", SqlDbType.UniqueIdentifier)
			scCommand.Parameters.Add("@ProductCode", SqlDbType.NVarChar)
			scCommand.Parameters.Add("@ProductCategoryID", SqlDbType.Int)
			scCommand.Parameters.Add("@ProductTypeID", SqlDbType.Int)
			scCommand.Parameters.Add("@ProductLocationID", SqlDbType.Int)
			scCommand.Parameters.Add("@ProductGrade", SqlDbType.NVarChar)
			scCommand.Parameters.Add("@PosKitItemQty", SqlDbType.Decimal)
			scCommand.Parameters.Add("@PosKitItemTolerance", SqlDbType.Decimal)
			scCommand.Parameters.Add("@PosKitItmeAllowInterchange", SqlDbType.Bit)
            scCommand.Parameters.Add("@PosKitItemIsActive", SqlDbType.Bit)
            scCommand.Parameters.Add("@PosKitItemCreated", SqlDbType.DateTime)
            scCommand.Parameters.Add("@PosKitItemModified", SqlDbType.DateTime)

            Return scCommand

        End Function

        ''' <summary>
        ''' Create the update sql statement.
        ''' </summary>
        ''' <param name="scConnection">Connection to use.</param>
        ''' <param name="stTransaction">Optional different to make call under.</param>
        ''' <returns>A <see cref="SqlCommand"/>.</returns>
        Protected Shared Function CreateUpdate( _
         scConnection As SqlConnection, _
         stTransaction As SqlTransaction _
         ) As SqlCommand
            Dim strSql As String = "UPDATE [PosKitItem]" & vbCrLf &
            "SET [PosKitID] = @PosKitID, [ProductCode] = @ProductCode, [ProductCategoryID] = @ProductCategoryID, [ProductTypeID] = @ProductTypeID, [ProductLocationID] = @ProductLocationID, [ProductGrade] = @ProductGrade, [PosKitItemQty] = @PosKitItemQty, [PosKitItemTolerance] = @PosKitItemTolerance, [PosKitItmeAllowInterchange] = @PosKitItmeAllowInterchange, [PosKitItemIsActive] = @PosKitItemIsActive, [PosKitItemCreated] = @PosKitItemCreated, [PosKitItemModified] = @PosKitItemModified" & vbCrLf &
            "WHERE ([PosKitItemID] = @PosKitItemID)"

			Dim scCommand As New SqlCommand(strSql, scConnection, stTransaction)
			scCommand.CommandTimeout = SQLTIMEOUT

			' @PosKitItemID is added first although it appears last in the SQL, because
			' SetParamsUpdate writes the key to index 0. Parameters bind by name, so only this Add
			' order must match the indexes.
			scCommand.Parameters.Add("@PosKitItemID", SqlDbType.UniqueIdentifier)
			scCommand.Parameters.Add("@PosKitID", SqlDbType.UniqueIdentifier)
			scCommand.Parameters.Add("@ProductCode", SqlDbType.NVarChar)
			scCommand.Parameters.Add("@ProductCategoryID", SqlDbType.Int)
			scCommand.Parameters.Add("@ProductTypeID", SqlDbType.Int)
			scCommand.Parameters.Add("@ProductLocationID", SqlDbType.Int)
			scCommand.Parameters.Add("@ProductGrade", SqlDbType.NVarChar)
			scCommand.Parameters.Add("@PosKitItemQty", SqlDbType.Decimal)
			scCommand.Parameters.Add("@PosKitItemTolerance", SqlDbType.Decimal)
			scCommand.Parameters.Add("@PosKitItmeAllowInterchange", SqlDbType.Bit)
            scCommand.Parameters.Add("@PosKitItemIsActive", SqlDbType.Bit)
            scCommand.Parameters.Add("@PosKitItemCreated", SqlDbType.DateTime)
            scCommand.Parameters.Add("@PosKitItemModified", SqlDbType.DateTime)

            Return scCommand

        End Function

        ''' <summary>
        ''' Create the delete sql statement.
        ''' </summary>
        ''' <param name="scConnection">Connection to use.</param>
        ''' <param name="stTransaction">Optional different to make call under.</param>
        ''' <returns>A <see cref="SqlCommand"/>.</returns>
        Protected Shared Function CreateDelete( _
         scConnection As SqlConnection, _
         stTransaction As SqlTransaction _
         ) As SqlCommand
            Dim strSql As String = "DELETE FROM [PosKitItem]" & vbCrLf & _
            "WHERE [PosKitItemID] = @PosKitItemID"

            Dim scCommand As New SqlCommand(strSql, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT

            scCommand.Parameters.Add("@PosKitItemID", SqlDbType.UniqueIdentifier)

            Return scCommand

        End Function

        ''' <summary>
        ''' Create a merge statement that will insert, update or delete all rows in target table
        ''' to match rows from source table. May elect not to insert or not to
        ''' delete rows. This uses a neat little trick where the ON statement is used with a dummy
        ''' join in order to get a cartesion join between source and target, which allows the insert
        ''' to happen, deletes are specifically NON matches (these should not exist) and updates
        ''' are supposed to be NON matches (removed via the WHEN MATCHED AND ... clause).
        ''' 
        ''' Merges will occur only where the partition fields are the same. This is only important when
        ''' you do NOT supply foreign keys in the list, you instead supply individual objects (which
        ''' contains a list and a parent key) and call bulk merge on that list. Failing to provide param
        ''' will merge all rows in table that match primary key, including those which do not have
        ''' the same foreign key. Each table in here could conceivably have one or more partition fields,
        ''' and each partition field should be declared in the function call.
        ''' </summary>
        ''' <param name="blnInsert">If true, rows in source table that do not exist in target table will be inserted into target table.</param>
        ''' <param name="blnUpdate">If true, rows in source table that do exist in target table will be updated into target table.</param>
        ''' <param name="blnDelete">If true, rows in target table that do not exist in source table will be deleted in target table.</param>
        ''' <param name="astrPartitionFields">Optional list of partition fields, which are fields that should be created as parameters.</param>
        ''' <param name="scConnection">Connection to use.</param>
        ''' <param name="stTransaction">Optional different to make call under.</param>
        ''' <returns>A <see cref="SqlCommand"/> which will return action and record index when run.</returns>
        Protected Shared Function CreateBulkMerge( _
         blnInsert As Boolean, _
         blnUpdate As Boolean, _
         blnDelete As Boolean, _
         astrPartitionFields() As String, _
         scConnection As SqlConnection, _
         stTransaction As SqlTransaction _
         ) As SqlCommand

            'create merge statement
            Dim strSql As String = "DECLARE @Output TABLE([__Action__] NVARCHAR(10), [__RecordIndex__] BIGINT);" & vbCrLf & _
             "MERGE INTO [PosKitItem] AS d" & vbCrLf & _
             "USING [#Source] AS s" & vbCrLf & _
             "ON (((d.[PosKitItemID] IS NOT NULL AND s.[PosKitItemID] IS NOT NULL AND d.[PosKitItemID] = s.[PosKitItemID]) OR (d.[PosKitItemID] IS NULL AND s.[PosKitItemID] IS NULL)))" & vbCrLf

            'add partition fields so deletes only occur on matching rows
            If (Not astrPartitionFields Is Nothing) AndAlso astrPartitionFields.Length > 0 Then
                ' The key test in the ON clause treats two NULL keys as equal, since a plain =
                ' never matches NULL. Each partition field adds d.[F] = s.[F] to that test. A row
                ' with the same key but a different partition value then counts as unmatched on
                ' both sides.
                strSql &= "AND (" & String.Join(") AND (", (From strField As String In astrPartitionFields Select "d." & EscapeSqlName(strField) & " = s." & EscapeSqlName(strField)).ToArray()) & ")" & vbCrLf
            End If

            'inserts can be done here
            If blnInsert Then
                strSql &= "WHEN NOT MATCHED BY TARGET" & vbCrLf
                strSql &= "    THEN INSERT ([PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified])" & vbCrLf
                strSql &= "    VALUES (s.[PosKitItemID], s.[PosKitID], s.[ProductCode], s.[ProductCategoryID], s.[ProductTypeID], s.[ProductLocationID], s.[ProductGrade], s.[PosKitItemQty], s.[PosKitItemTolerance], s.[PosKitItmeAllowInterchange], s.[PosKitItemIsActive], s.[PosKitItemCreated], s.[PosKitItemModified])" & vbCrLf
            End If

            'deletes can be done here
            If blnDelete Then
                If (Not astrPartitionFields Is Nothing) AndAlso astrPartitionFields.Length > 0 Then
                    strSql &= "WHEN NOT MATCHED BY SOURCE AND (" & String.Join(") AND (", (From strField As String In astrPartitionFields Select "d." & EscapeSqlName(strField) & " = @" & strField).ToArray()) & ")" & vbCrLf
                Else
                    ' With no partition fields this deletes every unmatched row in the whole
                    ' target table, not only rows related to the uploaded records.
                    strSql &= "WHEN NOT MATCHED BY SOURCE" & vbCrLf
                End If
                strSql &= "    THEN DELETE" & vbCrLf
            End If

            'updates can be done here
            If blnUpdate Then

                'match only source records which are flagged to modified via the "__MODIFIED__" column
                strSql &= "WHEN MATCHED AND " & EscapeSqlName(BULK_MERGE_MODIFIED_FLAG_FIELD) & " = 1" & vbCrLf

                'update these fields and set this row to be updated
                strSql &= "    THEN UPDATE SET d.[PosKitID] = s.[PosKitID], d.[ProductCode] = s.[ProductCode], d.[ProductCategoryID] = s.[ProductCategoryID], d.[ProductTypeID] = s.[ProductTypeID], d.[ProductLocationID] = s.[ProductLocationID], d.[ProductGrade] = s.[ProductGrade], d.[PosKitItemQty] = s.[PosKitItemQty], d.[PosKitItemTolerance] = s.[PosKitItemTolerance], d.[PosKitItmeAllowInterchange] = s.[PosKitItmeAllowInterchange], d.[PosKitItemIsActive] = s.[PosKitItemIsActive], d.[PosKitItemCreated] = s.[PosKitItemCreated], d.[PosKitItemModified] = s.[PosKitItemModified]" & vbCrLf

            End If

            ' $action gives INSERT, UPDATE or DELETE for each affected target row. Deleted rows
            ' have no source row, so their record index is NULL. ProcessMerge reads only the
            ' action column.
            strSql &= "OUTPUT $action, s.[__RecordIndex__] INTO @Output;" & vbCrLf
            ' The semicolon on the OUTPUT line ends the MERGE, which SQL Server requires. This
            ' SELECT then returns the captured rows as the result set that ProcessMerge reads.
            strSql &= "SELECT * FROM @Output"

            'create command
            Return New SqlCommand(strSql, scConnection, stTransaction) With { _
            .CommandTimeout = SQLTIMEOUT _
            }

        End Function

        ''' <summary>
        ''' Create the delete using a bulk source statement.
        ''' </summary>
        ''' <param name="scConnection">Connection to use.</param>
        ''' <param name="stTransaction">Optional different to make call under.</param>
        ''' <returns>A <see cref="SqlCommand"/>.</returns>
        Protected Shared Function CreateBulkDelete( _
         scConnection As SqlConnection, _
         stTransaction As SqlTransaction _
         ) As SqlCommand

            'create delete statement
            Dim strSql As String = "DELETE d" & vbCrLf & _
             "FROM [PosKitItem] d" & vbCrLf &
            "INNER JOIN [#Source] s ON (((d.[PosKitItemID] IS NOT NULL AND s.[PosKitItemID] IS NOT NULL AND d.[PosKitItemID] = s.[PosKitItemID]) OR (d.[PosKitItemID] IS NULL AND s.[PosKitItemID] IS NULL)))"

            ' The join uses the same NULL-aware key test as the merge.
            Return New SqlCommand(strSql, scConnection, stTransaction) With { _
             .CommandTimeout = SQLTIMEOUT _
             }

        End Function

#End Region

#Region " Misc static methods "

        ''' <summary>
        ''' Replace ] with ]] and then surround with [].
        ''' </summary>
        ''' <param name="strName">Name to escape.</param>
        ''' <returns>Escaped string.</returns>
        Protected Shared Function EscapeSqlName(strName As String) As String
            ' A closing bracket is doubled before wrapping, so "a]b" becomes "[a]]b]".
            Return "[" & strName.Replace("]", "]]") & "]"
        End Function

#End Region

#Region " Async methods "

        ''' <summary>
        ''' Drop temp table used to merge records in.
        ''' </summary>
        ''' <param name="scConnection">Connection to database to use.</param>
        ''' <param name="stTransaction">Transaction to make call under.</param>
        Protected Shared Async Function DropSourceTempTableAsync(scConnection As SqlConnection, stTransaction As SqlTransaction) As Task
            Dim strSql As String = "DROP TABLE [#Source]"

            Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
                scCommand.CommandTimeout = SQLTIMEOUT
                Await scCommand.ExecuteNonQueryAsync()
            End Using
        End Function

        ''' <summary>
        ''' Run command and return its scalar result.
        ''' </summary>
        ''' <param name="scCommand">Command to read state from.</param>
        ''' <returns>Object, null if not found.</returns>
        Protected Shared Async Function LoadFromScalarAsync(scCommand As SqlCommand) As Task(Of Object)
            Return Await scCommand.ExecuteScalarAsync()
        End Function

        ''' <summary>
        ''' Load a single <see cref="DbPcsPosKitItem"/> from a command.
        ''' </summary>
        ''' <param name="scCommand">Command to run.</param>
        ''' <returns>First row converted to <see cref="DbPcsPosKitItem"/>, null if not found.</returns>
        Protected Shared Async Function LoadFromCommandAsync(scCommand As SqlCommand) As Task(Of DbPcsPosKitItem)
            Dim oNewItem As DbPcsPosKitItem = Nothing

            ' Rows are read with the positional constructor, so the same column order applies as
            ' in the blocking loaders.
            Using drData As SqlDataReader = Await scCommand.ExecuteReaderAsync()
                Try
                    If Await drData.ReadAsync() Then
                        oNewItem = New DbPcsPosKitItem(drData)
                    End If
                Finally
                    drData.Close()
                End Try
            End Using

            Return oNewItem

        End Function

        ''' <summary>
        ''' Load all <see cref="DbPcsPosKitItem"/> objects from a command.
        ''' </summary>
        ''' <param name="scCommand">Command to run.</param>
        ''' <returns>List of all <see cref="DbPcsPosKitItem"/> objects returned. Do not return null.</returns>
        Protected Shared Async Function LoadFromCommandListAsync(scCommand As SqlCommand) As Task(Of List(Of DbPcsPosKitItem))
            Dim lstNewItems As New List(Of DbPcsPosKitItem)

            Using drData As SqlDataReader = Await scCommand.ExecuteReaderAsync()
                Try
                    Do While Await drData.ReadAsync()
                        lstNewItems.Add(New DbPcsPosKitItem(drData))
                    Loop
                Finally
                    drData.Close()
                End Try
            End Using

            Return lstNewItems

        End Function

        ''' <summary>
        ''' Get count of objects of this type in database.
        ''' </summary>
        ''' <param name="scConnection">Connection to database to use.</param>
        ''' <param name="stTransaction">Optional transaction to make call under.</param>
        ''' <returns>Number of objects.</returns>
        Public Shared Async Function GetCountAsync(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task(Of Integer)
            Using scCommand As SqlCommand = CreateCount(Nothing, Nothing, scConnection, stTransaction)

                ' The scalar is converted to Integer on return, as in GetCount.
                Return Await LoadFromScalarAsync(scCommand)
            End Using
        End Function

        ''' <summary>
        ''' Get list of all objects of this type in database.
        ''' </summary>
        ''' <param name="scConnection">Connection to database to use.</param>
        ''' <param name="stTransaction">Optional transaction to make call under.</param>
        ''' <returns>List of objects loaded from database.</returns>
        Public Shared Async Function LoadAllAsync(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task(Of List(Of DbPcsPosKitItem))
            Using scCommand As SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)

                Return Await LoadFromCommandListAsync(scCommand)
            End Using
        End Function

		''' <summary>
		''' Load <see cref="DbPcsPosKitItem"/> based upon primary key fields.
		''' </summary>
        Public Shared Async Function LoadByIDAsync( _
         ByVal gPosKitItemID As Guid, _
         scConnection As SqlConnection, _
         Optional stTransaction As SqlTransaction = Nothing _
         ) As Task(Of DbPcsPosKitItem)
            Using scCommand As SqlCommand = CreateSelect( _
             New String() {"[PosKitItemID] = @PosKitItemID"}, _
             New SqlParameter() {CreateParam("@PosKitItemID", SqlDbType.UniqueIdentifier, gPosKitItemID)}, _
             Nothing, scConnection, stTransaction)

                Return Await LoadFromCommandAsync(scCommand)
            End Using
        End Function

		''' <summary>
		''' Save if changes have been made.
		''' </summary>
		''' <param name="scConnection">Connection to use to connect to database.</param>
		''' <param name="stTransaction">Optional transactio to make call under.</param>
		Public Async Function SaveAsync( _
		 scConnection As SqlConnection, _
		 Optional stTransaction As SqlTransaction = Nothing _
		 ) As Task
			If m_blnIsNew Then
				Using scCommand As SqlCommand = CreateInsert(scConnection, stTransaction)
					SetParamsInsert(scCommand)
					Await scCommand.ExecuteNonQueryAsync()

					m_blnIsNew = False
					m_blnIsDirty = False
				End Using
			ElseIf m_blnIsDirty Then
				Using scCommand As SqlCommand = CreateUpdate(scConnection, stTransaction)
					SetParamsUpdate(scCommand)
					Await scCommand.ExecuteNonQueryAsync()

					m_blnIsNew = False
					m_blnIsDirty = False
				End Using
			End If
		End Function

		''' <summary>
		''' Delete object from database.
		''' </summary>
		''' <param name="scConnection">Connection to use to connect to database.</param>
		''' <param name="stTransaction">Optional transactio to make call under.</param>
		Public Async Function DeleteAsync( _
		 scConnection As SqlConnection, _
		 Optional stTransaction As SqlTransaction = Nothing _
		 ) As Task
			If m_blnIsNew Then Return

			Using scCommand As SqlCommand = CreateDelete(scConnection, stTransaction)
				SetParamsDelete(scCommand)
				Await scCommand.ExecuteNonQueryAsync()
			End Using

		End Function

		''' <summary>
		''' Save all unsaved changes in list of <see cref="DbPcsPosKitItem"/>.
		''' </summary>
		''' <param name="lstRecords">List of <see cref="DbPcsPosKitItem"/> objects to save.</param>
		''' <param name="scConnection">Connection to database to use.</param>
		''' <param name="stTransaction">Optional different to make call under.</param>
		''' <returns>Summary of changes made.</returns>
		Public Shared Async Function SaveAsync(lstRecords As List(Of DbPcsPosKitItem), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task(Of Changes)
			Dim llsChanges As New LinkedList(Of DbPcsPosKitItem)

            For Each drOne As DbPcsPosKitItem In lstRecords
                If (drOne.m_blnIsNew OrElse drOne.m_blnIsDirty) Then llsChanges.AddLast(drOne)
            Next

			Return Await BulkMergeAsync(llsChanges.ToArray(), True, True, False, scConnection, stTransaction)
		End Function

		''' <summary>
		''' Make table match list of <see cref="DbPcsPosKitItem"/>, inserting, updating and deleting as needed.
		''' </summary>
		''' <param name="lstRecords">List of <see cref="DbPcsPosKitItem"/> objects to sync.</param>
		''' <param name="scConnection">Connection to database to use.</param>
		''' <param name="stTransaction">Optional different to make call under.</param>
		''' <returns>Summary of changes made.</returns>
		Public Shared Async Function SyncAsync(lstRecords As List(Of DbPcsPosKitItem), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task(Of Changes)
			Return Await BulkMergeAsync(lstRecords.ToArray(), True, True, True, scConnection, stTransaction)
		End Function

        ''' <summary>
        ''' Delete all records in table that match an element in the passed list.
        ''' </summary>
        ''' <param name="lstRecords">List of <see cref="DbPcsPosKitItem"/> objects to delete.</param>
        ''' <param name="scConnection">Connection to database to use.</param>
        ''' <param name="stTransaction">Optional different to make call under.</param>
        ''' <returns>Number of records deleted.</returns>
        Public Shared Async Function DeleteAsync(lstRecords As List(Of DbPcsPosKitItem), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task(Of Integer)
            Return Await BulkDeleteAsync(lstRecords.ToArray(), scConnection, stTransaction)
        End Function

        ''' <summary>
        ''' Save data using bulk merge. Procedure varies slightly depending on flags specified, but
        ''' generally (1) build temp table, (2) insert into temp table, (3) bulk merge, (4) delete temp table.
        ''' </summary>
        ''' <param name="atRecords">Array of <see cref="DbPcsPosKitItem"/> objects to save.</param>
        ''' <param name="blnInsert">Flag if records SHOULD be inserted.</param>
        ''' <param name="blnUpdate">Flag if records SHOULD be updated.</param>
        ''' <param name="blnDelete">Flag if records SHOULD be deleted.</param>
        ''' <param name="scConnection">Connection to database to use.</param>
        ''' <param name="stTransaction">Transaction to make call under.</param>
        ''' <returns>Summary of changes made.</returns>
        Protected Shared Async Function BulkMergeAsync(atRecords As DbPcsPosKitItem(), blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, scConnection As SqlConnection, stTransaction As SqlTransaction) As Task(Of Changes)
            Dim oChanges As Changes
            Dim oException As Exception = Nothing

            'create the temp table
            Await CreateMergeSourceTempTableAsync(scConnection, stTransaction)

            Try
                'insert the data into the temp table
                Await UploadMergeRecordsToTempAsync(atRecords, scConnection, stTransaction)

                'now call the big-ass sql statement that pulls it all together
                Using scCommand As SqlCommand = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)
                    oChanges = Await ProcessMergeAsync(atRecords, scCommand, scConnection, stTransaction)
                End Using
            Catch ex2 As Exception
                oException = ex2
            Finally
                ' Same drop rule as BulkMerge. Here the drop runs synchronously.
                If oException Is Nothing OrElse stTransaction Is Nothing Then DropSourceTempTable(scConnection, stTransaction)
            End Try

            If oException IsNot Nothing Then
                Throw oException
            Else
                For Each oRecord As DbPcsPosKitItem In atRecords
                    oRecord.m_blnIsNew = False
                    oRecord.m_blnIsDirty = False
                Next
            End If

            Return oChanges
        End Function

        ''' <summary>
        ''' Delete a number of records using bulk.
        ''' </summary>
        ''' <param name="atRecords">Array of <see cref="DbPcsPosKitItem"/> objects to delete.</param>
        ''' <param name="scConnection">Connection to database to use.</param>
        ''' <param name="stTransaction">Transaction to make call under.</param>
        ''' <returns>Number of records deleted.</returns>
        Protected Shared Async Function BulkDeleteAsync(atRecords As DbPcsPosKitItem(), scConnection As SqlConnection, stTransaction As SqlTransaction) As Task(Of Integer)
            Dim intDeleted As Integer
            Dim oException As Exception = Nothing

            'create the temp table
            Await CreateDeleteSourceTempTableAsync(scConnection, stTransaction)

            Try
                'insert the data into the temp table
                Using dtValues As DataTable = CreateBulkDeleteTable()
                    Dim drRow As DataRow

                    For Each oRecord As DbPcsPosKitItem In atRecords
                        drRow = dtValues.NewRow()
                        oRecord.SetRowDelete(drRow)
                        dtValues.Rows.Add(drRow)
                    Next

                    Using bcCopy As SqlBulkCopy = New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                        bcCopy.DestinationTableName = "#Source" ' insert into temp table

                        For Each dcFields As DataColumn In dtValues.Columns
                            bcCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(dcFields.ColumnName, dcFields.ColumnName))
                        Next

                        Await bcCopy.WriteToServerAsync(dtValues)
                    End Using
                End Using

                'now call the big-ass sql statement that pulls it all together
                Using scCommand As SqlCommand = CreateBulkDelete(scConnection, stTransaction)
                    intDeleted = Await scCommand.ExecuteNonQueryAsync()
                End Using

            Catch ex2 As Exception
                oException = ex2
            Finally
                ' Same drop rule as BulkMerge.
                If oException Is Nothing OrElse stTransaction Is Nothing Then DropSourceTempTable(scConnection, stTransaction)
            End Try

            If oException IsNot Nothing Then
                Throw oException
            Else
                Return intDeleted
            End If

        End Function

        ''' <summary>
        ''' Run merge command and count rows inserted, updated and deleted.
        ''' </summary>
        ''' <param name="atRecords">Array of <see cref="DbPcsPosKitItem"/> objects which have been updated.</param>
        ''' <param name="scMerge">Command to run.</param>
        ''' <param name="scConnection">Connection to database to use.</param>
        ''' <param name="stTransaction">Transaction to make call under.</param>
        ''' <returns>Summary of changes made.</returns>
        Protected Shared Async Function ProcessMergeAsync(atRecords As DbPcsPosKitItem(), scMerge As SqlCommand, scConnection As SqlConnection, stTransaction As SqlTransaction) As Task(Of Changes)
            Dim intRowInserted As Integer = 0
            Dim intRowUpdated As Integer = 0
            Dim intRowDeleted As Integer = 0

            Using drResults As SqlDataReader = Await scMerge.ExecuteReaderAsync()
                Try
                    Do While Await drResults.ReadAsync()
                        Select Case CStr(drResults(0)).ToLowerInvariant()
                            Case "insert"
                                intRowInserted += 1
                            Case "update"
                                intRowUpdated += 1
                            Case "delete"
                                intRowDeleted += 1
                        End Select
                    Loop

                Finally
                    drResults.Close()
                End Try
            End Using

            Return New Changes(intRowInserted, intRowUpdated, intRowDeleted)
        End Function

        ''' <summary>
        ''' Upload records to merge in temp table so they can be bulk merged.
        ''' </summary>
        ''' <param name="atRecords">Array of <see cref="DbPcsPosKitItem"/> objects which have been updated.</param>
        ''' <param name="scConnection">Connection to database to use.</param>
        ''' <param name="stTransaction">Transaction to make call under.</param>
        Protected Shared Async Function UploadMergeRecordsToTempAsync(atRecords As DbPcsPosKitItem(), scConnection As SqlConnection, stTransaction As SqlTransaction) As Task
            Using dtValues As DataTable = CreateBulkMergeTable()
                Dim drRow As DataRow

                'put each record in table
                For Each oRecord As DbPcsPosKitItem In atRecords
                    drRow = dtValues.NewRow()
                    oRecord.SetRowMerge(drRow)
                    dtValues.Rows.Add(drRow)
                Next

                'write all data into temp table
                Using bcCopy As SqlBulkCopy = New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                    bcCopy.DestinationTableName = "#Source" ' insert into temp table

                    For Each dcFields As DataColumn In dtValues.Columns
                        bcCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(dcFields.ColumnName, dcFields.ColumnName))
                    Next

                    Await bcCopy.WriteToServerAsync(dtValues)
                End Using
            End Using
        End Function

        ''' <summary>
        ''' Create temp table to store changes to be made by bulk merge.
        ''' </summary>
        ''' <param name="scConnection">Connection to database to use.</param>
        ''' <param name="stTransaction">Optional different to make call under.</param>
        Protected Shared Async Function CreateMergeSourceTempTableAsync(scConnection As SqlConnection, stTransaction As SqlTransaction) As Task
            ' Same layout as CreateMergeSourceTempTable. A column change must be made in both, and
            ' in CreateBulkMergeTable.
            Dim strSql As String = "CREATE TABLE [#Source] ([PosKitItemID] UNIQUEIDENTIFIER, [PosKitID] UNIQUEIDENTIFIER, [ProductCode] NVARCHAR(MAX), [ProductCategoryID] INT, [ProductTypeID] INT, [ProductLocationID] INT, [ProductGrade] NVARCHAR(MAX), [PosKitItemQty] DECIMAL(29,9), [PosKitItemTolerance] DECIMAL(29,9), [PosKitItmeAllowInterchange] BIT, [PosKitItemIsActive] BIT, [PosKitItemCreated] DATETIME, [PosKitItemModified] DATETIME, [__RecordIndex__] BIGINT IDENTITY(0, 1), [__MODIFIED__] BIT NOT NULL)"

            Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
                scCommand.CommandTimeout = SQLTIMEOUT
                Await scCommand.ExecuteNonQueryAsync()
            End Using
        End Function

        ''' <summary>
        ''' Create temp table to store deletes to be made by bulk merge.
        ''' </summary>
        ''' <param name="scConnection">Connection to database to use.</param>
        ''' <param name="stTransaction">Optional different to make call under.</param>
        Protected Shared Async Function CreateDeleteSourceTempTableAsync(scConnection As SqlConnection, stTransaction As SqlTransaction) As Task
            Dim strSql As String = "CREATE TABLE [#Source] ([PosKitItemID] UNIQUEIDENTIFIER)"

            Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
                scCommand.CommandTimeout = SQLTIMEOUT
                Await scCommand.ExecuteNonQueryAsync()
            End Using
        End Function

#End Region

    End Class
