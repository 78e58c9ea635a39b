Imports GalneVan.modEnums


''' <summary>
''' Contains global configuration settings.
''' </summary>
Public Class ConfigOld

    Private Sub New()
        ' prevent this class being creatable
    End Sub

    ''' <summary>
    ''' Loads all config setttings.
    ''' </summary>
    Public Shared Sub LoadConfig()
        ' The settings are read from the database once, up front. Each missing key is then written
        ' back one at a time by the GetConfig helpers below.
        Dim dicConfig As Dictionary(Of String, String) = clsDbConfig.GetDictionary()

        ConfigOld.LineDisplayGreetingText = GetConfigString(dicConfig, "POSLineDisplayGreetingText", "Welcome")
        ConfigOld.SaleCompleteForceHotCashier = GetConfigBoolean(dicConfig, "POSSaleCompleteForceHotCashier", False)
        ConfigOld.AskForPostcode = GetConfigBoolean(dicConfig, "POSAskForPostcode", False)
        ConfigOld.ForceSingleMarkdown = GetConfigBoolean(dicConfig, "POSForceSingleMarkdown", False)
        ConfigOld.WeightDecimalPlaces = GetConfigInteger(dicConfig, "POSWeightDisplayDecimalPlaces", 3)
        ConfigOld.SiteName = GetConfigString(dicConfig, "SiteName", "")
        ConfigOld.Customization = GetConfigString(dicConfig, "DefaultCustomerCustomization", "")
        ConfigOld.TaxRate = GetConfigDecimal(dicConfig, "DefaultSaleTax", 0.1D)
        ' The value is upper-cased before it is split on commas, so callers must compare payment
        ' type names in upper case. Spaces are not trimmed: "CASH, EFTPOS" gives "CASH" and "
        ' EFTPOS". AddRange appends, so entries from an earlier call to LoadConfig stay in the
        ' list.
        ConfigOld.PaymentTypesAllowCashOut.AddRange(GetConfigString(dicConfig, "POSPaymentTypesAllowCashOut", "EFTPOS").ToUpper().Split(","c))
        ' Upper-cased, split and appended in the same way as PaymentTypesAllowCashOut above.
        ConfigOld.PaymentTypesKickCashDrawer.AddRange(GetConfigString(dicConfig, "POSPaymentTypesKickCashDrawer", "CASH").ToUpper().Split(","c))
        ConfigOld.EftposPrintCustomerReceipt = GetConfigBoolean(dicConfig, "POSEftposPrintCustomerReceipt", True)
        ConfigOld.EftposPrintMerchantReceipt = GetConfigBoolean(dicConfig, "POSEftposPrintMerchantReceipt", True)
        ConfigOld.CalculateWeightFromPrice = GetConfigBoolean(dicConfig, "POSCalculateWeightFromPrice", False)
        ConfigOld.FullyCustomVariableMeasureBarcodeLogic = GetConfigBoolean(dicConfig, "POSFullyCustomVariableMeasureBarcodeLogic", False)
        ConfigOld.RestrictTillOpen = GetConfigBoolean(dicConfig, "POSRestrictTillOpen", False)
        ConfigOld.MarkdownBarcodeFormat = GetConfigString(dicConfig, "POSMarkdownBarcodeFormat", "0200000VPPPPC")
        ConfigOld.MarkdownPercentageBarcodeFormat = GetConfigString(dicConfig, "POSMarkdownPercentageBarcodeFormat", "0200001VPPPPC")
        ConfigOld.NoDiscountOnMarkdowns = GetConfigBoolean(dicConfig, "POSNoDiscountOnMarkdowns", False)
        ConfigOld.NoDiscountOnKits = GetConfigBoolean(dicConfig, "POSNoDiscountOnKits", False)
        ConfigOld.AllowWeightOnQuantityItems = GetConfigBoolean(dicConfig, "POSAllowWeightOnQuantityItems", False)
        ConfigOld.EnableWeightCalcFromPrice = GetConfigBoolean(dicConfig, "POSEnableWeightCalcFromPrice", False)
        ConfigOld.PartialTransactionItemSaleEnabled = GetConfigBoolean(dicConfig, "POSPartialTransactionItemSaleEnabled", False)
        ConfigOld.RefundAskForReason = GetConfigBoolean(dicConfig, "POSRefundAskForReason", False)
        ConfigOld.ProductMenuUseFixWeight = GetConfigBoolean(dicConfig, "POSProductMenuUseFixWeight", False)
        ConfigOld.ProductMenuUseProductPrice = GetConfigBoolean(dicConfig, "POSProductMenuUseProductPrice", False)
        ConfigOld.OperatorSingleLogon = GetConfigBoolean(dicConfig, "POSOperatorSingleLogon", False)
        ConfigOld.CalculatePriceFromManualWeight = GetConfigBoolean(dicConfig, "POSCalculatePriceFromManualWeight", False)
        ConfigOld.EnableSeasonsMarkdownBarcode = GetConfigBoolean(dicConfig, "POSEnableSeasonsMarkdownBarcode", False)
        ConfigOld.RoundByLineUnitPrice = GetConfigBoolean(dicConfig, "POSRoundByLineUnitPrice", False)
        ' Colours are stored as six hex digits of RGB. See GetConfigColor for the round trip.
        ConfigOld.CustomerDisplayBorderColor = GetConfigColor(dicConfig, "POSCustomerDisplayBorderColor", Color.Aqua)
        ConfigOld.CustomerDisplayBackColor = GetConfigColor(dicConfig, "POSCustomerDisplayBackColor", Color.White)
        ConfigOld.ProductNotFoundAsMisc = GetConfigBoolean(dicConfig, "POSProductNotFoundAsMisc", False)
        ConfigOld.MiscProductCode = GetConfigString(dicConfig, "POSMiscProductCode", "M")
        ConfigOld.PrintCashDepositSlipOnShiftEnd = GetConfigBoolean(dicConfig, "POSPrintCashDepositSlipOnShiftEnd", False)
        ConfigOld.ProductSearchBarcodePrefixFilter = GetConfigString(dicConfig, "POSProductSearchBarcodePrefixFilter", "")
        ConfigOld.SimplifiedManualEftpos = GetConfigBoolean(dicConfig, "POSSimplifiedManualEftpos", False)
        ConfigOld.LoyaltyAppUser = GetConfigString(dicConfig, "POSLoyaltyAppUser", "")
        ConfigOld.LoyaltyAppPass = GetConfigString(dicConfig, "POSLoyaltyAppPass", "")
        ConfigOld.LoyaltyAppPin = GetConfigString(dicConfig, "POSLoyaltyAppPin", "")
        ' The default is written by enum name, for example "Original". The stored name must match
        ' that case exactly to be read back.
        ConfigOld.SaleMode = GetConfigEnum(dicConfig, "SaleMode", SaleModeEnum.Original)
        ConfigOld.SaleDemographicForceCaptureInterval = GetConfigInteger(dicConfig, "SaleDemographicForceCaptureInterval", 0)
        ConfigOld.PosButtonSelectedForeColor = GetConfigColor(dicConfig, "POSButtonSelectedForeColor", Color.LightGreen)
        ConfigOld.PosButtonSelectedBackColor = GetConfigColor(dicConfig, "POSButtonSelectedBackColor", Color.Black)
        ConfigOld.PosPrintReceipt = GetConfigBoolean(dicConfig, "POSPrintReceipt", True)
        ' The Integer setting widens into the Long field, so IDs above Int32.MaxValue can't be
        ' configured through this key.
        ConfigOld.PosDefaultSaleCustomerID = GetConfigInteger(dicConfig, "POSDefaultSaleCustomerID", 1)
        ConfigOld.PosGiftCardSource = GetConfigEnum(dicConfig, "POSGiftCardSource", GiftCardSource.Local)
        ConfigOld.PosEndShiftEnterDenominations = GetConfigBoolean(dicConfig, "POSEndShiftEnterDenominations", False)
        ConfigOld.EnableAutoKitting = GetConfigBoolean(dicConfig, "POSEnableAutoKitting", False)
        ConfigOld.DefaultSaleAccountProduct = GetConfigString(dicConfig, "DefaultSaleAccountProduct", "")
        ConfigOld.ShowExpectedCountOnShiftEnd = GetConfigBoolean(dicConfig, "POSShowExpectedCountOnShiftEnd", False)
        ConfigOld.SecondReceiptPrintMode = GetConfigEnum(dicConfig, "POSSecondReceiptPrintMode", SecondReceiptPrintModeEnum.Ask)
        ConfigOld.ReceiptMethod = GetConfigEnum(dicConfig, "POSReceiptMethod", ReceiptMethodEnum.Basic)
        ConfigOld.ReceiptLayoutCamera = GetConfigString(dicConfig, "POSReceiptLayoutCamera", "Serial Receipt")
        ConfigOld.ReceiptLayoutCustomer = GetConfigString(dicConfig, "POSReceiptLayoutCustomer", "Sale Receipt")
        ConfigOld.ReceiptLayoutKitchen = GetConfigString(dicConfig, "POSReceiptLayoutKitchen", "Sale Receipt 2")
        ConfigOld.ReceiptLayoutOperatorChoose = GetConfigBoolean(dicConfig, "POSReceiptLayoutOperatorChoose", False)
        ConfigOld.SyncMulticastAddress = GetConfigString(dicConfig, "POSSyncMulticastAddress", "239.0.0.222")
        ConfigOld.SyncMulticastPort = GetConfigInteger(dicConfig, "POSSyncMulticastPort", 16300)

    End Sub


    ''' <summary>
    ''' Gets a config value from a dictionary of config value, and inserts it if it is
    ''' missing.
    ''' </summary>
    ''' <param name="dicConfig">
    ''' The dictionary of config values.
    ''' </param>
    ''' <param name="strName">
    ''' The name of the config value to find.
    ''' </param>
    ''' <param name="intDefault">
    ''' The default value to insert into the config table if the config value was missing.
    ''' </param>
    ''' <returns>
    ''' The value for strName in dicConfig, or intDefault if it could not be found or
    ''' parsed.
    ''' </returns>
    Private Shared Function GetConfigInteger(dicConfig As Dictionary(Of String, String),
                                             strName As String, intDefault As Integer) As Integer
        Try
            ' Keys are looked up upper-cased, so the dictionary must hold upper-case keys.
            ' InsertValue gets the name in its original casing.
            If dicConfig.ContainsKey(strName.ToUpper()) Then
                Dim intResult As Integer
                If Int32.TryParse(dicConfig(strName.ToUpper()), intResult) Then
                    Return intResult
                End If
            End If
            ' This line is reached both when the key is missing and when its value doesn't parse
            ' as an Int32. For example, "3.5" or "" both fall through and write the default.
            clsDbConfig.InsertValue(strName, intDefault.ToString())
            Return intDefault
        Catch ex As Exception
            Return intDefault
        End Try
    End Function


    ''' <summary>
    ''' Gets a config value from a dictionary of config value, and inserts it if it is
    ''' missing.
    ''' </summary>
    ''' <param name="dicConfig">
    ''' The dictionary of config values.
    ''' </param>
    ''' <param name="strName">
    ''' The name of the config value to find.
    ''' </param>
    ''' <param name="blnDefault">
    ''' The default value to insert into the config table if the config value was missing.
    ''' </param>
    ''' <returns>
    ''' The value for strName in dicConfig, or blnDefault if it was missing.
    ''' </returns>
    Private Shared Function GetConfigBoolean(dicConfig As Dictionary(Of String, String),
                                             strName As String, blnDefault As Boolean) As Boolean
        ' Any exception, including one from InsertValue, returns the default, so a database
        ' failure never stops LoadConfig.
        Try
            If dicConfig.ContainsKey(strName.ToUpper()) Then
                ' Only YES, TRUE, Y or 1 (in any case) mean True. Any other text, including an
                ' empty string, is False, and it is not replaced with the default.
                Select Case dicConfig(strName.ToUpper()).ToUpper()
                    Case "YES", "TRUE", "Y", "1"
                        Return True
                    Case Else
                        Return False
                End Select
            Else
                ' Boolean.ToString() writes "True" or "False". Both read back correctly: "TRUE"
                ' matches the True case, and "FALSE" falls into Case Else.
                clsDbConfig.InsertValue(strName, blnDefault.ToString())
                Return blnDefault
            End If
        Catch ex As Exception
            Return blnDefault
        End Try
    End Function


    ''' <summary>
    ''' Gets a config value from a dictionary of config value, and inserts it if it is
    ''' missing.
    ''' </summary>
    ''' <param name="dicConfig">
    ''' The dictionary of config values.
    ''' </param>
    ''' <param name="strName">
    ''' The name of the config value to find.
    ''' </param>
    ''' <param name="strDefault">
    ''' The default value to insert into the config table if the config value was missing.
    ''' </param>
    ''' <returns>
    ''' The value for strName in dicConfig, or strDefault if it was missing.
    ''' </returns>
    Private Shared Function GetConfigString(dicConfig As Dictionary(Of String, String),
                                            strName As String, strDefault As String) As String
        Try
            If dicConfig.ContainsKey(strName.ToUpper()) Then
                ' A present key is returned as stored, even when it is empty, so an empty value
                ' does not bring back the default.
                Return dicConfig(strName.ToUpper())
            Else
                clsDbConfig.InsertValue(strName, strDefault)
                Return strDefault
            End If
        Catch ex As Exception
            Return strDefault
        End Try
    End Function


    ''' <summary>
    ''' Gets a config value from a dictionary of config value, and inserts it if it is
    ''' missing.
    ''' </summary>
    ''' <param name="dicConfig">
    ''' The dictionary of config values.
    ''' </param>
    ''' <param name="strName">
    ''' The name of the config value to find.
    ''' </param>
    ''' <param name="decDefault">
    ''' The default value to insert into the config table if the config value was missing.
    ''' </param>
    ''' <returns>
    ''' The value for strName in dicConfig, or decDefault if it could not be found or
    ''' parsed.
    ''' </returns>
    Private Shared Function GetConfigDecimal(dicConfig As Dictionary(Of String, String),
                                             strName As String, decDefault As Decimal) As Decimal
        Try
            If dicConfig.ContainsKey(strName.ToUpper()) Then
                Dim decResult As Decimal
                ' TryParse and decDefault.ToString() both use the current culture. With a "."
                ' decimal separator, the default 0.1 is written as "0.1" and reads back as 0.1.
                If Decimal.TryParse(dicConfig(strName.ToUpper()), decResult) Then
                    Return decResult
                End If
            End If
            ' As in GetConfigInteger, both a missing key and an unparseable value reach this line
            ' and write the default.
            clsDbConfig.InsertValue(strName, decDefault.ToString())
            Return decDefault
        Catch ex As Exception
            Return decDefault
        End Try
    End Function


    ''' <summary>
    ''' Gets a config value from a dictionary of config value, and inserts it if it is
    ''' missing.
    ''' </summary>
    ''' <param name="dicConfig">
    ''' The dictionary of config values.
    ''' </param>
    ''' <param name="strName">
    ''' The name of the config value to find.
    ''' </param>
    ''' <param name="cDefault">
    ''' The default value to insert into the config table if the config value was missing.
    ''' </param>
    ''' <returns>
    ''' The value for strName in dicConfig, or cDefault if it could not be found or
    ''' parsed.
    ''' </returns>
    Private Shared Function GetConfigColor(dicConfig As Dictionary(Of String, String),
                                           strName As String, cDefault As Color) As Color
        Try
            If dicConfig.ContainsKey(strName.ToUpper()) Then
                Dim intResult As Integer
                ' The value is parsed as bare hex digits with no "#" or "0x" prefix, for example
                ' "00FFFF".
                If Int32.TryParse(dicConfig(strName.ToUpper()),
                                  Globalization.NumberStyles.HexNumber, Nothing, intResult) Then
                    ' The alpha byte is always forced to FF, so every stored colour comes back
                    ' fully opaque. For example, "00FFFF" gives &H0000FFFF Or &HFF000000 =
                    ' &HFF00FFFF, which is Aqua.
                    Return Color.FromArgb(intResult Or &HFF000000)
                End If
            End If

            ' The alpha byte is masked off and the value is written as six hex digits. Aqua
            ' (&HFF00FFFF) is stored as "00FFFF", which the parse above turns back into the same
            ' colour.
            clsDbConfig.InsertValue(strName, (cDefault.ToArgb() And &HFFFFFF).ToString("X6"))
            Return cDefault
        Catch ex As Exception
            Return cDefault
        End Try
    End Function


    ''' <summary>
    ''' Gets a config value from a dictionary of config value, and inserts it if it is
    ''' missing.
    ''' </summary>
    ''' <param name="dicConfig">
    ''' The dictionary of config values.
    ''' </param>
    ''' <param name="strName">
    ''' The name of the config value to find.
    ''' </param>
    ''' <param name="tDefault">
    ''' The default value to insert into the config table if the config value was missing.
    ''' </param>
    ''' <returns>
    ''' The value for strName in dicConfig, or tDefault if it could not be found or
    ''' parsed.
    ''' </returns>
    Private Shared Function GetConfigEnum(Of T)(
    dicConfig As Dictionary(Of String, String), strName As String, tDefault As T) As T
        Try
            If dicConfig.ContainsKey(strName.ToUpper()) Then
                ' Enum.Parse is case-sensitive here. A name that doesn't match throws into the
                ' Catch, which returns tDefault without writing anything. A numeric string is
                ' accepted as the enum's underlying value.
                Return CType([Enum].Parse(GetType(T), dicConfig(strName.ToUpper())), T)
            Else
                ' The enum's name is written, for example "Basic", so the Enum.Parse above reads
                ' it back.
                clsDbConfig.InsertValue(strName, tDefault.ToString())
                Return tDefault
            End If
        Catch ex As Exception
            Return tDefault
        End Try
    End Function

