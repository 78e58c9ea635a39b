''' <summary>
''' Settings of the till that are read from the database rather than settings.xml: the kitchen
''' (product) printers, loaded from [PosPrinter] on first use and again after a configuration
''' change.
''' </summary>
Public Class PosConfig

    Public Class PosConfigSettings
        Private m_lstProductPrinters As List(Of ProductPrinter)

        Public ReadOnly Property ProductPrinters As List(Of ProductPrinter)
            Get
                If m_lstProductPrinters Is Nothing Then m_lstProductPrinters = ProductPrinter.LoadPrinters()
                Return m_lstProductPrinters
            End Get
        End Property

        Friend Sub Reset()
            m_lstProductPrinters = Nothing
        End Sub
    End Class

    Public ReadOnly Property Settings As New PosConfigSettings

    Public Sub New()
        AddHandler ApplicationMessager.AppConfigChanged, AddressOf Settings.Reset
    End Sub
End Class

Module modPosConfig
    Public ReadOnly g_objPosConfig As New PosConfig
End Module
