' Defines a grid column whose cells show configurable labels for True, False and DBNull values.
' The constructor sets defaults that match the DefaultValue attributes, installs
' DataGridViewBooleanCell as the template and makes the column read-only.
Imports System.Windows.Forms
Imports System.ComponentModel

Public Class DataGridViewBooleanColumn
    Inherits DataGridViewColumn

    Public Sub New()
        Me.TrueValue = "Yes"
        Me.FalseValue = "No"
        Me.IndeterminateValue = "N/A"

        ' The cells read the three label properties back through OwningColumn each time they
        ' paint, so a changed label appears on the next paint.
        Me.CellTemplate = New DataGridViewBooleanCell()
        Me.ReadOnly = True
    End Sub

    Private _TrueValue As String

    Private _FalseValue As String

    Private _IndeterminateValue As String

    <Browsable(True), Category("Data"), DefaultValue("Yes")> _
    Public Property TrueValue() As String
        Get
            Return _TrueValue
        End Get
        Set(ByVal Value As String)
            _TrueValue = Value
        End Set
    End Property

    <Browsable(True), Category("Data"), DefaultValue("No")> _
    Public Property FalseValue() As String
        Get
            Return _FalseValue
        End Get
        Set(ByVal Value As String)
            _FalseValue = Value
        End Set
    End Property

    <Browsable(True), Category("Data"), DefaultValue("N/A")> _
    Public Property IndeterminateValue() As String
        Get
            Return _IndeterminateValue
        End Get
        Set(ByVal Value As String)
            _IndeterminateValue = Value
        End Set
    End Property

End Class
