Imports System.Data.SqlClient
Imports System.IO
Imports System.Windows.Forms
Imports GalneVan

''' <summary>
''' The customer display (its adverts from [PosAdvert], its lines during a sale) and the label printed
''' through the label SDK, as the till joins them.
''' </summary>
Public Class DisplayLabelTests

    <Fact>
    Public Sub CustomerDisplayShowsAnImageAdvertFromPosAdvert()
        Dim strConnection = TillDatabase.Create()
        Config.LoadConfig(strConnection)
        Dim strFolder = Path.Combine(Path.GetTempPath(), "galnevan-adverts-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(strFolder)
        Using bmpAdvert As New Drawing.Bitmap(40, 20)
            bmpAdvert.Save(Path.Combine(strFolder, "advert.png"), Drawing.Imaging.ImageFormat.Png)
        End Using
        Using scConnection As New SqlConnection(strConnection)
            scConnection.Open()
            Call New DbPcsPosAdvert With {.AdvertGuid = Guid.NewGuid(), .AdvertLength = New Date(1900, 1, 1, 0, 0, 3), .AdvertFrequency = 1,
                .AdvertFileName = "advert.png", .AdvertEnabled = True}.Save(scConnection)
        End Using
        Settings = New clsSettings With {.TerminalName = "TILL1", .DisplaySecondaryMode = clsSettings.ScreenEnableMode.Enabled,
            .EnableSecondaryScreenAdverts = True, .AdvertBasePath = strFolder}

        Using dmDisplays As New DisplayManager()
            dmDisplays.Initialize()
            ' Showing an image advert hides the browser and the video, which the designer leaves visible.
            Assert.True(TillDatabase.WaitFor(Function() Not dmDisplays.SecondaryForm.wbAdvertBrowser.Visible))
            Assert.False(dmDisplays.SecondaryForm.vcVideo.Visible)
            Assert.True(dmDisplays.SecondaryForm.iaAdvertImage.Visible)
            ' The advert thread invokes on the form for every later advert too.
            Assert.True(dmDisplays.SecondaryForm.IsHandleCreated)
        End Using
    End Sub

    <Fact>
    Public Sub AdvertThreadEndsWhenAdvertsAreTurnedOffWhileItWaitsOnTheDisplay()
        Dim strConnection = TillDatabase.Create()
        Config.LoadConfig(strConnection)
        Dim strFolder = Path.Combine(Path.GetTempPath(), "galnevan-adverts-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(strFolder)
        Using bmpAdvert As New Drawing.Bitmap(40, 20)
            bmpAdvert.Save(Path.Combine(strFolder, "advert.png"), Drawing.Imaging.ImageFormat.Png)
        End Using
        Using scConnection As New SqlConnection(strConnection)
            scConnection.Open()
            Call New DbPcsPosAdvert With {.AdvertGuid = Guid.NewGuid(), .AdvertLength = New Date(1900, 1, 1, 0, 0, 3), .AdvertFrequency = 1,
                .AdvertFileName = "advert.png", .AdvertEnabled = True}.Save(scConnection)
        End Using
        Settings = New clsSettings With {.TerminalName = "TILL1", .DisplaySecondaryMode = clsSettings.ScreenEnableMode.Enabled,
            .EnableSecondaryScreenAdverts = True, .AdvertBasePath = strFolder}

        Using dmDisplays As New DisplayManager()
            dmDisplays.Initialize()
            Dim tAdvert = DirectCast(GetType(frmSecondary).GetField("m_tAdvertThread", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(dmDisplays.SecondaryForm), Threading.Thread)
            ' No messages are pumped yet, so the advert thread waits in Invoke to show its first advert
            ' and the stop runs out its timeout.
            Threading.Thread.Sleep(1500)
            Settings.EnableSecondaryScreenAdverts = False
            ApplicationMessager.OnAppConfigChanged()
            Assert.True(TillDatabase.WaitFor(Function() Not tAdvert.IsAlive))
        End Using
    End Sub

    <Fact>
    Public Sub CustomerDisplayAddsTheLineWhenTheLineDisplaySimulatorIsOpen()
        TillDatabase.Create()
        Settings = New clsSettings With {.TerminalName = "TILL1", .DeviceLineDisplay = "Simulator"}
        PosHardware.OpenLineDisplayDevice()
        Try
            Using lddLineDisplay As New clsLineDisplayDriver()
                Using frmActive As New frmSecondaryActive(0)
                    frmActive.Show()
                    ' The line display's handler runs first: if it throws, the customer display never hears of the line.
                    ApplicationMessager.OnSaleItemAdded(0, 1, "9300000000019", "Milk 1L", False, True, 1D, 0D, 2.2D, 0.2D, 2D, 0.2D, 2.2D,
                                                        False, False, False, "", True, Nothing, False)
                    Assert.Equal(2.2D.ToString("C2"), frmActive.lblSubTotal.Text)
                    Assert.Contains("Milk 1L", New String(Enumerable.Range(0, SimulatorManager.Simulator.LineDisplayWidth).Select(Function(x) SimulatorManager.Simulator.ldcLineDisplay(x, 0)).ToArray()))
                End Using
            End Using
        Finally
            PosHardware.Unload()
        End Try
    End Sub

    <Fact>
    Public Sub InPaymentScreenDrawsTheTotalCaptionAndAmount()
        Dim frmInPayment As New frmSecondaryInPayment(0, 12.5D)
        frmInPayment.Show()
        Try
            For Each lblLabel In {frmInPayment.lblTotalLabel, frmInPayment.lblTotal}
                Using bmpLabel As New Drawing.Bitmap(lblLabel.Width, lblLabel.Height)
                    lblLabel.DrawToBitmap(bmpLabel, New Drawing.Rectangle(Drawing.Point.Empty, lblLabel.Size))
                    ' Black text on white: a label too low for one line of its font draws none under Mono.
                    Assert.Contains(Enumerable.Range(0, bmpLabel.Width * bmpLabel.Height), Function(i) bmpLabel.GetPixel(i Mod bmpLabel.Width, i \ bmpLabel.Width).R < 128)
                End Using
            Next
        Finally
            frmInPayment.Close()
        End Try
    End Sub

    <Fact>
    Public Sub LabelOnTheDefaultPrinterSettingPrintsAsOnNoPrinterName()
        Settings = New clsSettings With {.TerminalName = "TILL1"}
        Dim lpPrinter As New LabelPrinterExLabelSDK()
        Using dtLabel As New DataTable("label")
            dtLabel.Columns.Add("Product", GetType(String))
            dtLabel.Rows.Add("Apple")
            ' The settings' "(default)" names the default printer, as no name does; on a machine without
            ' a printer both fail alike.
            Dim exNoName = Record.Exception(Sub() lpPrinter.PrintLabelName("ProductLabelQuantity", dtLabel, Nothing))
            Dim exDefault = Record.Exception(Sub() lpPrinter.PrintLabelName("ProductLabelQuantity", dtLabel, Settings.LabelPrintingPrinter))
            Assert.Equal("(default)", Settings.LabelPrintingPrinter)
            Assert.Equal(exNoName?.GetType(), exDefault?.GetType())
        End Using
    End Sub

    <Fact>
    Public Sub ExLabelPrintDoesNotStartTheBarTenderProgramLeftInTheSharedPathSetting()
        ' The executable path setting still names BarTender's program, as after the software is switched to ExLabel.
        Dim strFolder = Path.Combine(Path.GetTempPath(), "galnevan-bartender-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(strFolder)
        Dim strStarted = Path.Combine(strFolder, "started")
        Dim strBarTender = Path.Combine(strFolder, "bartend.exe")
        File.WriteAllText(strBarTender, "#!/bin/sh" & vbLf & "touch '" & strStarted & "'" & vbLf)
        Process.Start("chmod", "+x """ & strBarTender & """").WaitForExit()
        Settings = New clsSettings With {.TerminalName = "TILL1", .LabelPrintingBarTenderPath = strBarTender}
        Using dtLabel As New DataTable("label")
            dtLabel.Columns.Add("Product", GetType(String))
            dtLabel.Rows.Add("Apple")
            ' ExLabel is not installed here, so the print fails rather than start the other program.
            Record.Exception(Sub() Call New LabelPrinterExLabel().PrintLabelName("ProductLabelQuantity", dtLabel))
        End Using
        Threading.Thread.Sleep(1000)
        Assert.False(File.Exists(strStarted))
    End Sub

    <Fact>
    Public Sub AdvertBackgroundBlurKeepsAPlainWhiteImageWhite()
        Using bmpWhite As New Drawing.Bitmap(20, 20)
            Using gWhite = Drawing.Graphics.FromImage(bmpWhite)
                gWhite.Clear(Drawing.Color.White)
            End Using
            Using bmpBlurred = ImageBlur.BlurImage(bmpWhite, 2)
                Assert.Equal(Drawing.Color.White.ToArgb(), bmpBlurred.GetPixel(10, 10).ToArgb())
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub WeightLabelTotalFollowsThePriceChangedAfterAKeyedWeight()
        ' Print Label for a weighed product at $4.00 a kg: 2 kg keyed, then the price changed to $5.00 a kg.
        Settings = New clsSettings With {.TerminalName = "TILL1"}
        Dim decTotal As Decimal
        Dim ehUpdate As ApplicationMessager.SaleScaleUpdateEventHandler = Sub(strProduct, blnValid, decWeight, decTare, decUnit, decPriceTotal) decTotal = decPriceTotal
        AddHandler ApplicationMessager.SaleScaleUpdate, ehUpdate
        Using frmLabel As New frmPopupPrintLabelWeight With {.Product = New Product With {.Description = "Apples", .WeightBased = True, .PricePerUnitExTax = 4D}},
              tmPrice As New Timer With {.Interval = 50}
            AddHandler tmPrice.Tick, Sub() Application.OpenForms.OfType(Of frmPopupMoneyAmount)().ToList().ForEach(Sub(f)
                                                                                                                    f.Value = 5D
                                                                                                                    f.DialogResult = DialogResult.OK
                                                                                                                End Sub)
            tmPrice.Start()
            frmLabel.SetNetWeight(2D)
            TillDatabase.Click(frmLabel.butChangePrice)
            ' The total that the label prints and the customer display shows.
            Assert.Equal(10D, decTotal)
        End Using
        RemoveHandler ApplicationMessager.SaleScaleUpdate, ehUpdate
    End Sub

    <Fact>
    Public Sub WeightLabelWithNoConfiguredLabelFilesPrintsTheBuiltInWeightLayout()
        Settings = New clsSettings With {.TerminalName = "TILL1"}
        Dim lpPrinter As New NameRecordingLabelPrinter()
        g_lpLabelPrinter = lpPrinter
        BusinessLogic.PrintLabelWeight(New Product With {.Description = "Apples", .Barcode = "2100001"}, 2D, 4D, 4.4D, 8.8D, Today, Today.AddDays(3))
        ' The built-in layout with the weight and price-per-kilo fields that the weight label data holds.
        Assert.Equal("ProductLabelWeight", lpPrinter.Name)
    End Sub

    Private Class NameRecordingLabelPrinter
        Inherits LabelPrinter
        Public Name As String
        Public Overrides Sub PrintLabelFile(strFile As String, dtTable As DataTable, Optional strPrinter As String = Nothing, Optional intQuantity As Integer = -1)
        End Sub
        Public Overrides Sub PrintLabelName(strName As String, dtTable As DataTable, Optional strPrinter As String = Nothing, Optional intQuantity As Integer = -1)
            Name = strName
        End Sub
    End Class
End Class