#Region "Basic Config"


    Public Shared LineDisplayGreetingText As String
    Public Shared SaleCompleteForceHotCashier As Boolean
    Public Shared AskForPostcode As Boolean
    Public Shared ForceSingleMarkdown As Boolean
    Public Shared WeightDecimalPlaces As Integer
    Public Shared SiteName As String
    Public Shared Customization As String
    Public Shared TaxRate As Decimal

    Public Shared EftposPrintCustomerReceipt As Boolean
    Public Shared EftposPrintMerchantReceipt As Boolean
    Public Shared CalculateWeightFromPrice As Boolean
    Public Shared FullyCustomVariableMeasureBarcodeLogic As Boolean
    Public Shared RestrictTillOpen As Boolean
    Public Shared MarkdownBarcodeFormat As String
    Public Shared MarkdownPercentageBarcodeFormat As String
    Public Shared NoDiscountOnMarkdowns As Boolean ' Whether to allow discount item to be applied when with any markdowns, else if false will allow discount items at all times
    Public Shared NoDiscountOnKits As Boolean
    Public Shared AllowWeightOnQuantityItems As Boolean
    Public Shared EnableWeightCalcFromPrice As Boolean
    Public Shared PartialTransactionItemSaleEnabled As Boolean
    Public Shared RefundAskForReason As Boolean
    Public Shared ProductMenuUseFixWeight As Boolean ' Variable Measure Items
    Public Shared ProductMenuUseProductPrice As Boolean ' Quantity Items
    Public Shared OperatorSingleLogon As Boolean
    Public Shared CalculatePriceFromManualWeight As Boolean
    Public Shared EnableSeasonsMarkdownBarcode As Boolean

    Public Shared PaymentTypesAllowCashOut As New List(Of String)()
    Public Shared PaymentTypesKickCashDrawer As New List(Of String)()
    Public Shared RoundByLineUnitPrice As Boolean
    ' customer display
    Public Shared CustomerDisplayBorderColor As Color
    Public Shared CustomerDisplayBackColor As Color

    Public Shared ProductNotFoundAsMisc As Boolean

    Public Shared MiscProductCode As String
    Public Shared PrintCashDepositSlipOnShiftEnd As Boolean
    Public Shared ProductSearchBarcodePrefixFilter As String
    Public Shared SimplifiedManualEftpos As Boolean

    Public Shared LoyaltyAppUser As String
    Public Shared LoyaltyAppPass As String
    Public Shared LoyaltyAppPin As String

    ''' <summary>
    ''' Gets the sale mode from config.
    ''' </summary>
    Public Shared SaleMode As SaleModeEnum

    ''' <summary>
    ''' Gets the period in minutes to force another Sale Demographic capture in
    ''' <see cref="SaleModeEnum.Basic"/> mode.
    ''' </summary>
    Public Shared SaleDemographicForceCaptureInterval As Integer

#End Region

#Region "POS Config"

    Public Shared PosButtonSelectedForeColor As Color
    Public Shared PosButtonSelectedBackColor As Color
    Public Shared PosPrintReceipt As Boolean
    Public Shared PosDefaultSaleCustomerID As Long
    Public Shared PosGiftCardSource As GiftCardSource
    Public Shared PosEndShiftEnterDenominations As Boolean

    ''' <summary>
    ''' Enables the automatic generation of kit products for ad-hoc tills.
    ''' </summary>
    Public Shared EnableAutoKitting As Boolean

    ''' <summary>
    ''' Gets the <see cref="ProductBO.ProductCode"/> for the Customer Account Payment
    ''' on sales from tills owned by ad-hoc customers.
    ''' </summary>
    Public Shared DefaultSaleAccountProduct As String
    Public Shared ShowExpectedCountOnShiftEnd As Boolean
    Public Shared SecondReceiptPrintMode As SecondReceiptPrintModeEnum

