''' <summary>
''' Turns the rows of a sale-lines table into a tree of display entries, where a row's children are
''' the rows whose ParentIndex equals its Index. GetDisplayList makes a root for each row with a
''' null ParentIndex and passes it to GetDisplayListInner, which gathers children recursively. Both
''' add each placed Index to one shared list, so no row is placed twice and a parent loop cannot
''' recurse forever. GetItemHeight and ContainsIndex then walk the finished tree.
''' </summary>
Public Class SaleDisplayItem

    Public Property Quantity As Integer
    Public Property ProductName As String
    Public Property Price As Decimal
    Public Property DisplayPrice As Boolean
    Public Property ItemIndex As Integer
    Public Property ParentItemIndex As Integer
    Public Property Children As List(Of SaleDisplayItem)
#Region "Keep Custom Price/Weight on Quantity Update"
    ''' <summary>
    ''' Copied from the row by the row constructor; WeightCalculated is left False there.
    ''' </summary>
    Public Property ManualWeight As Boolean
    Public Property ManualPrice As Boolean
    Public Property WeightCalculated As Boolean
#End Region

    Public Sub New()
    End Sub
    Public Sub New(drRow As dsSaleEntry.dtSaleLinesRow)
        Quantity = drRow.Quantity
        ProductName = drRow.Description
        Price = drRow.PriceTotal
        ' A zero total turns DisplayPrice off.
        DisplayPrice = drRow.PriceTotal <> 0D
        ItemIndex = drRow.Index
        ' -1 marks a top-level row with no parent.
        If Not drRow.IsParentIndexNull Then ParentItemIndex = drRow.ParentIndex Else ParentItemIndex = -1
        ManualWeight = drRow.ManualWeight
        ManualPrice = drRow.ManualPrice
    End Sub

    ''' <summary>
    ''' One row plus the full height of every descendant: row height 20 with two children, one of
    ''' which has its own child, gives 80.
    ''' </summary>
    Public Function GetItemHeight(intRowHeight As Integer) As Integer
        Dim intHeight As Integer = intRowHeight
        If Children IsNot Nothing Then
            For Each subItem In Children
                intHeight += subItem.GetItemHeight(intRowHeight)
            Next
        End If
        Return intHeight
    End Function
    ''' <summary>
    ''' Depth-first search of this item and its descendants that stops at the first match; it
    ''' expects Children to be a list, as GetDisplayList sets on every item it builds.
    ''' </summary>
    Public Function ContainsIndex(intIndex As Integer) As Boolean
        If ItemIndex = intIndex Then Return True
        For Each sdiChild In Children
            If sdiChild.ContainsIndex(intIndex) Then Return True
        Next
        Return False
    End Function

    Private Shared Function GetDisplayList(dtSaleLinesTable As dsSaleEntry.dtSaleLinesDataTable) As List(Of SaleDisplayItem)
        Dim lstDisplayList As New List(Of SaleDisplayItem)

        Dim sdiNew As SaleDisplayItem
        Dim lstProcessedIndexes As New List(Of Integer)
        If dtSaleLinesTable IsNot Nothing Then
            For Each drRow As dsSaleEntry.dtSaleLinesRow In dtSaleLinesTable.Rows
                ' A second row sharing an already placed Index is skipped, and a row whose
                ' ParentIndex matches no row in the table is neither a root nor any row's child,
                ' so it never appears.
                If drRow.IsParentIndexNull AndAlso Not lstProcessedIndexes.Contains(drRow.Index) Then
                    sdiNew = New SaleDisplayItem(drRow)
                    lstProcessedIndexes.Add(sdiNew.ItemIndex)
                    sdiNew.Children = GetDisplayListInner(dtSaleLinesTable, drRow, lstProcessedIndexes)
                    lstDisplayList.Add(sdiNew)
                End If
            Next
        End If

        Return lstDisplayList
    End Function
    Private Shared Function GetDisplayListInner(
     dtSaleLinesTable As dsSaleEntry.dtSaleLinesDataTable, drParent As dsSaleEntry.dtSaleLinesRow, lstProcessedIndexes As List(Of Integer)) As List(Of SaleDisplayItem)
        Dim lstDisplayList As New List(Of SaleDisplayItem)

        Dim sdiNew As SaleDisplayItem
        For Each drRow As dsSaleEntry.dtSaleLinesRow In dtSaleLinesTable.Rows
            ' Scans the whole table for each parent, so building takes rows times rows checks, and
            ' children keep table order.
            If Not drRow.IsParentIndexNull AndAlso drRow.ParentIndex = drParent.Index AndAlso Not lstProcessedIndexes.Contains(drRow.Index) Then
                sdiNew = New SaleDisplayItem(drRow)
                lstProcessedIndexes.Add(sdiNew.ItemIndex)
                sdiNew.Children = GetDisplayListInner(dtSaleLinesTable, drRow, lstProcessedIndexes)
                lstDisplayList.Add(sdiNew)
            End If
        Next

        Return lstDisplayList
    End Function

End Class
