' Wraps a table switcher and two buttons into one control whose appearance, data and enabled-state
' properties read and write the inner controls, so a host form works only with this control.
' Clicks on the inner buttons and tables are raised again as this control's own events, with the
' wrapper as sender. Layout is computed in code: PositionButtons stacks the two buttons at the top
' and gives the switcher the remaining space. It runs after construction, on every resize and
' whenever ButtonSize changes.
Imports System.ComponentModel
''' <summary>
''' With this attribute, double-clicking the control in the WinForms designer generates a handler
''' for SetTableClicked rather than for another event.
''' </summary>
<DefaultEvent("SetTableClicked")>
Public Class RestaurantTableInterface

    ''' <summary>
    ''' The argument type comes from the switcher, so handlers receive the same table data the
    ''' switcher produced.
    ''' </summary>
    Public Event TableClicked(sender As Object, e As RestaurantTableSwitcher.RestarauntTableEventArgs)
    Public Event NewSaleClicked(sender As Object, e As EventArgs)
    Public Event SetTableClicked(sender As Object, e As EventArgs)

    <Category("Appearance")>
    <DefaultValue(GetType(Color), "WindowText")>
    <Description("The foreground color to use for the active table.")>
    Public Property ActiveForeColor() As Color
        Get
            Return rtsSwitcher.ActiveForeColor
        End Get
        Set(value As Color)
            rtsSwitcher.ActiveForeColor = value
        End Set
    End Property

    <Category("Appearance")>
    <DefaultValue(GetType(Color), "Window")>
    <Description("The text color to use for the active table.")>
    Public Property ActiveBackColor() As Color
        Get
            Return rtsSwitcher.ActiveBackColor
        End Get
        Set(value As Color)
            rtsSwitcher.ActiveBackColor = value
        End Set
    End Property

    <Category("Appearance")>
    <DefaultValue(GetType(Color), "WindowText")>
    <Description("The foreground color to use for tables with an associated sale.")>
    Public Property HasSaleForeColor() As Color
        Get
            Return rtsSwitcher.HasSaleForeColor
        End Get
        Set(value As Color)
            rtsSwitcher.HasSaleForeColor = value
        End Set
    End Property

    <Category("Appearance")>
    <DefaultValue(GetType(Color), "Window")>
    <Description("The text color to use for tables with an associated sale.")>
    Public Property HasSaleBackColor() As Color
        Get
            Return rtsSwitcher.HasSaleBackColor
        End Get
        Set(value As Color)
            rtsSwitcher.HasSaleBackColor = value
        End Set
    End Property

    <Category("Appearance")>
    <DefaultValue(GetType(Color), "WindowText")>
    <Description("The foreground color to use for tables without an associated sale.")>
    Public Property TableForeColor() As Color
        Get
            Return rtsSwitcher.TableForeColor
        End Get
        Set(value As Color)
            rtsSwitcher.TableForeColor = value
        End Set
    End Property

    <Category("Appearance")>
    <DefaultValue(GetType(Color), "Window")>
    <Description("The text color to use for tables without an associated sale.")>
    Public Property TableBackColor() As Color
        Get
            Return rtsSwitcher.TableBackColor
        End Get
        Set(value As Color)
            rtsSwitcher.TableBackColor = value
        End Set
    End Property

    ''' <summary>
    ''' This and NewCustBackColor read and write the colors of sbSetTable, the button whose click
    ''' raises SetTableClicked.
    ''' </summary>
    <Category("Appearance")>
    <DefaultValue(GetType(Color), "WindowText")>
    <Description("The foreground color to use for the ""New Cust"" button.")>
    Public Property NewCustForeColor() As Color
        Get
            Return sbSetTable.ForeColor
        End Get
        Set(value As Color)
            sbSetTable.ForeColor = value
        End Set
    End Property

    <Category("Appearance")>
    <DefaultValue(GetType(Color), "Window")>
    <Description("The text color to use for for the ""New Cust"" button.")>
    Public Property NewCustBackColor() As Color
        Get
            Return sbSetTable.BackColor
        End Get
        Set(value As Color)
            sbSetTable.BackColor = value
        End Set
    End Property


    <Category("Appearance")>
    <DefaultValue(25)>
    <Description("The width/height of each table button in the list. Actial size depends on Orientation value.")>
    Public Property ButtonSize() As Integer
        Get
            Return rtsSwitcher.ButtonSize
        End Get
        Set(value As Integer)
            ' The value is stored on the switcher first because PositionButtons reads it back from
            ' there. A new layout is needed because both button heights and the switcher's offset
            ' and height derive from this value, which the color properties do not affect.
            rtsSwitcher.ButtonSize = value
            PositionButtons()
        End Set
    End Property

    Public Property HideTablesWithoutSale() As Boolean
        Get
            Return rtsSwitcher.HideTablesWithoutSale
        End Get
        Set(value As Boolean)
            rtsSwitcher.HideTablesWithoutSale = value
        End Set
    End Property

    <Category("Data")>
    <Description("The list of tables available at the restaurant.")>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
    Public ReadOnly Property Tables() As RestaurantTableCollection
        Get
            Return rtsSwitcher.Tables
        End Get
    End Property

    <Category("Data")>
    <Description("The currently active table.")>
    <Editor(GetType(RestaurantTableSwitcherSelectedTableEditor), GetType(System.Drawing.Design.UITypeEditor))>
    Public Property SelectedTable() As RestaurantTable
        Get
            Return rtsSwitcher.SelectedTable
        End Get
        Set(value As RestaurantTable)
            rtsSwitcher.SelectedTable = value
        End Set
    End Property

    <Category("Appearance")>
    <DefaultValue(False)>
    <Description("Enables/disables the ""New Sale"" button.")>
    Public Property NewSaleEnabled() As Boolean
        Get
            Return sbNewSale.Enabled
        End Get
        Set(value As Boolean)
            sbNewSale.Enabled = value
        End Set
    End Property

    <Category("Appearance")>
    <DefaultValue(False)>
    <Description("Enables/disables the ""Set Table"" button.")>
    Public Property SetTableEnabled() As Boolean
        Get
            Return sbSetTable.Enabled
        End Get
        Set(value As Boolean)
            sbSetTable.Enabled = value
        End Set
    End Property

    <Category("Appearance")>
    <DefaultValue(True)>
    <Description("Enables/disables the table buttons button.")>
    Public Property TableSelectEnabled() As Boolean
        Get
            Return rtsSwitcher.Enabled
        End Get
        Set(value As Boolean)
            rtsSwitcher.Enabled = value
        End Set
    End Property

    ''' <summary>
    ''' PositionButtons must come after InitializeComponent because it sets the size and location of
    ''' the controls that call creates. The first layout uses the ButtonSize and ClientSize in
    ''' effect at that point.
    ''' </summary>
    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        PositionButtons()
    End Sub

    Private Sub sbNewSale_Click(sender As Object, e As EventArgs) Handles sbNewSale.Click
        RaiseEvent NewSaleClicked(Me, EventArgs.Empty)
    End Sub

    Private Sub sbSetTable_Click(sender As Object, e As EventArgs) Handles sbSetTable.Click
        RaiseEvent SetTableClicked(Me, EventArgs.Empty)
    End Sub

    Private Sub rtsSwitcher_TableClicked(sender As Object, e As RestaurantTableSwitcher.RestarauntTableEventArgs) Handles rtsSwitcher.TableClicked
        ' The original event args object is passed through unchanged; only the sender is replaced
        ' by this control.
        RaiseEvent TableClicked(Me, e)
    End Sub

    Protected Overrides Sub OnSizeChanged(e As EventArgs)
        ' The base call comes first so SizeChanged subscribers are still notified. The children
        ' are then laid out again because their widths and the switcher's height follow
        ' ClientSize.
        MyBase.OnSizeChanged(e)

        PositionButtons()
    End Sub

    ''' <summary>
    ''' Example: with ButtonSize 25 in a 200 by 300 client area, New Sale sits at y 0 and Set Table
    ''' at y 25, each 200 by 25, and the switcher sits at y 50 with size 200 by 250. All three take
    ''' the full client width; only the heights depend on ButtonSize.
    ''' </summary>
    Private Sub PositionButtons()
        ' You may use Button Size property only for now to change the size of the buttons.
        sbNewSale.Location = New Point(0, 0)
        sbNewSale.Size = New Size(ClientSize.Width, rtsSwitcher.ButtonSize)

        sbSetTable.Location = New Point(0, rtsSwitcher.ButtonSize)
        sbSetTable.Size = New Size(ClientSize.Width, rtsSwitcher.ButtonSize)

        ' The switcher starts below both buttons, so its top is twice ButtonSize and its height is
        ' whatever remains of the client height.
        rtsSwitcher.Location = New Point(0, 0 + rtsSwitcher.ButtonSize * 2)
        rtsSwitcher.Size = New Size(ClientSize.Width, ClientSize.Height - rtsSwitcher.ButtonSize * 2)

    End Sub

End Class
