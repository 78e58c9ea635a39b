' Shows a six-by-five grid of buttons built from product menu rows that are loaded once from the
' database, and lets the user walk a tree of menus. Rows that have children open a submenu, and
' leaf rows with a product code raise ProductSelected. On load the button array is built,
' Initialize loads the rows and rebuilds the ancestor path from CurrentParentMenuID, and then
' PopulateMenu and UpdateEnableState draw the screen. Navigation state is CurrentPage plus two
' parallel stacks, and each navigation handler changes that state and then calls PopulateMenu
' followed by UpdateEnableState. Handlers of ProductSelected use the event args to close the form
' or to flash a green or red result.
Imports System.Data.SqlClient
Imports Valtatia.Logging
''' <summary>
''' Form to display the Product Menu.
''' </summary>
''' <remarks>
''' The Product Menu acts as an alternative to scanning product barcodes,
''' and it can be customised through the PCS backoffice.
''' </remarks>
Public Class frmPopupProductMenu

    ''' <summary>
    ''' Buttons in grid order: index z maps to column z Mod 6 and row z / 6 truncated, so index 13
    ''' is column 1, row 2. It must be filled before any click, because MenuButton_Click finds the
    ''' cell with Array.IndexOf on it.
    ''' </summary>
    Private m_aabButtons As ProductMenuButton()

    'Define events for ProductSelected
    Public Event ProductSelected As EventHandler(Of ProductMenuProductSelectedEventArgs)
    ''' <summary>
    ''' Product code of the most recent leaf picked; cleared by Cancel and read through
    ''' SelectedProduct.
    ''' </summary>
    Private m_strSelectedProduct As String

    ''' <summary>
    ''' The top of this stack is the menu whose children are shown, and an empty stack means the
    ''' root. It is pushed and popped together with m_stParentPages so both always have the same
    ''' depth.
    ''' </summary>
    Private m_stParents As New Stack(Of Guid)
    Private m_stParentPages As New Stack(Of Integer)
    ''' <summary>
    ''' All menu rows, held in memory so every lookup after Initialize is a LINQ query with no
    ''' further database access.
    ''' </summary>
    Private m_lstProductMenuEntries As List(Of DbPcsPosProductMenu)

    ''' <summary>
    ''' Read by Initialize during load to rebuild the ancestor path, so callers must set it before
    ''' the form is shown.
    ''' </summary>
    Public Property CurrentParentMenuID As Guid?
    ''' <summary>
    ''' Page number within the current parent; Initialize does not reset it, so a value set before
    ''' load is used as it is.
    ''' </summary>
    Public Property CurrentPage As Integer

#Region "Loading and initialisation"

    ''' <summary>
    ''' Creates a new instance of the <see cref="frmPopupProductMenu"/> class.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        'Log the construction
        Log.LogDebug("ProductMenu instantiating")
    End Sub

    ''' <summary>
    ''' Handles the form loading.
    ''' </summary>
    ''' <param name="sender">The sender of the event.</param>
    ''' <param name="e">The event args.</param>
    Private Sub frmSaleProductMenu_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Log.LogDebug($"ProductMenu loading, Size={Me.Size}, ClientSize={Me.ClientSize}")
        Using objLoadTrace = New TraceObject

            m_aabButtons = {
                abButton1, abButton2, abButton3, abButton4, abButton5, abButton6, abButton7, abButton8, abButton9, abButton10,
                abButton11, abButton12, abButton13, abButton14, abButton15, abButton16, abButton17, abButton18, abButton19, abButton20,
                abButton21, abButton22, abButton23, abButton24, abButton25, abButton26, abButton27, abButton28, abButton29, abButton30
            }

            ' Order matters: the rows must be loaded and the stacks set before PopulateMenu and
            ' UpdateEnableState query them.
            Initialize()

            g_objDisplayManager.CheckFormBounds(Me)

            PopulateMenu()
            UpdateEnableState()
            ' Fallback for a zero-height client area after the bounds check, forcing a fixed 1024
            ' by 640 size.
            If Me.ClientSize.Height = 0 Then
                Log.LogWarning("ProductMenu size too small, adjusting...")
                Me.ClientSize = New Drawing.Size(1024, 640)
                Log.LogDebug($"ProductMenu size adjusted, Size={Me.Size}, ClientSize={Me.ClientSize}")
            End If
        End Using
    End Sub
