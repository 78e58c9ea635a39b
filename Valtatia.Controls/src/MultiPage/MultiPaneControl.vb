Imports System.ComponentModel
Imports System.Drawing.Design

Namespace MultiPageContainer.MultiPage
''' <summary>
''' Container of MultiPanePage controls that shows only its SelectedPage, each page filling it.
''' The first page added is selected; removing the selected page selects the first one left.
''' </summary>
<ToolboxItem(GetType(MultiPaneControlToolboxItem))> _
<DefaultProperty("SelectedPage"), DefaultEvent("SelectedPageChanged")> _
Public Class MultiPaneControl : Inherits Control

    ''' <summary>
    ''' The page currently shown. The setter below accepts any value, and Nothing leaves every page
    ''' hidden.
    ''' </summary>
    Private m_mppSelectedPage As MultiPanePage

    Public Event PageAdded(ByVal sender As Object, ByVal e As MultiPanePageEventArgs)
    Public Event PageRemoved(ByVal sender As Object, ByVal e As MultiPanePageEventArgs)
    Public Event SelectedPageChanged As EventHandler
    ''' <summary>
    ''' Raised when the Text of any of the pages changes.
    ''' </summary>
    Public Event PageTextChanged As EventHandler

    Public Sub New()
        ' The forms lay the container over a background image with BackColor Transparent.
        SetStyle(ControlStyles.SupportsTransparentBackColor, True)
    End Sub

    <Editor(GetType(MultiPaneControlSelectedPageEditor), GetType(UITypeEditor))> _
    Public Property SelectedPage As MultiPanePage
        Get
            Return m_mppSelectedPage
        End Get
        Set(value As MultiPanePage)
            ' Returning early on the same page means SelectedPageChanged is raised only when the
            ' selection really changes.
            If m_mppSelectedPage Is value Then Return
            m_mppSelectedPage = value
            ' Each child can be cast to MultiPanePage because PageCollection admits no other
            ' control type. Exactly the chosen page ends up visible.
            For Each mppPage As MultiPanePage In Controls
                mppPage.Visible = mppPage Is value
            Next
            RaiseEvent SelectedPageChanged(Me, EventArgs.Empty)
        End Set
    End Property

    Protected Overrides Function CreateControlsInstance() As Control.ControlCollection
        ' Replacing the collection makes Controls reject foreign controls, which keeps the
        ' DirectCasts in this class valid.
        Return New PageCollection(Me)
    End Function

    Protected Overrides Sub OnControlAdded(e As ControlEventArgs)
        MyBase.OnControlAdded(e)
        Dim mppPage As MultiPanePage = DirectCast(e.Control, MultiPanePage)
        mppPage.Dock = DockStyle.Fill
        ' Pages start hidden. The line below shows the first one through SelectedPage, so later
        ' additions leave the selection unchanged.
        mppPage.Visible = False
        AddHandler mppPage.TextChanged, AddressOf Page_TextChanged
        RaiseEvent PageAdded(Me, New MultiPanePageEventArgs(mppPage))
        If m_mppSelectedPage Is Nothing Then SelectedPage = mppPage
    End Sub

    Protected Overrides Sub OnControlRemoved(e As ControlEventArgs)
        MyBase.OnControlRemoved(e)
        Dim mppPage As MultiPanePage = DirectCast(e.Control, MultiPanePage)
        ' Detaches the handler added in OnControlAdded, so a removed page no longer raises
        ' PageTextChanged.
        RemoveHandler mppPage.TextChanged, AddressOf Page_TextChanged
        RaiseEvent PageRemoved(Me, New MultiPanePageEventArgs(mppPage))
        If m_mppSelectedPage Is mppPage Then
            ' The field is cleared directly, so no event is raised for an intermediate empty
            ' selection. For example, removing the selected page B from A, B, C selects A, the
            ' first page left.
            m_mppSelectedPage = Nothing
            If Controls.Count > 0 Then
                SelectedPage = DirectCast(Controls(0), MultiPanePage)
            Else
                ' With no pages left, the setter is not called, so the change to Nothing is
                ' announced here.
                RaiseEvent SelectedPageChanged(Me, EventArgs.Empty)
            End If
        End If
    End Sub

    Private Sub Page_TextChanged(sender As Object, e As EventArgs)
        RaiseEvent PageTextChanged(Me, e)
    End Sub

    ''' <summary>
    ''' Accepts only MultiPanePage controls.
    ''' </summary>
    Private Class PageCollection : Inherits Control.ControlCollection

        Public Sub New(owner As MultiPaneControl)
            MyBase.New(owner)
        End Sub

        Public Overrides Sub Add(value As Control)
            ' A Nothing value passes this check and is handed to the base Add unchanged.
            If value IsNot Nothing AndAlso Not TypeOf value Is MultiPanePage Then
                Throw New ArgumentException("A MultiPaneControl holds only MultiPanePage controls.", "value")
            End If
            MyBase.Add(value)
        End Sub
    End Class

End Class
End Namespace
