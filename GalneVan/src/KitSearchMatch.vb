''' <summary>
''' Represents one found kit: the kit record, its price and description copied from that record, and
''' the sale barcode picked for each kit item. KitCount starts at 1. GetMatches raises it each time
''' IsEqual reports the same kit found again with identical items, so one instance can stand for
''' several occurrences of the kit.
''' </summary>
Public Class KitSearchMatch

    Private m_intKitCount As Integer = 1

    Public ReadOnly Property PosKitID As Guid

    Public ReadOnly Property ProductCode As String

    Public ReadOnly Property Price As Decimal

    Public ReadOnly Property Description As String

    Public ReadOnly Property Kit As DbPcsPosKit

    Public ReadOnly Property KitItems As List(Of KitSearchMatchItem)

    Public ReadOnly Property KitCount As Integer
        Get
            Return m_intKitCount
        End Get
    End Property

    Public Sub New(pkPosKit As DbPcsPosKit, lstKitItems As List(Of KitSearchMatchItem))
        '
        PosKitID = pkPosKit.PosKitID
        ProductCode = pkPosKit.ProductCode
        Price = pkPosKit.PosKitCost
        Description = pkPosKit.PosKitDescription
        Kit = pkPosKit
        '
        KitItems = lstKitItems
        '
    End Sub

    ''' <summary>
    ''' Called once for each repeated find, so KitCount ends as 1 plus the number of equal later
    ''' matches.
    ''' </summary>
    Public Sub IncrementCount()
        '
        m_intKitCount += 1
        '
    End Sub

    Public Overrides Function ToString() As String
        Return Description
    End Function

    ''' <summary>
    ''' Builds a dictionary of this match's items keyed by PosKitItemID, then crosses off each item
    ''' of the other match that has the same id, barcode and quantity. The result is True only if
    ''' none are left. A same-id item with another barcode or quantity returns False at once. Items
    ''' of the other match whose id is absent here are skipped. Example: here A(X,2) and B(Y,1),
    ''' other A(X,2) and B(Z,1) gives False.
    ''' </summary>
    Public Function IsEqual(ksmMatch As KitSearchMatch) As Boolean
        '
        'If both matches have a different id, they cannot be equal
        If Me.PosKitID <> ksmMatch.PosKitID Then Return False
        '
        'If the pos kit ids are identical and the items are identical, they are equal
        'Check if the item lists are identical
        'Condition: give the same amount of identical barcodes
        '
        Dim dicKitItems As New Dictionary(Of Guid, Tuple(Of String, Integer))
        For Each ksmiKitItem In Me.KitItems
            ' Me.KitItems must not repeat a PosKitItemID, because Dictionary.Add throws on a
            ' duplicate key.
            dicKitItems.Add(ksmiKitItem.PosKitItemID, New Tuple(Of String, Integer)(ksmiKitItem.Barcode, ksmiKitItem.Quantity))
        Next
        For Each ksmiKitItem In ksmMatch.KitItems
            If dicKitItems.ContainsKey(ksmiKitItem.PosKitItemID) Then
                If dicKitItems(ksmiKitItem.PosKitItemID).Item1 = ksmiKitItem.Barcode AndAlso dicKitItems(ksmiKitItem.PosKitItemID).Item2 = ksmiKitItem.Quantity Then
                    dicKitItems.Remove(ksmiKitItem.PosKitItemID)
                Else
                    Return False
                End If
            End If
        Next
        If dicKitItems.Count = 0 Then
            Return True
        Else
            Return False
        End If
        '
    End Function

End Class
