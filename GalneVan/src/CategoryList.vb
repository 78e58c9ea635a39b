''' <summary>
''' Shows one PosCategoryButton per item of CategoryTable, stacked top to bottom, and reports the
''' selected category through two events. Setting CategoryTable or DisplayField rebuilds the buttons
''' through LoadControls. LoadControls clears and disposes the old child controls, adds a new button
''' for each category, checks the first one and raises CategoryClicked for it. When a button becomes
''' checked, its handler stores that button's category and raises both events. The SelectedCategory
''' setter checks only the button whose category ID matches. ResizeControls lays the buttons out
''' again on load, on resize and when ControlHeight or ControlGap changes.
''' </summary>
<System.ComponentModel.DefaultEvent("CategoryChanged")> _
Public Class CategoryList
    Inherits System.Windows.Forms.UserControl

    Public Class CategoryClickedEventArgs
        Inherits System.EventArgs

        ''' <summary>
        ''' The category that the checked button stands for; it is read-only, so one handler cannot
        ''' replace it for the next.
        ''' </summary>
        Public ReadOnly Row As DbPcsProductCategory

        Public Sub New(pcRow As DbPcsProductCategory)
            Row = pcRow
        End Sub
    End Class

    Public Class CategoryChangedEventArgs
        Inherits System.EventArgs

        Public ReadOnly Category As DbPcsProductCategory

        Public Sub New(pcCategory As DbPcsProductCategory)
            Category = pcCategory
        End Sub
    End Class

    Public Event CategoryClicked(sender As Object, e As CategoryClickedEventArgs)
    Public Event CategoryChanged(sender As Object, e As CategoryChangedEventArgs)

    ''' <summary>
    ''' Source list whose order sets the button order from top to bottom; when it is Nothing, no
    ''' buttons are created.
    ''' </summary>
    Dim m_lstProductCategories As List(Of DbPcsProductCategory)
    ''' <summary>
    ''' Current selection; each rebuild resets it to Nothing and then sets it to the first category
    ''' if the list has any.
    ''' </summary>
    Dim m_pcSelectedProductCategory As DbPcsProductCategory
    Dim m_strDisplayField As String = "Title"
    Dim m_intControlHeight As Integer = 100
    ''' <summary>
    ''' Vertical space in pixels between adjacent buttons; it is used in both AddControl and
    ''' ResizeControls.
    ''' </summary>
    Dim m_intControlGap As Integer = 6

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    <System.ComponentModel.DefaultValue(GetType(List(Of DbPcsProductCategory)), Nothing)>
    Public Property CategoryTable As List(Of DbPcsProductCategory)
        Get
            Return m_lstProductCategories
        End Get
        Set(value As List(Of DbPcsProductCategory))
            ' The test compares references, so assigning the same list instance again, even after
            ' its contents changed, does not rebuild; assign a different list to refresh.
            If value IsNot m_lstProductCategories Then
                m_lstProductCategories = value
                LoadControls()
            End If
        End Set
    End Property

    <System.ComponentModel.DefaultValue("Title")>
    Public Property DisplayField As String
        Get
            Return m_strDisplayField
        End Get
        Set(value As String)
            ' Object.Equals handles Nothing on either side, and the control rebuilds only on a
            ' real change, because a rebuild resets the selection and raises CategoryClicked.
            If (Not Object.Equals(m_strDisplayField, value)) Then
                m_strDisplayField = value
                LoadControls()
            End If
        End Set
    End Property

    <System.ComponentModel.DefaultValue(100)>
    Public Property ControlHeight As Integer
        Get
            Return m_intControlHeight
        End Get
        Set(value As Integer)
            ' There is no equality check here, so every assignment lays out the existing buttons
            ' again without recreating them.
            m_intControlHeight = value
            ResizeControls()
        End Set
    End Property

    <System.ComponentModel.DefaultValue(6)>
    Public Property ControlGap As Integer
        Get
            Return m_intControlGap
        End Get
        Set(value As Integer)
            m_intControlGap = value
            ResizeControls()
        End Set
    End Property

    <System.ComponentModel.DefaultValue(GetType(DbPcsProductCategory), Nothing)>
    Public Property SelectedCategory As DbPcsProductCategory
        Get
            Return m_pcSelectedProductCategory
        End Get
        Set(value As DbPcsProductCategory)
            ' The value is stored even when no button matches it, and in that case every button
            ' ends up unchecked; Nothing also unchecks all buttons.
            m_pcSelectedProductCategory = value
            SetSelectedButton(m_pcSelectedProductCategory)
        End Set
    End Property

    Private Sub CategoryList_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ResizeControls()
    End Sub

    Protected Overrides Sub OnResize(e As EventArgs)
        MyBase.OnResize(e)
        ResizeControls()
    End Sub

    Private Sub PosCategoryButton_CheckedChanged(sender As Object, e As PosCategoryButton.CheckedChangedEventArgs)
        Dim posButton As PosCategoryButton = CType(sender, PosCategoryButton)
        ' Tag holds the category that AddControl assigned to this button.
        Dim pcProductCategory As DbPcsProductCategory = CType(posButton.Tag, DbPcsProductCategory)

        ' Only the button that becomes checked reports; buttons being unchecked and buttons
        ' without a category are ignored.
        If posButton.Checked AndAlso pcProductCategory IsNot Nothing Then
            m_pcSelectedProductCategory = pcProductCategory
            RaiseEvent CategoryClicked(Me, New CategoryClickedEventArgs(pcProductCategory))
            RaiseEvent CategoryChanged(Me, New CategoryChangedEventArgs(pcProductCategory))
        End If
    End Sub

    Private Sub SetSelectedButton(pcProductCategory As DbPcsProductCategory)
        Dim categoryButton As PosCategoryButton

        For Each Control As System.Windows.Forms.Control In Me.Controls
            If TypeOf Control Is PosCategoryButton Then
                categoryButton = CType(Control, PosCategoryButton)
                ' Buttons are matched by fldProductCategoryID rather than by reference, so a
                ' different instance with the same ID still selects the button.
                If pcProductCategory IsNot Nothing AndAlso categoryButton.CategoryRow.fldProductCategoryID = pcProductCategory.fldProductCategoryID Then
                    categoryButton.Checked = True
                Else
                    categoryButton.Checked = False
                End If
            End If
        Next
    End Sub

    Private Sub ResizeControls()
        Dim intTopCoord As Integer = 0

        For Each Control As System.Windows.Forms.Control In Me.Controls
            If TypeOf Control Is PosCategoryButton Then
                Dim posButton As PosCategoryButton = CType(Control, PosCategoryButton)

                ' The width follows ClientSize, so on every resize each button fills the control's
                ' width.
                posButton.Size = New Size(Me.ClientSize.Width, m_intControlHeight)
                ' Only PosCategoryButton children advance the row index, so other child controls
                ' do not shift the stack; with height 100 and gap 6, the third button (index 2) is
                ' placed at y = 2*100 + 2*6 = 212.
                posButton.Location = New Point(0, intTopCoord * m_intControlHeight + intTopCoord * m_intControlGap)
                intTopCoord += 1
            End If
        Next
    End Sub

    Private Sub LoadControls()
        ClearControls()
        ' The selection is cleared first, so a Nothing or empty list leaves SelectedCategory as
        ' Nothing.
        m_pcSelectedProductCategory = Nothing

        If m_lstProductCategories IsNot Nothing Then
            Dim blnFirstButtonLoaded As Boolean = False

            For Each pcProductCategory As DbPcsProductCategory In m_lstProductCategories
                If Not blnFirstButtonLoaded Then
                    blnFirstButtonLoaded = True
                    m_pcSelectedProductCategory = pcProductCategory
                    AddControl(pcProductCategory, True)
                    ' The automatic first selection raises only CategoryClicked, not
                    ' CategoryChanged, and it fires before the remaining buttons are added.
                    RaiseEvent CategoryClicked(Me, New CategoryClickedEventArgs(pcProductCategory))
                Else
                    AddControl(pcProductCategory, False)
                End If
            Next
        End If
    End Sub

    Private Sub AddControl(pcProductCategory As DbPcsProductCategory, blnSelected As Boolean)
        Dim posButton As New PosCategoryButton

        posButton.Size = New Size(Me.ClientSize.Width, m_intControlHeight)
        ' ClearControls has emptied the collection, so Controls.Count equals this button's index
        ' and gives the same position as the formula in ResizeControls.
        posButton.Location = New Point(0, Me.Controls.Count * m_intControlHeight + Me.Controls.Count * m_intControlGap)
        posButton.TabStop = True
        posButton.CategoryRow = pcProductCategory
        posButton.Enabled = True
        posButton.Tag = pcProductCategory
        ' Checked is set before the handler is attached, so the initial state does not pass
        ' through PosCategoryButton_CheckedChanged.
        posButton.Checked = blnSelected
        AddHandler posButton.CheckedChanged, AddressOf PosCategoryButton_CheckedChanged

        Me.Controls.Add(posButton)
    End Sub

    Private Sub ClearControls()
        For Each Control As System.Windows.Forms.Control In Me.Controls
            If TypeOf Control Is PosCategoryButton Then
                ' Handlers are detached before disposal so that buttons being removed cannot call
                ' back into this control.
                RemoveHandler CType(Control, PosCategoryButton).CheckedChanged, AddressOf PosCategoryButton_CheckedChanged
            End If
        Next

        ' The children are copied to an array, then the collection is cleared and only then
        ' disposed, so disposal does not change the collection while it is being enumerated; with
        ' no children the upper bound is -1 and the array is empty.
        Dim arrRemovedControls(Me.Controls.Count - 1) As System.Windows.Forms.Control
        Me.Controls.CopyTo(arrRemovedControls, 0)
        Me.Controls.Clear()

        For Each removedControl As System.Windows.Forms.Control In arrRemovedControls
            removedControl.Dispose()
        Next
    End Sub

End Class
