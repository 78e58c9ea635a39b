' Prepares the sale screen when it loads and keeps its customer and postcode fields in step with
' the sale manager. The load handler sizes the layout and applies the GS1 barcode length overrides
' stored in the database. It then creates the sale manager and sync object and binds the sale
' lines grid to the manager's table. It sets button and menu visibility from configuration and
' operator permissions, and checks that the operator is not logged on at another terminal. Last,
' it queues a second startup phase to run after Load returns. The PropertyChanged handler copies
' later changes of the manager's customer and postcode into the labels.
Imports System.Threading
Imports System.ComponentModel

Imports System.Data.SqlClient

Imports Valtatia.Logging
Imports Valtatia.Barcoding.Parsing

Partial Public Class frmSaleSalesScreen
    Inherits SaleFormBase

    ''' <summary>
    ''' The trace object and the timeout disable handle cover the whole load. Any exception is
    ''' recorded on the trace and passed to HandleError.
    ''' </summary>
    Private Sub frmSaleSalesScreen_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Using pt As New TraceObject
            Using tmTimeout.AcquireDisableHandle
                Log.LogDebug("Screens", "Sale screen loading")

                Try
                    Me.PerformLayout()

                    'Resize the rows to be 50% larger than the original
                    If pnlButtons.Height > sdoSaleLines.Height Then
                        ' Averages the two heights so both controls share the combined space. For
                        ' example, 300 and 200 give 250 each. The division yields a Double that is
                        ' converted to Integer on assignment, so 501 / 2 = 250.5 rounds to 250.
                        Dim intNewHeight As Integer = (pnlButtons.Height + sdoSaleLines.Height) / 2
                        pnlButtons.Height = intNewHeight
                        sdoSaleLines.Height = intNewHeight
                    End If

                    ' The product cache is refreshed in the background here only when the trigger
                    ' is set to log-in.
                    If Config.ProductCacheTrigger = ProductCacheTriggerEnum.LogIn Then
                        Cache.BackgroundRefresh()
                    End If

                    ' Set GS1 barcode override settings
                    Using cnn As New SqlConnection(g_strConnectionString)
                        cnn.Open()

                        ' Clears earlier overrides first, so an override disabled in the database
                        ' since the last load no longer applies. After this, only enabled rows are
                        ' re-applied.
                        GS1ApplicationIdentifier.ResetAICodes()

                        For Each dbAICodeOverride As DbPcsPosGs1Override In DbPcsPosGs1Override.LoadAll(cnn, Nothing)
                            If dbAICodeOverride.PosGs1OverrideEnabled Then
                                ' The maximum length is optional. Without it, only the minimum
                                ' length is passed.
                                If dbAICodeOverride.PosGs1OverrideMaxLen.HasValue Then
                                    GS1ApplicationIdentifier.OverrideAICode(dbAICodeOverride.PosGs1OverrideAiCode, dbAICodeOverride.PosGs1OverrideMinLen, dbAICodeOverride.PosGs1OverrideMaxLen.Value)
                                Else
                                    GS1ApplicationIdentifier.OverrideAICode(dbAICodeOverride.PosGs1OverrideAiCode, dbAICodeOverride.PosGs1OverrideMinLen)
                                End If
                            End If
                        Next

                        cnn.Close()
                    End Using

                    ' The manager must exist before the grid is bound to its table and before the
                    ' default customer is assigned further down.
                    m_smSaleManager = New SaleManager(pbpButtons, sdoSaleLines)
                    m_psSync = New PosSync

                    sdcPricePerItem.Visible = Config.ShowPricePerUnit
                    sdcWeight.Visible = Config.ShowWeightColumn
                    ' Builds the number format from the configured decimal places. For example, 3
                    ' places gives "{0:#,##0.000} kg", which shows 1234.5 as "1,234.500 kg".
                    sdcWeight.Format = "{0:#,##0." & New String("0"c, Config.WeightDecimalPlaces) & "} kg"

                    pbpButtons.Item(PosButtonAction.Loyalty).Visible = Style.Branding <> Style.BrandingEnum.Loyaltyapp

                    If Not Config.ShowWeightColumn Then
                        pbpButtons.Item(PosButtonAction.ChangeQuantity).Text = "Change Qty"
                    End If

                    If Config.EnableRestarauntMode Then
                        PopulateTables()
                        rtiTables.Visible = True
                        timTableTimer.Enabled = True
                    Else
                        ' Without restaurant mode, the sale panel moves left to where the tables
                        ' list started and widens by the same amount, so its right edge stays
                        ' fixed. For example, a panel at Left 200 with Width 600 and tables at
                        ' Left 0 becomes Left 0, Width 800.
                        Dim intNewWidth As Integer = pnlSaleContainer.Width + (pnlSaleContainer.Left - rtiTables.Left)

                        rtiTables.Visible = False
                        pnlSaleContainer.Left = rtiTables.Left
                        pnlSaleContainer.Width = intNewWidth
                    End If

                    LoyaltyAppManager.Initialize()

                    sdoSaleLines.ActiveInputColumn = sdcBarcode
                    sdoSaleLines.SaleLinesTable = m_smSaleManager.DsSale.dtSaleLines

                    If Not Config.SaleCompleteForceHotCashier Then
                        ' Request that the operator logs on
                        Log.LogInfo("Requesting operator " & g_intOperatorCode & " log-on.")
                        ' If the operator is active on another terminal, the operator is logged
                        ' out and the login form is shown. Exit Sub then skips the rest of the
                        ' setup and the second-phase post, but the Finally block still runs.
                        If Not PosSync.RequestOperator(g_intOperatorCode) Then
                            Log.LogInfo("Operator busy on another terminal.")

                            MessageBox.Show(Me, "Unable to log on. Operator is busy on another terminal.", "Log On", MessageBoxButtons.OK, MessageBoxIcon.Error)

                            BusinessLogic.OperatorLogout()
                            g_objDisplayManager.ShowPrimaryForm(New frmSaleLogin())

                            Exit Sub
                        End If
                    End If

                    ' Set the enabled/disabled state of the toolbar buttons
                    pbpButtons.Item(PosButtonAction.CashDrawer).Enabled = PermissionSet.CanGetPermission(PermissionEnum.AllowCashDrawer, g_psOperatorPermissions)
                    ' Enabled and Visible depend on different settings. The button can be visible
                    ' but disabled when the safe drop setting or the permission is missing.
                    pbpButtons.Item(PosButtonAction.SafeDrop).Enabled = Settings.EnableSafeDrop AndAlso PermissionSet.CanGetPermission(PermissionEnum.AllowSafeDrop, g_psOperatorPermissions)
                    pbpButtons.Item(PosButtonAction.SafeDrop).Visible = Config.ShowSafeDropButton AndAlso Settings.EnableCashFlow
                    pbpButtons.Item(PosButtonAction.ProductOptions).Visible = Config.EnableProductOptionsAddons

                    pbpButtons.Item(PosButtonAction.RefundLine).Visible = PermissionSet.CanGetPermission(PermissionEnum.AllowRefunds, g_psOperatorPermissions)

                    pbpButtons.Item(PosButtonAction.AddAmount).Visible = Config.EnableSMSLoadOrder AndAlso Config.EnableSMSLoadOrderPickAtPos

                    mnuMenuShopifyOrderPick.Visible = Config.EnableShopifyPicking
                    mnuMenuCashAdjustment.Visible = Settings.EnableCashFlow AndAlso PermissionSet.CanGetPermission(PermissionEnum.AllowCashAdjustment, g_psOperatorPermissions)
                    mnuMenuRefundSale.Visible = PermissionSet.CanGetPermission(PermissionEnum.AllowRefundSale, g_psOperatorPermissions)

                    mnuSaleToWaste.Available = Config.AllowSendSaleToWastage

                    g_objDisplayManager.UpdateStatusDisplay()

                    ' Restaurant mode reuses the label button as "Send Order" and starts it
                    ' disabled.
                    If Config.EnableRestarauntMode Then
                        pbpButtons.Item(PosButtonAction.PrintLabel).Enabled = False
                        pbpButtons.Item(PosButtonAction.PrintLabel).Text = "Send Order"
                    Else
                        ' If label printing is enabled, enable the label print button
                        pbpButtons.Item(PosButtonAction.PrintLabel).Enabled = Settings.LabelPrintingEnable
                        pbpButtons.Item(PosButtonAction.PrintLabel).Text = "Print Label"
                    End If

                    ClearInputs()

                    ' Assigning the default customer after ClearInputs lets the PropertyChanged
                    ' handler below fill the customer label, provided the manager reports the
                    ' change.
                    m_smSaleManager.CurrentSaleCustomer = m_smSaleManager.DefaultSaleCustomer

                    UpdateSafeDropStatus()

                    ' Post queues SecondPhaseStartup on the UI thread to run after Load returns. An early
                    ' exit or an exception skips it.
                    SynchronizationContext.Current.Post(Sub() SecondPhaseStartup(), Nothing)
                    Log.LogDebug("Screens", "Sales screen 2nd phase startup scheduled")
                Catch ex As Exception
                    pt.Exception(ex)
                    HandleError(ex)
                Finally
                    ' Runs on success, on an exception and on the operator-busy exit, so scanner
                    ' input is always switched on when Load ends.
                    UsesScanner = True
                End Try
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' A null customer shows an empty label rather than raising an error. Other property names are
    ''' ignored.
    ''' </summary>
    Private Sub m_smSaleManager_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles m_smSaleManager.PropertyChanged
        Select Case e.PropertyName
            Case NameOf(SaleManager.CurrentSaleCustomer)
                lblCustomer.Text = If(m_smSaleManager.CurrentSaleCustomer?.fldCustomerName, String.Empty)
            Case NameOf(SaleManager.Postcode)
                txtPostcode.Text = m_smSaleManager.Postcode
        End Select
    End Sub
End Class