#End Region

#Region "DB Functions"


    ''' <summary>
    ''' Loads every row, then walks upward from CurrentParentMenuID through ProductMenuParentGuid,
    ''' inserting at the front so the lists run root first. For C under B under a root-level A, the
    ''' lists become [A, B, C]. The walk ends at a row with no parent or when a parent ID matches no
    ''' row. If CurrentParentMenuID matches no row, the lists stay empty and the root is shown.
    ''' </summary>
    Private Sub Initialize()

        Dim lstParentIDs As New List(Of Guid)
        Dim lstParentPages As New List(Of Integer)

        Using connection As New SqlConnection(g_strConnectionString)
            connection.Open()
            m_lstProductMenuEntries = DbPcsPosProductMenu.LoadAll(connection, Nothing)
            connection.Close()
        End Using

        If Me.CurrentParentMenuID IsNot Nothing Then
            Dim currentParent = (From row In m_lstProductMenuEntries Where Object.Equals(row.ProductMenuGuid, CurrentParentMenuID) Select row).FirstOrDefault()
            While currentParent IsNot Nothing

                lstParentIDs.Insert(0, currentParent.ProductMenuGuid)
                ' Stores the page on which each ancestor sits inside its own parent, which is the
                ' page Back returns to when leaving that level.
                lstParentPages.Insert(0, currentParent.ProductMenuPage)
                If currentParent.ProductMenuParentGuid IsNot Nothing Then
                    currentParent = (From row In m_lstProductMenuEntries Where row.ProductMenuGuid = currentParent.ProductMenuParentGuid.Value Select row).FirstOrDefault()
                Else
                    Exit While
                End If
            End While
        End If

        SetParentStack(lstParentIDs, lstParentPages)


    End Sub

    ''' <summary>
    ''' Pushes in list order so the last element ends on top, so callers must pass root-first lists.
    ''' </summary>
    Private Sub SetParentStack(lstParentIDs As List(Of Guid), lstParentPages As List(Of Integer))
        m_stParents.Clear()
        For Each ID In lstParentIDs
            m_stParents.Push(ID)
        Next
        m_stParentPages.Clear()
        For Each pageNum In lstParentPages
            m_stParentPages.Push(pageNum)
        Next
    End Sub


    ''' <summary>
    ''' For each of the 30 cells, takes the first row under the current parent on CurrentPage at
    ''' that x and y. A custom font is used only when name, size and style are all present;
    ''' otherwise it is 14 pt sans serif. Rows with children pass Red instead of Black as the fourth
    ''' argument of UpdateProperties, and that is the only difference between the branches.
    ''' </summary>
    Private Sub PopulateMenu()
        'To determine what page to show, pays attention to CurrentPage and m_stParents.Peek()
        Dim currentParent As Guid? = Nothing
        If m_stParents.Count > 0 Then
            currentParent = m_stParents.Peek()
        End If

        Dim z As Integer = 0
        For z = 0 To 29
            Dim xPos As Integer = z Mod 6
            Dim yPos As Integer = CInt(Int(z / 6))
            ' Object.Equals is used because VB's = on a Nothing nullable yields Nothing, which
            ' Where treats as false, so root rows (parent Nothing) would never match.
            Dim Subitems = (From row In m_lstProductMenuEntries Where Object.Equals(row.ProductMenuParentGuid, currentParent) And (row.ProductMenuPage = Me.CurrentPage) And (row.ProductMenuXPos = xPos) And (row.ProductMenuYPos = yPos) Select row).ToArray()

            If Subitems.Count > 0 Then
                Dim item As DbPcsPosProductMenu = Subitems(0)
                Dim font As Drawing.Font
                If Not Subitems(0).ProductMenuFont Is Nothing AndAlso Not Subitems(0).ProductMenuFontSize Is Nothing AndAlso Not Subitems(0).ProductMenuFontStyle Is Nothing Then
                    font = New Drawing.Font(Subitems(0).ProductMenuFont, Convert.ToSingle(Subitems(0).ProductMenuFontSize.Value), CType(Subitems(0).ProductMenuFontStyle.Value, Drawing.FontStyle))
                Else
                    font = New Drawing.Font(FontFamily.GenericSansSerif, 14, FontStyle.Regular)
                End If
                Dim fontAlignment As ContentAlignment = If(Subitems(0).ProductMenuFontAlignment IsNot Nothing, CType(Subitems(0).ProductMenuFontAlignment.Value, Drawing.ContentAlignment), ContentAlignment.MiddleCenter)
                ' ORing with &HFF000000 forces full alpha, so a stored 0x00FF00 becomes opaque
                ' green rather than transparent.
                Dim fontColor As Color = If(Subitems(0).ProductMenuFontColor IsNot Nothing, Drawing.Color.FromArgb(Subitems(0).ProductMenuFontColor.Value Or &HFF000000), Drawing.Color.Black)
                Dim fontOutlineColor As Color = If(Subitems(0).ProductMenuFontOutlineColor IsNot Nothing, Drawing.Color.FromArgb(Subitems(0).ProductMenuFontOutlineColor.Value Or &HFF000000), Drawing.Color.White)
                Dim fontOutlineSize As Single = If(Subitems(0).ProductMenuOutlineSize IsNot Nothing, Convert.ToSingle(Subitems(0).ProductMenuOutlineSize.Value), 1.5)
                Dim backgroundColor As Color = If(Subitems(0).ProductMenuBackgroundColor IsNot Nothing, Drawing.Color.FromArgb(Subitems(0).ProductMenuBackgroundColor.Value Or &HFF000000), Drawing.Color.White)
                tlpButtons.SetColumnSpan(m_aabButtons(z), Subitems(0).ProductMenuWidth)
                tlpButtons.SetRowSpan(m_aabButtons(z), Subitems(0).ProductMenuHeight)
                If Subitems(0).ProductMenuImage Is Nothing Then 'update settings, no image
                    If DoesItemHaveChildren(Subitems(0).ProductMenuGuid) Then
                        m_aabButtons(z).UpdateProperties(Nothing, True, Subitems(0).ProductMenuText, Color.Red, font, fontAlignment, fontColor, fontOutlineColor, fontOutlineSize, backgroundColor)
                    Else
                        m_aabButtons(z).UpdateProperties(Nothing, True, Subitems(0).ProductMenuText, Color.Black, font, fontAlignment, fontColor, fontOutlineColor, fontOutlineSize, backgroundColor)
                    End If
                Else 'update settings, with image
                    If DoesItemHaveChildren(Subitems(0).ProductMenuGuid) Then
                        m_aabButtons(z).UpdateProperties(GetImageFromByteArray(Subitems(0).ProductMenuImage), True, Subitems(0).ProductMenuText, Color.Red, font, fontAlignment, fontColor, fontOutlineColor, fontOutlineSize, backgroundColor)
                    Else
                        m_aabButtons(z).UpdateProperties(GetImageFromByteArray(Subitems(0).ProductMenuImage), True, Subitems(0).ProductMenuText, Color.Black, font, fontAlignment, fontColor, fontOutlineColor, fontOutlineSize, backgroundColor)
                    End If
                End If
            Else 'empty
                tlpButtons.SetColumnSpan(m_aabButtons(z), 1)
                tlpButtons.SetRowSpan(m_aabButtons(z), 1)
                ' Empty cell: the second argument is False, the text is blank and the default font
                ' and colours are used.
                m_aabButtons(z).UpdateProperties(Nothing, False, "", Color.Black, New Font(FontFamily.GenericSansSerif, 14, FontStyle.Regular), ContentAlignment.MiddleCenter, Color.Black, Color.White, 1.5D, Color.White)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Paging buttons follow the lowest and highest page used under the current parent. With pages
    ''' 0 to 2 and page 0 showing, only Next and Last appear. Back appears only when a parent is on
    ''' the stack.
    ''' </summary>
    Private Sub UpdateEnableState()
        Dim MaxPage = GetMaxPage()
        Dim MinPage = GetMinPage()
        abNextPage.Visible = Me.CurrentPage < MaxPage
        abLastPage.Visible = Me.CurrentPage < MaxPage
        abPrevPage.Visible = Me.CurrentPage > MinPage
        abFirstPage.Visible = Me.CurrentPage > MinPage
        abBack.Visible = m_stParents.Count > 0
        abBeginning.Visible = True

    End Sub

