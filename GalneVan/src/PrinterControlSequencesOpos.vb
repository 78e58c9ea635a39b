''' <summary>
''' Supplies a second set of printer control sequences for the same properties as the ESC/P class.
''' Bold, Underline, Wide and Normal return fixed arrays that all begin with &amp;H1B &amp;H7C. Init
''' and every logo, barcode, cut, drawer and bitmap property yield empty arrays, so callers that
''' append them add nothing for those features.
''' </summary>
Public Class PrinterControlSequencesOpos
    Inherits PrinterControlSequences

#Region "Methods for override"

    Public Overrides ReadOnly Property Init As Byte()
        Get
            ' Unlike the other getters, which build a new array on each call, this returns the one
            ' _Init instance, so writing into the result changes what later calls return.
            Return _Init
        End Get
    End Property

    Public Overrides ReadOnly Property Bold As Byte()
        Get
            Return {&H1B, &H7C, &H62, &H43}
        End Get
    End Property

    Public Overrides ReadOnly Property Underline As Byte()
        Get
            Return {&H1B, &H7C, &H32, &H75, &H43}
        End Get
    End Property

    Public Overrides ReadOnly Property Wide As Byte()
        Get
            Return {&H1B, &H7C, &H32, &H43}
        End Get
    End Property

    Public Overrides ReadOnly Property Normal As Byte()
        Get
            Return {&H1B, &H7C, &H4E}
        End Get
    End Property

    Public Overrides ReadOnly Property Logo As Byte()
        Get
            ' Both Logo overloads return empty arrays; the index argument is ignored.
            Return {}
        End Get
    End Property

    Public Overrides ReadOnly Property Logo(bytIndex As Byte) As Byte()
        Get
            Return {}
        End Get
    End Property

    Public Overrides ReadOnly Property Barcode(strBarcode As String, bytHeightDots As Byte, intPrinterWidthPixels As Integer) As Byte()
        Get
            Return {}
        End Get
    End Property

    Public Overrides ReadOnly Property Cut(bytCutFeedDots As Byte) As Byte()
        Get
            Return {}
        End Get
    End Property


    Public Overrides ReadOnly Property KickDrawer(bytPinIndex As Byte, bytOnTime As Byte, bytOffTime As Byte) As Byte()
        Get
            Return {}
        End Get
    End Property

    Public Overrides ReadOnly Property Bitmap(bBitmap As Drawing.Bitmap, intPrinterWidthPixels As Integer) As Byte()
        Get
            Return {}
        End Get
    End Property

#End Region

#Region "Members"

    ''' <summary>
    ''' Starts empty and is never assigned elsewhere in this class, so Init always yields zero
    ''' bytes.
    ''' </summary>
    Dim _Init As Byte() = {}

#End Region

End Class
