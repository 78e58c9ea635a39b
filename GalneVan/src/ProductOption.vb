''' <summary>
''' Holds one product option copied from a DbPcsPosProductOption record, together with the list of
''' its selectable items. The constructor copies the scalar values but leaves Items empty, so the
''' caller fills the list afterwards, and GetItemByProductCode searches it.
''' </summary>
Public Class ProductOption

#Region "Properties"


    Private _ID As Guid
    Public ReadOnly Property ID As Guid
        Get
            Return _ID
        End Get
    End Property

    Private _ProductCode As String
    Public ReadOnly Property ProductCode As String
        Get
            Return _ProductCode
        End Get
    End Property

    Private _Order As Integer
    Public ReadOnly Property Order As Integer
        Get
            Return _Order
        End Get
    End Property

    Private _Title As String
    Public ReadOnly Property Title As String
        Get
            Return _Title
        End Get
    End Property

    Private _DefaultProductCode As String
    Public ReadOnly Property DefaultProductCode As String
        Get
            Return _DefaultProductCode
        End Get
    End Property

    ''' <summary>
    ''' The property returns this same list instance, so items added through it change the option
    ''' itself.
    ''' </summary>
    Private _Items As New List(Of ProductOptionItem)
    Public ReadOnly Property Items As List(Of ProductOptionItem)
        Get
            Return _Items
        End Get
    End Property



#End Region

#Region "Object Life"

    Public Sub New(ppoPosProductOption As DbPcsPosProductOption)
        _ID = ppoPosProductOption.PosProductOptionID
        _ProductCode = ppoPosProductOption.ProductCode
        _Order = ppoPosProductOption.PosProductOptionOrder
        _Title = ppoPosProductOption.PosProductOptionTitle
        _DefaultProductCode = ppoPosProductOption.DefaultProductCode
    End Sub

    ''' <summary>
    ''' Scans Items in order and returns the first item whose ProductCode equals the argument under
    ''' Object.Equals, which compares strings case-sensitively and ordinally. Returns Nothing when
    ''' nothing matches or the list is empty.
    ''' </summary>
    Public Function GetItemByProductCode(strProductCode As String) As ProductOptionItem

        For Each oItem In Items
            If Object.Equals(strProductCode, oItem.ProductCode) Then
                Return oItem
            End If
        Next

        Return Nothing

    End Function

#End Region

End Class
