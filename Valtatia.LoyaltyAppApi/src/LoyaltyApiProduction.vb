Imports System.Runtime.InteropServices

<ClassInterface(ClassInterfaceType.None)>
Public Class LoyaltyApiProduction
    Inherits LoyaltyApiBase
    ''' <summary>
    ''' The environment variable LOYALTYAPP_BASE_URI, when set, points the client at another server (e.g. a local stand-in).
    ''' </summary>
    Protected Overrides ReadOnly Property BaseUri As String
        Get
            Return If(Environment.GetEnvironmentVariable("LOYALTYAPP_BASE_URI"), "https://app.rewards-service.example/")
        End Get
    End Property
End Class
