' Supplies the staging server address to LoyaltyApiBase through the BaseUri override.
Imports System.Runtime.InteropServices

<ClassInterface(ClassInterfaceType.None)>
Public Class LoyaltyApiStaging
    Inherits LoyaltyApiBase
    Protected Overrides ReadOnly Property BaseUri As String
        Get
            ' Fixed; unlike production, no environment variable can redirect this address.
            Return "https://staging.rewards-service.example/"
        End Get
    End Property
End Class
