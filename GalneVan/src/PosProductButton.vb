''' <summary>
''' A product menu button: shows the product's description and price; ProductMenu handles its
''' Click.
''' </summary>
Public Class PosProductButton
    Inherits Button

    Private m_pProduct As DbPcsProduct

    Public Sub New()
        UseVisualStyleBackColor = True
        TextAlign = ContentAlignment.MiddleCenter
    End Sub

    ''' <summary>
    ''' Hidden from the designer and never serialized into form code, so the product is assigned
    ''' only at run time.
    ''' </summary>
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Property Product As DbPcsProduct
        Get
            Return m_pProduct
        End Get
        Set(value As DbPcsProduct)
            m_pProduct = value
            If value Is Nothing Then
                Text = String.Empty
            Else
                ' For example, "Fern" priced 12.5 reads "Fern" with 12.50 below it in the current
                ' culture's currency format; with no price, only the description shows.
                Text = value.fldProductDescription & If(value.fldProductPrice.HasValue, vbCrLf & value.fldProductPrice.Value.ToString("C2"), String.Empty)
            End If
        End Set
    End Property
End Class
