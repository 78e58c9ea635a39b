''' <summary>
''' Wraps one product row in a read-only snapshot, which kit entries use as their own product and
''' kit items collect as matching products. The constructor copies each field once, so the
''' properties do not follow later edits to the row; only Row gives live access. ToString builds a
''' one-line display text.
''' </summary>
Friend Class PosKitProductEntry
    Public ReadOnly Property Row As clsDbProduct.clsDrProduct
        Get
            Return _Row
        End Get
    End Property
    Private _Row As clsDbProduct.clsDrProduct
    Public ReadOnly Property ProductCode As String
        Get
            Return _ProductCode
        End Get
    End Property
    Public ReadOnly Property Barcode As String
        Get
            Return _Barcode
        End Get
    End Property
    Public ReadOnly Property Price As Decimal
        Get
            Return _Price
        End Get
    End Property
    Public ReadOnly Property CategoryID As Integer?
        Get
            Return _CategoryID
        End Get
    End Property
    Public ReadOnly Property TypeID As Integer?
        Get
            Return _TypeID
        End Get
    End Property
    Public ReadOnly Property LocationID As Integer?
        Get
            Return _LocationID
        End Get
    End Property
    Public ReadOnly Property Grade As String
        Get
            Return _Grade
        End Get
    End Property
    Public ReadOnly Property Description As String
        Get
            Return _Description
        End Get
    End Property
    Private _ProductCode As String
    Private _Barcode As String
    Private _Price As Decimal
    Private _CategoryID As Integer?
    Private _TypeID As Integer?
    Private _LocationID As Integer?
    Private _Grade As String
    Private _Description As String

    ''' <summary>
    ''' Fields read here are captured at construction; if the row changes afterwards, only Row shows
    ''' the new values.
    ''' </summary>
    Public Sub New(drRow As clsDbProduct.clsDrProduct)
        _Row = drRow
        _ProductCode = drRow.fldProductCode
        _Barcode = CStr(drRow.fldProductEANBarcode)
        _Price = drRow.fldProductPrice
        ' A null column skips the assignment, so the nullable property or Grade stays Nothing
        ' rather than taking a default such as zero.
        If Not drRow.IsfldProductCategoryIDNull Then _CategoryID = CInt(drRow.fldProductCategoryID)
        If Not drRow.IsfldProductTypeIDNull Then _TypeID = drRow.fldProductTypeID
        If Not drRow.IsfldProductLocationIDNull Then _LocationID = CInt(drRow.fldProductLocationID)
        If Not drRow.IsfldProductGradeNull Then _Grade = drRow.fldProductGrade
        _Description = drRow.fldProductDescription
    End Sub

    Public Overrides Function ToString() As String
        ' "C2" uses the current culture's currency format, so code "A1", description "Bolt" and
        ' price 4.5 give "A1 - Bolt @ $4.50" under US settings.
        Return ProductCode & " - " & Description & " @ " & Price.ToString("C2")
    End Function
End Class
