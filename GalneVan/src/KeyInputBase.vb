' Defines the events and designer-visible switches for an on-screen key pad control. Code in the
' same assembly calls the Friend On methods to raise Input with the key text, or InputEnter,
' InputBackspace or InputClear for the command keys. These methods exist because RaiseEvent works
' only inside the declaring class. The Enter, Clear, Backspace and highlight properties hold no
' state here: each getter returns False and each setter discards the value.
<System.ComponentModel.DefaultEvent("Input")> _
Partial Public Class KeyInputBase
    Inherits System.Windows.Forms.UserControl

#Region " Properties "

#Region " Buttons "

    ''' <summary>
    ''' Like the three properties after it, this is Overridable, so only an override can store the
    ''' value or act on it.
    ''' </summary>
    <System.ComponentModel.DefaultValue(True)> _
    <System.ComponentModel.Description("Enables or disables the Enter button.")> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    Public Overridable Property EnableEnter As Boolean
        Get
            Return False
        End Get
        Set(value As Boolean)
            'Stub
        End Set
    End Property
    <System.ComponentModel.DefaultValue(True)> _
    <System.ComponentModel.Description("Enables or disables the Clear button.")> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    Public Overridable Property EnableClear As Boolean
        Get
            Return False
        End Get
        Set(value As Boolean)
            'Stub
        End Set
    End Property
    <System.ComponentModel.DefaultValue(True)> _
    <System.ComponentModel.Description("Enables or disables the Backspace button.")> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    Public Overridable Property EnableBackspace As Boolean
        Get
            Return False
        End Get
        Set(value As Boolean)
            'Stub
        End Set
    End Property

    <System.ComponentModel.DefaultValue(False)> _
    <System.ComponentModel.Description("When True, the Enter button will be highlighted green.")> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    Public Overridable Property HighlightEnter As Boolean
        Get
            Return False
        End Get
        Set(value As Boolean)
            'Stub
        End Set
    End Property

#End Region

#End Region

#Region " Events "

    ''' <summary>
    ''' The string carries the text of the key pressed, passed unchanged from OnInput.
    ''' </summary>
    Public Event Input(ByVal strKeyChar As String)
    Public Event InputEnter()
    Public Event InputBackspace()
    Public Event InputClear()

    ''' <summary>
    ''' Friend so that only code in this assembly can raise the event; a handler that throws makes
    ''' this call throw too.
    ''' </summary>
    Friend Sub OnInput(ByVal strKeyChar As String)
        RaiseEvent Input(strKeyChar)
    End Sub

    Friend Sub OnInputEnter()
        RaiseEvent InputEnter()
    End Sub

    Friend Sub OnInputBackspace()
        RaiseEvent InputBackspace()
    End Sub

    Friend Sub OnInputClear()
        RaiseEvent InputClear()
    End Sub

#End Region
End Class
