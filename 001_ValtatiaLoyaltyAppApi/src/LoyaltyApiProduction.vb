Imports System.Runtime.InteropServices

<ClassInterface(ClassInterfaceType.None)>
Public Class LoyaltyApiProduction
    Inherits LoyaltyApiBase
    Protected Overrides ReadOnly Property BaseUri As String
        Get
            Return "https://app.rewards-service.example/"
        End Get
    End Property
End Class