#End Region

#Region "Receipt Config"

    Public Shared ReceiptMethod As ReceiptMethodEnum
    Public Shared ReceiptLayoutCamera As String
    Public Shared ReceiptLayoutCustomer As String
    Public Shared ReceiptLayoutKitchen As String
    Public Shared ReceiptLayoutOperatorChoose As Boolean

#End Region

#Region "Sync Config"

    Public Shared SyncMulticastAddress As String
    Public Shared SyncMulticastPort As Integer

#End Region

End Class


''' <summary>
''' Manages sending UDP multicast packets.
''' </summary>
Public Class MulticastManager
    Implements IDisposable

#Region "Private Classes"
    ''' <summary>
    ''' Represents the state of a multicast socket.
    ''' </summary>
    Private Class Connection
        Implements IDisposable

        Private m_iepMulticast As Net.IPEndPoint
        Private m_iepLocal As Net.IPEndPoint
        Private m_mmManager As MulticastManager

        Private m_ucClient As Net.Sockets.UdpClient
        Private m_blnDisposed As Boolean


        ''' <summary>
        ''' Gets a Connection object for each interface that supports Multicast.
        ''' </summary>
        ''' <param name="iepMulticast">
        ''' The address to listen on.
        ''' </param>
        ''' <param name="mmManager">
        ''' The MulticastManager that owns this Connection.
        ''' </param>
        ''' <returns>
        ''' The List of Connection objects.
        ''' </returns>
        Public Shared Function GetConnections(
        iepMulticast As Net.IPEndPoint, mmManager As MulticastManager) As List(Of Connection)
            ' An empty list is returned when no adapter qualifies. Send on the manager then
            ' sends nothing, and no packets are received.
            Dim lstResults As New List(Of Connection)()

            For Each netiWalk As Net.NetworkInformation.NetworkInterface _
            In Net.NetworkInformation.NetworkInterface.GetAllNetworkInterfaces()
                ' Errors on one adapter are swallowed so that the remaining adapters still get
                ' a connection.
                Try
                    If netiWalk.Supports(Net.NetworkInformation.NetworkInterfaceComponent.IPv4) AndAlso
                    netiWalk.OperationalStatus = Net.NetworkInformation.OperationalStatus.Up AndAlso
                    netiWalk.SupportsMulticast Then
                        Dim propWalk As Net.NetworkInformation.IPInterfaceProperties = netiWalk.GetIPProperties()

                        Dim iaAddress As Net.IPAddress = Nothing
                        If propWalk IsNot Nothing Then
                            ' Only the first IPv4 unicast address of each adapter is used. An
                            ' adapter with several IPv4 addresses gets one socket.
                            For Each uiaWalk As Net.NetworkInformation.UnicastIPAddressInformation In propWalk.UnicastAddresses
                                If uiaWalk.Address.AddressFamily = Net.Sockets.AddressFamily.InterNetwork Then
                                    iaAddress = uiaWalk.Address
                                    Exit For
                                End If
                            Next
                        End If

                        If iaAddress IsNot Nothing Then
                            lstResults.Add(New Connection(iepMulticast, iaAddress, mmManager))
                        End If
                    End If
                Catch
                End Try
            Next

            Return lstResults
        End Function

        Public Sub New(iepMulticast As Net.IPEndPoint, iaLocal As Net.IPAddress, mmManager As MulticastManager)
            m_iepMulticast = iepMulticast
            ' The socket binds to this adapter's address on the multicast port, so each
            ' adapter's socket receives that port's traffic separately.
            m_iepLocal = New Net.IPEndPoint(iaLocal, iepMulticast.Port)
            m_mmManager = mmManager


            m_ucClient =
                New Net.Sockets.UdpClient(Net.Sockets.AddressFamily.InterNetwork)
            Try
            ' Exclusive use is turned off and ReuseAddress is turned on before Bind. Without
            ' them, binding a second socket to the same port, from another adapter or another
            ' process, would fail.
            m_ucClient.EnableBroadcast = True
            m_ucClient.ExclusiveAddressUse = False
            m_ucClient.Client.SetSocketOption(
                Net.Sockets.SocketOptionLevel.Socket,
                Net.Sockets.SocketOptionName.ReuseAddress, True)

            ' Bind must come after the socket options, because they have no effect on an
            ' already bound socket.
            m_ucClient.Client.Bind(m_iepLocal)

            ' The group is joined on this adapter's address, so membership is per adapter
            ' rather than left to the default route.
            m_ucClient.JoinMulticastGroup(m_iepMulticast.Address, iaLocal)

            ' This starts the receive loop. Each Receive call re-arms it, and the loop runs
            ' until the client is closed.
            m_ucClient.BeginReceive(AddressOf Receive, Nothing)
            Catch
                m_ucClient.Close()
                Throw
            End Try

        End Sub


        Public Sub Send(ByVal abytData As Byte())
            Try
                ' Send failures are swallowed, so a failure on one adapter doesn't stop the
                ' manager sending on the others.
                m_ucClient.Send(abytData, abytData.Length, m_iepMulticast)

            Catch
            End Try
        End Sub


        ''' <summary>
        ''' Receive runs on a thread-pool thread. PacketReceived is therefore raised off the UI
        ''' thread, and Windows Forms handlers must marshal before touching controls.
        ''' </summary>
        Private Sub Receive(ByVal ar As IAsyncResult)
            Try
                Dim iepSource As New Net.IPEndPoint(Net.IPAddress.Any, 0)

                Dim abytData As Byte() = m_ucClient.EndReceive(ar, iepSource)

                ' Packets shorter than 16 bytes are dropped without raising an event.
                If abytData IsNot Nothing AndAlso abytData.Length >= 16 Then
                    m_mmManager.OnPacketReceived(abytData, iepSource)
                End If

            Catch
            Finally
                ' BeginReceive is re-armed even after an error, so one bad packet doesn't end
                ' the loop. After Dispose, the client is closed or set to Nothing,
                ' BeginReceive throws, and the inner Catch lets the loop end.
                Try
                    m_ucClient.BeginReceive(AddressOf Receive, Nothing)

                Catch
                End Try
            End Try
        End Sub


        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not Me.m_blnDisposed Then
                If disposing Then
                    ' Closing the client completes the pending BeginReceive. Its EndReceive
                    ' then throws, and Receive swallows that.
                    m_ucClient.Close()
                    m_ucClient = Nothing

                End If

            End If
            Me.m_blnDisposed = True
        End Sub


        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
        End Sub

    End Class
