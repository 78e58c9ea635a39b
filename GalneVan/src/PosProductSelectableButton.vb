''' <summary>
''' A product button of KitItemSelector that stays selected once clicked, until Selected is set
''' False; CheckedChanged is raised on every change of Selected.
''' </summary>
Public Class PosProductSelectableButton
    Inherits PosProductButton

    Public Event CheckedChanged(sender As Object, e As EventArgs)

    Private m_blnSelected As Boolean

    ''' <summary>
    ''' The product's category, shown under the description when set.
    ''' </summary>
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Property Category As DbPcsProductCategory

    <System.ComponentModel.DefaultValue(False)>
    Public Property Selected As Boolean
        Get
            Return m_blnSelected
        End Get
        Set(value As Boolean)
            If m_blnSelected <> value Then
                m_blnSelected = value
                UseVisualStyleBackColor = Not value
                BackColor = If(value, SystemColors.Highlight, SystemColors.Control)
                ForeColor = If(value, SystemColors.HighlightText, SystemColors.ControlText)
                RaiseEvent CheckedChanged(Me, EventArgs.Empty)
            End If
        End Set
    End Property

    Protected Overrides Sub OnClick(e As EventArgs)
        Selected = True
        MyBase.OnClick(e)
    End Sub
End Class