#End Region

#Region "Menu Display Functions"

    ''' <summary>
    ''' Uses the same cell query as PopulateMenu and takes the first match in the same list order,
    ''' so the row matches the button drawn. Root and child cases are split because = against
    ''' Nothing would never match.
    ''' </summary>
    Private Function GetProductMenuRowByPosition(intPage As Integer, intXPos As Integer, intYPos As Integer) As DbPcsPosProductMenu
        Dim currentParent As Guid
        Dim row As DbPcsPosProductMenu = Nothing
        If m_stParents.Count > 0 Then
            currentParent = m_stParents.Peek()
            row = (From result In m_lstProductMenuEntries Where result.ProductMenuParentGuid = currentParent And result.ProductMenuPage = intPage And result.ProductMenuXPos = intXPos And result.ProductMenuYPos = intYPos Select result).FirstOrDefault()
        Else
            row = (From result In m_lstProductMenuEntries Where result.ProductMenuParentGuid Is Nothing And result.ProductMenuPage = intPage And result.ProductMenuXPos = intXPos And result.ProductMenuYPos = intYPos Select result).FirstOrDefault()
        End If
        Return row
    End Function

    ''' <summary>
    ''' Returns 0 when the current parent has no rows, so an empty submenu hides the paging buttons.
    ''' </summary>
    Private Function GetMaxPage() As Integer
        Dim currentParent As Guid? = Nothing
        If m_stParents.Count > 0 Then
            currentParent = m_stParents.Peek()
        End If
        Dim pages = (From result In m_lstProductMenuEntries Where Object.Equals(result.ProductMenuParentGuid, currentParent) Select result.ProductMenuPage)
        Dim maxPage As Integer
        If pages.Count > 0 Then
            maxPage = pages.Max()
        Else
            maxPage = 0
        End If
        Return maxPage
    End Function

    Private Function GetMinPage() As Integer
        Dim currentParent As Guid? = Nothing
        If m_stParents.Count > 0 Then
            currentParent = m_stParents.Peek()
        End If
        Dim pages = (From result In m_lstProductMenuEntries Where Object.Equals(result.ProductMenuParentGuid, currentParent) Select result.ProductMenuPage)
        Dim minPage As Integer
        If pages.Count > 0 Then
            minPage = pages.Min()
        Else
            minPage = 0
        End If
        Return minPage
    End Function

    ''' <summary>
    ''' Rows whose parent is Nothing compare as Nothing under = and are excluded, so only real
    ''' children count.
    ''' </summary>
    Private Function DoesItemHaveChildren(guidEntry As Guid) As Boolean
        Return (From row In m_lstProductMenuEntries Where row.ProductMenuParentGuid = guidEntry Select row).Count() > 0
    End Function

