' Loads the rows of the ProductBarcodes table as read-only objects. LoadAll runs one SELECT and
' resolves the four column positions once through the nested Ordinals class. It then builds one
' object per row through the private reader constructor, so instances come only from the database
' and expose their values through getters alone.
Imports System.Data.SqlClient

Public Class ProductBarcode

#Region "Properties"

    Private _ProductCode As String
    Public ReadOnly Property ProductCode As String
        Get
            Return _ProductCode
        End Get
    End Property

    Private _ProductAltBarcode As String
    Public ReadOnly Property ProductAltBarcode As String
        Get
            Return _ProductAltBarcode
        End Get
    End Property

    Private _ProductAltSupplier As String
    Public ReadOnly Property ProductAltSupplier As String
        Get
            Return _ProductAltSupplier
        End Get
    End Property

    Private _ProductAltSupplierCode As String
    Public ReadOnly Property ProductAltSupplierCode As String
        Get
            Return _ProductAltSupplierCode
        End Get
    End Property

#End Region

#Region "Object Life"

    ''' <summary>
    ''' fldProductCode is read as it comes; the other three columns may be NULL, and each one tests
    ''' IsDBNull first so it holds Nothing instead of DBNull.
    ''' </summary>
    Private Sub New(drReader As SqlDataReader, oOrdinals As Ordinals)

        _ProductCode = drReader(oOrdinals.fldProductCode)
        _ProductAltBarcode = If(drReader.IsDBNull(oOrdinals.fldProductAltBarcodes), Nothing, drReader(oOrdinals.fldProductAltBarcodes))
        _ProductAltSupplier = If(drReader.IsDBNull(oOrdinals.fldProductAltSupplier), Nothing, drReader(oOrdinals.fldProductAltSupplier))
        _ProductAltSupplierCode = If(drReader.IsDBNull(oOrdinals.fldProductAltSupplierCode), Nothing, drReader(oOrdinals.fldProductAltSupplierCode))

    End Sub

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Returns every row with no filter and takes no transaction; an empty table gives an empty
    ''' list.
    ''' </summary>
    Public Shared Function LoadAll(scConnection As SqlConnection) As List(Of ProductBarcode)

        Dim oOrds As Ordinals
        Dim lstRecords As New List(Of ProductBarcode)

        Const strSqlRead As String =
            "SELECT [fldProductCode], [fldProductAltBarcodes], [fldProductAltSupplier], [fldProductAltSupplierCode]" & vbCrLf &
            "FROM [ProductBarcodes]"

        Using scCommand As New SqlCommand(strSqlRead, scConnection)

            Using drReader As SqlDataReader = scCommand.ExecuteReader()

                Try
                    oOrds = New Ordinals(drReader)

                    While drReader.Read()

                        lstRecords.Add(New ProductBarcode(drReader, oOrds))

                    End While
                Finally
                    drReader.Close()
                End Try

            End Using

        End Using

        Return lstRecords

    End Function


#End Region

#Region "Helper Class"

    'Class to store ordinal number of columns according to SqlReader
    Private Class Ordinals

        Public ReadOnly fldProductCode As Integer
        Public ReadOnly fldProductAltBarcodes As Integer
        Public ReadOnly fldProductAltSupplier As Integer
        Public ReadOnly fldProductAltSupplierCode As Integer

        ''' <summary>
        ''' GetOrdinal throws when a column is missing, so the SELECT in LoadAll must keep all four
        ''' names.
        ''' </summary>
        Public Sub New(drReader As SqlDataReader)

            fldProductCode = drReader.GetOrdinal("fldProductCode")
            fldProductAltBarcodes = drReader.GetOrdinal("fldProductAltBarcodes")
            fldProductAltSupplier = drReader.GetOrdinal("fldProductAltSupplier")
            fldProductAltSupplierCode = drReader.GetOrdinal("fldProductAltSupplierCode")

        End Sub

    End Class

#End Region

End Class