#End Region

    Public Event PacketReceived(ByVal sender As Object,
                                ByVal e As PacketReceivedEventArgs)

    ' Multicast IP End Point
    Private m_iepMulticast As Net.IPEndPoint
    Private m_lstConnections As New List(Of Connection)

    Private m_blnDisposed As Boolean


    Public Sub New(ByVal iepMulticast As Net.IPEndPoint)
        m_iepMulticast = iepMulticast
        ' Sockets are created and start receiving inside the constructor. PacketReceived can
        ' therefore fire before a caller has attached a handler, and those packets are lost.
        m_lstConnections = Connection.GetConnections(m_iepMulticast, Me)
    End Sub


    Public Sub Send(ByVal abytData As Byte())
        ' Send and Dispose lock the same list, so a send never runs over connections that are
        ' being disposed. After Dispose the list is empty, and Send does nothing.
        SyncLock m_lstConnections
            For Each cWalk As Connection In m_lstConnections
                cWalk.Send(abytData)
            Next
        End SyncLock
    End Sub


    Private Sub OnPacketReceived(ByVal abytData As Byte(),
                                 ByVal iepSource As Net.IPEndPoint)

        ' Data is the same array that EndReceive returned, passed without a copy.
        RaiseEvent PacketReceived(Me,
                                  New PacketReceivedEventArgs(abytData, iepSource))
    End Sub


    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.m_blnDisposed Then
            If disposing Then
                SyncLock m_lstConnections
                    For Each cWalk As Connection In m_lstConnections
                        cWalk.Dispose()
                    Next
                    m_lstConnections.Clear()
                End SyncLock
            End If

        End If
        ' The flag is set even when disposing is False, so a later Dispose(True) won't close
        ' the connections.
        Me.m_blnDisposed = True
    End Sub


    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
    End Sub


    Public Class PacketReceivedEventArgs
        Inherits EventArgs

        Private _Data As Byte()
        Public ReadOnly Property Data() As Byte()
            Get
                Return _Data
            End Get
        End Property

        Private _Source As Net.IPEndPoint
        Public ReadOnly Property Source() As Net.IPEndPoint
            Get
                Return _Source
            End Get
        End Property


        Public Sub New(ByVal abytData As Byte(),
                       ByVal iepSource As Net.IPEndPoint)

            _Data = abytData
            _Source = iepSource
        End Sub

    End Class


End Class
