' A Panel serving as one page of a MultiPaneControl, kept out of the toolbox and the designer's
' component listing. Its attributes adjust the designer: Text is overridden only to make it
' visible in the property grid and serialized, while Dock and Location are hidden from the grid,
' from IntelliSense and from generated code.
Imports System.ComponentModel

Namespace MultiPageContainer.MultiPage
<Designer(GetType(MultiPanePageDesigner))>
<ToolboxItem(False), DesignTimeVisible(False)> _
Public Class MultiPanePage : Inherits Panel

    ''' <summary>
    ''' Exposes the Text of a MultiPane Page.
    ''' </summary>
    <Browsable(True), EditorBrowsable(EditorBrowsableState.Always)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Overrides Property Text As String
        Get
            Return MyBase.Text
        End Get
        Set(value As String)
            MyBase.Text = value
        End Set
    End Property

    <Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overrides Property Dock As DockStyle
        Get
            Return MyBase.Dock
        End Get
        Set(value As DockStyle)
            MyBase.Dock = value
        End Set
    End Property

    <Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Location As Point
        Get
            Return MyBase.Location
        End Get
        Set(value As Point)
            MyBase.Location = value
        End Set
    End Property

End Class
End Namespace
