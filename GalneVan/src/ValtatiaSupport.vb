Public Class ValtatiaSupport


    ''' <summary>
    ''' Navigates to the Valtatia support ticketing web page
    ''' </summary>
    Public Shared Sub GoSupportTicket()
        ' Opens the support page through the shell, normally in the default browser.
        Process.Start("https://valtatia.atlassian.net/servicedesk/customer/portals")
    End Sub

End Class
