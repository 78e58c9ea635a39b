Imports System.ComponentModel
Imports System.Data.SqlClient

''' <summary>
''' The sale screen's action buttons and its summary line (item count, subtotal, markdowns,
''' discounts, total). Each button shows one PosAction (text, colours, enabled, visible,
''' highlight, with the overrides of [PosButtonActions]) at the grid cell that [PosButtons] gives
''' it; with no layout stored, every action is laid out in order. A click raises ActionSelected.
''' </summary>
<DefaultEvent("ActionSelected")>
Public Class PosButtonsPanel
    Inherits UserControl

    ''' <summary>
    ''' Used only when no stored layout exists; with 6 columns the action at index 7 lands at column
    ''' 1, row 1.
    ''' </summary>
    Private Const DEFAULT_COLUMNS As Integer = 6

    Public Event ActionSelected(sender As Object, e As ActionSelectedEventArgs)

    ''' <summary>
    ''' Filled once in the constructor, either with the default actions or with those loaded from
    ''' the database.
    ''' </summary>
    Private ReadOnly m_dicActions As Dictionary(Of PosButtonAction, PosAction)
    Private ReadOnly m_dicButtons As New Dictionary(Of PosButtonAction, Button)
    ''' <summary>
    ''' Its keys decide which actions get a button, so with a stored layout an action that has no
    ''' row gets no button.
    ''' </summary>
    Private ReadOnly m_dicCells As New Dictionary(Of PosButtonAction, Point)
    Private ReadOnly m_lblSummary As New Label With {.Dock = DockStyle.Bottom, .TextAlign = ContentAlignment.MiddleRight, .Height = 28}
    Private ReadOnly m_pnlButtons As New Panel With {.Dock = DockStyle.Fill}
    ''' <summary>
    ''' Each summary value is Nothing until set, and a Nothing value leaves its part out of the
    ''' summary line.
    ''' </summary>
    Private m_intItemCount As Integer?
    Private m_decSubTotal, m_decMarkdowns, m_decDiscounts, m_decTotal As Decimal?

    Public Sub New()
        Controls.Add(m_pnlButtons)
        Controls.Add(m_lblSummary)

        ' At design time or without a connection string the database is not touched, so the
        ' default actions are used in the default grid.
        If LicenseManager.UsageMode = LicenseUsageMode.Designtime OrElse String.IsNullOrEmpty(g_strConnectionString) Then
            m_dicActions = PosAction.LoadDefaultOnly
        Else
            Using scConnection As New SqlConnection(g_strConnectionString)
                scConnection.Open()
                m_dicActions = PosAction.Load(scConnection)
                For Each dbpButton As DbPcsPosButtons In DbPcsPosButtons.LoadAll(scConnection)
                    Dim pbaAction As PosButtonAction
                    ' Rows whose action name does not parse, or whose action was not loaded, are
                    ' skipped; a repeated action keeps the cell of its last row.
                    If System.Enum.TryParse(dbpButton.PosButtonAction, pbaAction) AndAlso m_dicActions.ContainsKey(pbaAction) Then m_dicCells(pbaAction) = New Point(dbpButton.PosButtonX, dbpButton.PosButtonY)
                Next
                scConnection.Close()
            End Using
        End If

        ' The default grid is built only when no stored row matched an action.
        If m_dicCells.Count = 0 Then
            Dim intCell As Integer = 0
            For Each pbaAction In m_dicActions.Keys
                ' Fills row by row: intCell 7 gives X = 7 Mod 6 = 1 and Y = 7 \ 6 = 1.
                m_dicCells(pbaAction) = New Point(intCell Mod DEFAULT_COLUMNS, intCell \ DEFAULT_COLUMNS)
                intCell += 1
            Next
        End If

        ' The PropertyChanged subscription makes later changes made through Item show on the
        ' button at once.
        For Each pbaAction In m_dicCells.Keys
            Dim butAction As New Button With {.Tag = pbaAction, .UseVisualStyleBackColor = False}
            AddHandler butAction.Click, AddressOf Button_Click
            AddHandler m_dicActions(pbaAction).PropertyChanged, AddressOf Action_PropertyChanged
            m_dicButtons(pbaAction) = butAction
            m_pnlButtons.Controls.Add(butAction)
            ' Runs after the button is stored in m_dicButtons, because ShowAction looks the button
            ' up there.
            ShowAction(m_dicActions(pbaAction))
        Next
        LayoutButtons()
        UpdateSummary()
    End Sub

    ''' <summary>
    ''' The settings of one action; changing them changes its button.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Default Public ReadOnly Property Item(pbaAction As PosButtonAction) As PosAction
        Get
            ' The dictionary indexer throws KeyNotFoundException for an action that was not
            ' loaded.
            Return m_dicActions(pbaAction)
        End Get
    End Property

    <DefaultValue(GetType(Integer?), Nothing)>
    Public Property ItemCount As Integer?
        Get
            Return m_intItemCount
        End Get
        Set(value As Integer?)
            ' The setters refresh the summary on every assignment, even when the value is
            ' unchanged.
            m_intItemCount = value
            UpdateSummary()
        End Set
    End Property

    <DefaultValue(GetType(Decimal?), Nothing)>
    Public Property SubTotal As Decimal?
        Get
            Return m_decSubTotal
        End Get
        Set(value As Decimal?)
            m_decSubTotal = value
            UpdateSummary()
        End Set
    End Property

    <DefaultValue(GetType(Decimal?), Nothing)>
    Public Property Markdowns As Decimal?
        Get
            Return m_decMarkdowns
        End Get
        Set(value As Decimal?)
            m_decMarkdowns = value
            UpdateSummary()
        End Set
    End Property

    <DefaultValue(GetType(Decimal?), Nothing)>
    Public Property Discounts As Decimal?
        Get
            Return m_decDiscounts
        End Get
        Set(value As Decimal?)
            m_decDiscounts = value
            UpdateSummary()
        End Set
    End Property

    <DefaultValue(GetType(Decimal?), Nothing)>
    Public Property Total As Decimal?
        Get
            Return m_decTotal
        End Get
        Set(value As Decimal?)
            m_decTotal = value
            UpdateSummary()
        End Set
    End Property

    Private Sub UpdateSummary()
        Dim lstParts As New List(Of String)
        ' Items, subtotal and total are shown whenever they have a value, even zero.
        If m_intItemCount.HasValue Then lstParts.Add($"Items: {m_intItemCount.Value}")
        If m_decSubTotal.HasValue Then lstParts.Add($"Subtotal: {m_decSubTotal.Value:C2}")
        ' Markdowns and discounts are shown only when non-zero, which keeps the line short.
        If m_decMarkdowns.HasValue AndAlso m_decMarkdowns.Value <> 0D Then lstParts.Add($"Markdowns: {m_decMarkdowns.Value:C2}")
        If m_decDiscounts.HasValue AndAlso m_decDiscounts.Value <> 0D Then lstParts.Add($"Discounts: {m_decDiscounts.Value:C2}")
        If m_decTotal.HasValue Then lstParts.Add($"Total: {m_decTotal.Value:C2}")
        ' With every value Nothing, the label text is empty.
        m_lblSummary.Text = String.Join("   ", lstParts)
        FitSummary()
    End Sub

    ''' <summary>
    ''' Shrinks the summary's font until the whole line fits, so that the total at its end stays in sight.
    ''' </summary>
    Private Sub FitSummary()
        ' Guards against a call that arrives before the field initializers have run.
        If m_lblSummary Is Nothing Then Exit Sub
        Dim sngSize As Single = Font.Size
        ' Measures at falling sizes in 0.5 steps from the control's own font size, so the label
        ' can grow back when space returns. The loop stops at 6, even if the text is still too
        ' wide.
        Do While sngSize > 6.0F AndAlso TextRenderer.MeasureText(m_lblSummary.Text, New Font(Font.FontFamily, sngSize, Font.Style)).Width > m_lblSummary.ClientSize.Width
            sngSize -= 0.5F
        Loop
        ' Assigns a new font only when the size changed.
        If m_lblSummary.Font.Size <> sngSize Then m_lblSummary.Font = New Font(Font.FontFamily, sngSize, Font.Style)
    End Sub

    Private Sub Button_Click(sender As Object, e As EventArgs)
        ' The Tag was set to the action in the constructor.
        RaiseEvent ActionSelected(Me, New ActionSelectedEventArgs(CType(CType(sender, Button).Tag, PosButtonAction)))
    End Sub

    Private Sub Action_PropertyChanged(sender As Object, e As PropertyChangedEventArgs)
        ShowAction(CType(sender, PosAction))
    End Sub

    Private Sub ShowAction(paAction As PosAction)
        Dim butAction As Button = Nothing
        ' Returns quietly for an action that has no button.
        If Not m_dicButtons.TryGetValue(paAction.Action, butAction) Then Exit Sub
        butAction.Text = paAction.Text
        butAction.Enabled = paAction.Enabled
        butAction.Visible = paAction.Visible
        ' The highlight colour pair replaces the normal pair. An empty colour falls back to the
        ' system button colours.
        Dim cBack As Color = If(paAction.Highlight, paAction.BackColorHighlight, paAction.BackColor)
        Dim cFore As Color = If(paAction.Highlight, paAction.ForeColorHighlight, paAction.ForeColor)
        butAction.BackColor = If(cBack.IsEmpty, SystemColors.Control, cBack)
        butAction.ForeColor = If(cFore.IsEmpty, SystemColors.ControlText, cFore)
    End Sub

    ''' <summary>
    ''' The button cells and the summary font both depend on the current size.
    ''' </summary>
    Protected Overrides Sub OnResize(e As EventArgs)
        MyBase.OnResize(e)
        LayoutButtons()
        FitSummary()
    End Sub

    ''' <summary>
    ''' Sizes the grid to the highest column and row used and fills each cell with its button.
    ''' </summary>
    Private Sub LayoutButtons()
        ' Guards against a resize that arrives before the constructor has filled the cells.
        If m_dicCells Is Nothing OrElse m_dicCells.Count = 0 Then Exit Sub
        ' The grid size comes from the highest indices used, so gaps in a stored layout stay as
        ' empty cells. Cells reaching X=5 and Y=2 give 6 columns and 3 rows.
        Dim intColumns As Integer = m_dicCells.Values.Max(Function(i) i.X) + 1
        Dim intRows As Integer = m_dicCells.Values.Max(Function(i) i.Y) + 1
        ' Uses integer division: a 600-pixel width over 6 columns gives cells 100 pixels wide.
        Dim intWidth As Integer = m_pnlButtons.ClientSize.Width \ intColumns
        Dim intHeight As Integer = m_pnlButtons.ClientSize.Height \ intRows
        For Each kvp In m_dicButtons
            Dim pntCell As Point = m_dicCells(kvp.Key)
            ' The 2 pixels taken off leave a gap between neighbours. Hidden buttons still keep
            ' their cell.
            kvp.Value.SetBounds(pntCell.X * intWidth, pntCell.Y * intHeight, intWidth - 2, intHeight - 2)
        Next
    End Sub
End Class
