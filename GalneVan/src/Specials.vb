''' <summary>
''' Wraps database rows for specials and price breaks in read-only objects whose values are copied
''' once at construction. A price break holds optional filters, and MatchProduct accepts a product
''' only when every filter that is set equals that product's value. A break with no filter set is
''' marked invalid and matches nothing. Each break quantity precomputes its total at construction,
''' and the Quantities list starts empty because the constructor does not fill it.
''' </summary>
Public Class Special

    Public ReadOnly Property ID As Integer
    Public ReadOnly Property ProductCode As String
    Public ReadOnly Property PriceIncTax As Decimal

    Public Sub New(pposPosOnSpecial As DbPcsPosOnSpecial)
        _ID = pposPosOnSpecial.ID
        _ProductCode = pposPosOnSpecial.ProductCode
        _PriceIncTax = pposPosOnSpecial.PriceIncTax
    End Sub
End Class

Public Class PosPriceBreak

    Public ReadOnly Property Name As String
    Public ReadOnly Property FilterCategoryID As Integer?
    Public ReadOnly Property FilterTypeID As Integer?
    Public ReadOnly Property FilterLocationID As Integer?
    Public ReadOnly Property FilterGrade As String
    Public ReadOnly Property FilterPackage As String
    Public ReadOnly Property FilterShelfSize As Integer?
    Public ReadOnly Property Quantities As New List(Of PosPriceBreakQuantity)
    Public ReadOnly Property Valid As Boolean

    Public Sub New(ppbRow As DbPcsPosPriceBreak)

        Me._Name = ppbRow.Name
        Me._FilterCategoryID = ppbRow.CategoryID
        Me._FilterTypeID = ppbRow.TypeID
        Me._FilterLocationID = ppbRow.LocationID
        Me._FilterGrade = ppbRow.Grade
        Me._FilterPackage = ppbRow.Package
        Me._FilterShelfSize = ppbRow.ShelfSize

        ' Empty strings count as unset here, matching the checks in MatchProduct, so a row with
        ' only blank grade and package is invalid.
        Me._Valid = FilterCategoryID.HasValue OrElse FilterTypeID.HasValue OrElse FilterLocationID.HasValue OrElse Not String.IsNullOrEmpty(FilterGrade) OrElse Not String.IsNullOrEmpty(FilterPackage) OrElse FilterShelfSize.HasValue

    End Sub

    Public Function MatchProduct(pProduct As Product) As Boolean

        ' Without this guard a break with no filters would pass every check below and match all
        ' products.
        If Not Valid Then Return False
        ' Equals compares boxed values, so a filter of 5 passes only when the product's value is
        ' also 5. String filters compare ordinally and are case-sensitive.
        If FilterCategoryID.HasValue AndAlso Not Equals(FilterCategoryID, pProduct.CategoryID) Then Return False
        If FilterTypeID.HasValue AndAlso Not Equals(FilterTypeID, pProduct.TypeID) Then Return False
        If FilterLocationID.HasValue AndAlso Not Equals(FilterLocationID, pProduct.LocationID) Then Return False
        If Not String.IsNullOrEmpty(FilterGrade) AndAlso Not Equals(FilterGrade, pProduct.Grade) Then Return False
        If Not String.IsNullOrEmpty(FilterPackage) AndAlso Not Equals(FilterPackage, pProduct.Package) Then Return False
        If FilterShelfSize.HasValue AndAlso Not Equals(FilterShelfSize, pProduct.ShelfSize) Then Return False

        Return True
    End Function
End Class

Public Class PosPriceBreakQuantity
    Public ReadOnly Property Quantity As Decimal
    Public ReadOnly Property PriceEachIncGst As Decimal
    Public ReadOnly Property TotalPriceIncTax As Decimal

    Public Sub New(ppbqPriceBreakQuantity As DbPcsPosPriceBreakQuantity)
        _Quantity = ppbqPriceBreakQuantity.BreakQuantity
        _PriceEachIncGst = ppbqPriceBreakQuantity.PriceEachIncGst
        ' For example, 3 units at 4.995 gives 14.985 before it is rounded to whole cents.
        _TotalPriceIncTax = modHelpers.RoundMoneyToWholeCents(ppbqPriceBreakQuantity.BreakQuantity * ppbqPriceBreakQuantity.PriceEachIncGst)
    End Sub
End Class
