Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Windows.Forms
Imports System.Windows.Forms.Design

''' <summary>The configuration grid's connection-string property, edited as the grid edits it.</summary>
Public Class ConfigScreenTests
    ''' <summary>The grid's dialog service: it shows the dialog, edits the server in it and presses a button.</summary>
    Private Class EditorService
        Implements IServiceProvider, IWindowsFormsEditorService

        ''' <summary>
        ''' Name of the control that ShowDialog clicks once the dialog is on screen.
        ''' </summary>
        Public Property Button As String

        Public Function GetService(serviceType As Type) As Object Implements IServiceProvider.GetService
            ' Returns itself only when asked for IWindowsFormsEditorService, which is the service
            ' a modal UITypeEditor asks for.
            Return If(serviceType Is GetType(IWindowsFormsEditorService), Me, Nothing)
        End Function

        Public Function ShowDialog(dialog As Form) As DialogResult Implements IWindowsFormsEditorService.ShowDialog
            ' The edit runs on Shown so the dialog's controls exist before their text is set.
            ' dialog.ShowDialog blocks until the button click closes it and then returns that
            ' button's result.
            AddHandler dialog.Shown, Sub()
                                         ' Find searches nested controls. Index 0 throws if the
                                         ' dialog has no cmbServer.
                                         dialog.Controls.Find("cmbServer", True)(0).Text = "NEW"
                                         DirectCast(dialog.Controls.Find(Button, True)(0), Button).PerformClick()
                                     End Sub
            Return dialog.ShowDialog()
        End Function

        ''' <summary>
        ''' Left empty because the connection editor is modal and never uses a drop-down.
        ''' </summary>
        Public Sub CloseDropDown() Implements IWindowsFormsEditorService.CloseDropDown
        End Sub

        Public Sub DropDownControl(control As Control) Implements IWindowsFormsEditorService.DropDownControl
        End Sub
    End Class

    <Fact>
    Public Sub SmsConnectionStringIsEditedInTheConnectionDialog()
        ' The property and its editor are found through TypeDescriptor, the same way the property
        ' grid finds them.
        Dim pdProperty As PropertyDescriptor = TypeDescriptor.GetProperties(GetType(GalneVan.ConfigManager))("SQLConnectionSMS")
        Dim uteEditor = DirectCast(pdProperty.GetEditor(GetType(UITypeEditor)), UITypeEditor)
        ' Modal style is what makes the grid offer a button that calls EditValue.
        Assert.Equal(UITypeEditorEditStyle.Modal, uteEditor.GetEditStyle(Nothing))
        Const strOld As String = "Data Source=OLD;Initial Catalog=SMS;Integrated Security=True;Connect Timeout=5"
        ' OK must replace only Data Source and keep every other part of the string in its original
        ' order.
        Assert.Equal("Data Source=NEW;Initial Catalog=SMS;Integrated Security=True;Connect Timeout=5",
                     uteEditor.EditValue(Nothing, New EditorService With {.Button = "butOk"}, strOld))
        ' Cancel must return the incoming string unchanged.
        Assert.Equal(strOld, uteEditor.EditValue(Nothing, New EditorService With {.Button = "butCancel"}, strOld))
    End Sub

    <Fact>
    Public Sub TableEditorFilterLeavesOnlyTheMatchingSettingsInTheGrid()
        Using fpgConfig As New GalneVan.FilteredPropertyGrid With {.SelectedObject = New GalneVan.ConfigManager()}
            fpgConfig.PropertyFilter = "Eber"
            Dim giRoot As GridItem = fpgConfig.SelectedGridItem
            ' Walks up from the selected item to the root so that every category is visible to the
            ' check.
            Do While giRoot.Parent IsNot Nothing
                giRoot = giRoot.Parent
            Loop
            ' Across all categories, only these seven labels are left, in this order. ForceEber is
            ' among them, so the filter matches the text anywhere in a name, not just at the
            ' start.
            Assert.Equal({"EberApiKey", "EberBaseUrl", "EberCategorySource", "EberDollarOffPLU", "EberUseCustomer", "EberUseCustomerAutoAdd", "ForceEber"},
                         giRoot.GridItems.Cast(Of GridItem).SelectMany(Function(giCategory) giCategory.GridItems.Cast(Of GridItem)).Select(Function(gi) gi.Label))
        End Using
    End Sub

    <Fact>
    Public Sub SerialPrinterLanguagesComeBackFromTheSavedSettings()
        ' SaveSettings and LoadSettings write and read the settings file with this serializer.
        Dim xsSettings As New Xml.Serialization.XmlSerializer(GetType(GalneVan.clsSettings))
        Using msFile As New IO.MemoryStream()
            ' Only the two serial printer languages are set; the raw Windows printer languages
            ' keep whatever the class gives them.
            xsSettings.Serialize(msFile, New GalneVan.clsSettings With {.SerialPrinter1Language = GalneVan.PrinterLanguageEnum.EscPNew, .SerialPrinter2Language = GalneVan.PrinterLanguageEnum.Senor})
            msFile.Position = 0
            Dim sLoaded = DirectCast(xsSettings.Deserialize(msFile), GalneVan.clsSettings)
            ' The unset raw printer languages read back as EscP, and the two set values survive
            ' the serializer round trip.
            Assert.Equal({GalneVan.PrinterLanguageEnum.EscPNew, GalneVan.PrinterLanguageEnum.Senor, GalneVan.PrinterLanguageEnum.EscP, GalneVan.PrinterLanguageEnum.EscP},
                         {sLoaded.SerialPrinter1Language, sLoaded.SerialPrinter2Language, sLoaded.WindowsPrinterRaw1Language, sLoaded.WindowsPrinterRaw2Language})
        End Using
    End Sub

    <Fact>
    Public Sub ScaleDialogOkWithNoBaudRateKeepsTheDialogOpenAndTheSettingsAsTheyWere()
        ' Replaces the global settings so the test can tell whether the dialog wrote COM2 into
        ' them.
        GalneVan.modGlobals.Settings = New GalneVan.clsSettings With {.ScaleComPort = "COM1"}
        Using frmScale As New GalneVan.frmConfigScaleSerial, tmClose As New Timer With {.Interval = 50}
            ' The operator closes the message that OK shows.
            AddHandler tmClose.Tick, Sub() Application.OpenForms.Cast(Of Form).Where(Function(f) f.Modal).ToList().ForEach(Sub(f) f.Close())
            tmClose.Start()
            frmScale.Show()
            frmScale.cmbComPort.Text = "COM2"
            ' A blank baud rate is the invalid input under test.
            frmScale.cmbBaud.Text = ""
            frmScale.butOK.PerformClick()
            ' The dialog stays open and the global port is still COM1, so nothing is saved before
            ' validation passes.
            Assert.True(frmScale.Visible)
            Assert.Equal("COM1", GalneVan.modGlobals.Settings.ScaleComPort)
        End Using
    End Sub

    <Fact>
    Public Sub SearchFieldsEditedFromAnEmptyListComeBackWithTheAddedField()
        Dim pdProperty As PropertyDescriptor = TypeDescriptor.GetProperties(GetType(GalneVan.ConfigManager))("ProductQueryFields")
        Dim uteEditor = DirectCast(pdProperty.GetEditor(GetType(UITypeEditor)), UITypeEditor)
        Using tmClick As New Timer With {.Interval = 50}
            ' The operator adds the first field from the Add menu, then presses OK if it is offered.
            AddHandler tmClick.Tick, Sub()
                                         tmClick.Stop()
                                         Dim frmEditor = Application.OpenForms.OfType(Of GalneVan.frmSearchScreenSettingsEditor)().Single()
                                         frmEditor.tsbAdd.DropDownItems(0).PerformClick()
                                         ' Closing is the way out when OK is disabled, so a
                                         ' disabled button cannot leave a modal form open.
                                         If frmEditor.butOk.Enabled Then frmEditor.butOk.PerformClick() Else frmEditor.Close()
                                     End Sub
            tmClick.Start()
            ' No context or provider is passed, so the editor shows its own form. The list starts
            ' empty.
            Dim lstFields = DirectCast(uteEditor.EditValue(Nothing, Nothing, New List(Of String)), List(Of String))
            ' Each entry is pipe-separated, with the field name as the first part.
            Assert.Equal({"ProductCode"}, lstFields.Select(Function(strLine) strLine.Split("|"c)(0)))
        End Using
    End Sub
End Class