#End Region

#Region "Form Controls Events"


    Private Sub MenuButton_Click(sender As Object, e As EventArgs) Handles _
        abButton1.Click, abButton2.Click, abButton3.Click, abButton4.Click, abButton5.Click,
        abButton6.Click, abButton7.Click, abButton8.Click, abButton9.Click, abButton10.Click,
        abButton11.Click, abButton12.Click, abButton13.Click, abButton14.Click, abButton15.Click,
        abButton16.Click, abButton17.Click, abButton18.Click, abButton19.Click, abButton20.Click,
        abButton21.Click, abButton22.Click, abButton23.Click, abButton24.Click, abButton25.Click,
        abButton26.Click, abButton27.Click, abButton28.Click, abButton29.Click, abButton30.Click

        ' Maps the clicked button back to its cell: index 13 gives 13 Mod 6 = 1 and Int(13/6) = 2.
        Dim xPos As Integer = System.Array.IndexOf(m_aabButtons, sender) Mod 6
        Dim yPos As Integer = CInt(Int(System.Array.IndexOf(m_aabButtons, sender) / 6))
        Dim row = GetProductMenuRowByPosition(Me.CurrentPage, xPos, yPos)
        If Not row Is Nothing Then
            ' Drilling down pushes both stacks together, keeping them parallel, and opens the
            ' child at its lowest page. Rows with neither children nor a product code do nothing.
            If DoesItemHaveChildren(row.ProductMenuGuid) Then
                'Drill down function
                'Set it to top of stack
                m_stParents.Push(row.ProductMenuGuid)
                m_stParentPages.Push(Me.CurrentPage)
                Me.CurrentParentMenuID = row.ProductMenuGuid
                Me.CurrentPage = GetMinPage()
                PopulateMenu()
                UpdateEnableState()
            ElseIf Not String.IsNullOrEmpty(row.ProductMenuProductCode) Then
                m_strSelectedProduct = row.ProductMenuProductCode
                Dim e1 As New ProductMenuProductSelectedEventArgs(row.ProductMenuProductCode, Me)
                RaiseEvent ProductSelected(Me, e1)
                ' Close ends the dialog with OK. Otherwise a Result of True or False tints both
                ' side panels light green or light red. Disabling and re-enabling the timer
                ' restarts its interval, so repeated picks extend the flash.
                If e1.Close Then
                    DialogResult = DialogResult.OK
                    Me.Close()
                ElseIf e1.Result IsNot Nothing Then
                    timSuccessTimer.Enabled = False
                    pnlLeft.BackColor = If(e1.Result.Value, Color.FromArgb(192, 255, 192), Color.FromArgb(255, 192, 192))
                    pnlRight.BackColor = pnlLeft.BackColor
                    timSuccessTimer.Enabled = True
                End If
            End If
        End If
    End Sub

    Private Sub abNextPage_Click(sender As Object, e As EventArgs) Handles abNextPage.Click
        ' Pages step by one, so gaps in the stored page numbers show as blank pages between the
        ' minimum and maximum.
        If Me.CurrentPage < GetMaxPage() Then
            Me.CurrentPage += 1
            PopulateMenu()
            UpdateEnableState()
        End If
    End Sub

    Private Sub abPrevPage_Click(sender As Object, e As EventArgs) Handles abPrevPage.Click
        If Me.CurrentPage > GetMinPage() Then
            Me.CurrentPage -= 1
            PopulateMenu()
            UpdateEnableState()
        End If
    End Sub

    Private Sub abBack_Click(sender As Object, e As EventArgs) Handles abBack.Click
        ' Only the page stack is checked, which relies on both stacks having the same depth.
        If m_stParentPages.Count > 0 Then
            Me.CurrentPage = m_stParentPages.Pop()
            Me.CurrentParentMenuID = m_stParents.Pop()
            PopulateMenu()
            UpdateEnableState()
        End If
    End Sub

    Private Sub abBeginning_Click(sender As Object, e As EventArgs) Handles abBeginning.Click
        ' Always returns to page 0 of the root, even if the root's lowest used page is higher.
        Me.CurrentPage = 0
        m_stParentPages.Clear()
        m_stParents.Clear()
        PopulateMenu()
        UpdateEnableState()
    End Sub

    Private Sub abFirstPage_Click(sender As Object, e As EventArgs) Handles abFirstPage.Click
        Me.CurrentPage = GetMinPage()
        PopulateMenu()
        UpdateEnableState()
    End Sub

    Private Sub abLastPage_Click(sender As Object, e As EventArgs) Handles abLastPage.Click
        Me.CurrentPage = GetMaxPage()
        PopulateMenu()
        UpdateEnableState()
    End Sub

    Private Sub abCancel_Click(sender As Object, e As EventArgs) Handles abCancel.Click
        ' Cleared so SelectedProduct returns Nothing after a cancel.
        m_strSelectedProduct = Nothing
        DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub timSuccessTimer_Tick(sender As Object, e As EventArgs) Handles timSuccessTimer.Tick

        ' One-shot: the timer disables itself and restores both panels to white.
        timSuccessTimer.Enabled = False
        pnlLeft.BackColor = Color.White
        pnlRight.BackColor = pnlLeft.BackColor

    End Sub

#End Region

    ''' <summary>
    ''' Keeps the most recent pick even when the form stayed open after a green or red flash.
    ''' </summary>
    Public ReadOnly Property SelectedProduct As String
        Get
            Return m_strSelectedProduct
        End Get
    End Property
End Class
