''' <summary>
''' Generic abstract class for what a scale looks like in POS.
''' This allows the different scale implementations to be easily
''' interchanged without affecting the rest of the code.
''' </summary>
''' <remarks></remarks>
Public MustInherit Class clsScale

    Public MustOverride Property DeviceEnabled() As Boolean

    Public MustOverride Sub StartScale()
    Public MustOverride Sub StopScale()

    ''' <summary>
    ''' Raised when the scale returns the unit weight in KG.
    ''' </summary>
    ''' <remarks></remarks>
    Public Event WeightObtained(ByVal decWeight As Decimal)

    ''' <summary>
    ''' This method is called by derived classes when a new weight is obtained.
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub OnWeightObtained(ByVal decWeight As Decimal)
        ' Handlers run on the raising thread. The OPOS, ICL and serial scales call this from
        ' background threads, so UI handlers must marshal to the form thread.
        RaiseEvent WeightObtained(decWeight)
    End Sub

End Class
