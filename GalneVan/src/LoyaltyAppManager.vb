' Keeps one shared loyalty API client with an open session, plus a cached store balance, for the
' whole process. Initialize reads the credentials from Config, creates the client once, tries to
' open a session, and starts a timer that refreshes the balance at once and then every 300
' seconds. Pay, CheckStatus and Cancel first ensure a session through RefreshSession and then call
' the client under one mutex; Earn does this only when the cached balance covers the amount, and
' it always forces a balance refresh. The timer callback notices changed credentials, flags them
' so the next RefreshSession reopens the session, and stores the balance under a separate lock.
Imports System.Threading
Imports Valtatia.LoyaltyAppApi

Public NotInheritable Class LoyaltyAppManager
    Private Const CHECK_TIMER_SECONDS As Integer = 300

    Private Shared ms_labLoyaltyApp As LoyaltyApiBase
    ''' <summary>
    ''' Guards only ms_decBalanceDollars, so BalanceDollars readers never wait on the mutex that is
    ''' held during service calls.
    ''' </summary>
    Private Shared ms_objSyncRoot As New Object
    Private Shared ms_strUser As String
    Private Shared ms_strPass As String
    Private Shared ms_strPin As String
    ''' <summary>
    ''' Set whenever credentials are (re)loaded. RefreshSession then closes and reopens the session
    ''' and clears the flag.
    ''' </summary>
    Private Shared ms_blnRefreshCredentials As Boolean
    ''' <summary>
    ''' Serializes every use of the client and the credential fields across caller threads and timer
    ''' callbacks.
    ''' </summary>
    Private Shared ms_mAccessMutex As New Mutex()

    Private Shared ms_tTimer As Threading.Timer
    Private Shared ms_decBalanceDollars As Decimal

    Public Shared ReadOnly Property BalanceDollars As Decimal
        Get
            SyncLock ms_objSyncRoot
                Return ms_decBalanceDollars
            End SyncLock
        End Get
    End Property

    ''' <summary>
    ''' Reads Config directly, so it can disagree with the cached credentials until the timer next
    ''' runs.
    ''' </summary>
    Public Shared ReadOnly Property LoyaltyappEnabled As Boolean
        Get
            Return (Not String.IsNullOrEmpty(Config.LoyaltyAppUser)) AndAlso _
                    (Not String.IsNullOrEmpty(Config.LoyaltyAppPass)) AndAlso _
                    (Not String.IsNullOrEmpty(Config.LoyaltyAppPin))
        End Get
    End Property

    Private Sub New()

    End Sub

    ''' <summary>
    ''' Must run before Earn, Pay, CheckStatus or Cancel, which use the client and the timer. A
    ''' repeat call rereads credentials and forces a reopen but keeps the existing client and timer.
    ''' After Shutdown, the client is Nothing, so a new one is created. A failed session open is
    ''' ignored here and retried by later calls.
    ''' </summary>
    Public Shared Sub Initialize()
        'retrieve settings
        ms_strUser = Config.LoyaltyAppUser
        ms_strPass = Config.LoyaltyAppPass
        ms_strPin = Config.LoyaltyAppPin
        ms_blnRefreshCredentials = True

        'create object instance
        If ms_labLoyaltyApp Is Nothing Then
            ms_labLoyaltyApp = New LoyaltyApiProduction()
            ms_labLoyaltyApp.DeviceUid = Settings.LoyaltyAppDeviceGuid
            ' This 5000 ms default is replaced by Config.LoyaltyAppEarnTimeout whenever
            ' RefreshSession reopens with that option enabled.
            ms_labLoyaltyApp.TimeoutMS = 5000
        End If

        'open our session
        Try
            RefreshSession()
        Catch

        End Try

        'create timer
        If ms_tTimer Is Nothing Then
            ' A due time of zero runs the first balance refresh right away on a thread pool
            ' thread.
            ms_tTimer = New Threading.Timer(AddressOf RefreshPointsTimerExpire, Nothing, TimeSpan.Zero, TimeSpan.FromSeconds(CHECK_TIMER_SECONDS))
        End If
    End Sub

    Public Shared Sub Shutdown()
        'destroy timer
        Try
            If Not ms_tTimer Is Nothing Then
                ms_tTimer.Dispose()
                ms_tTimer = Nothing
            End If
        Catch

        End Try

        'close Loyalty App session
        ms_mAccessMutex.WaitOne()
        Try
            If ms_labLoyaltyApp.IsSessionOpen Then
                ms_labLoyaltyApp.CloseSession()
            End If
        Catch

        Finally
            ' Cleared even when closing fails, so a later Initialize builds a fresh client.
            ms_labLoyaltyApp = Nothing
            ms_mAccessMutex.ReleaseMutex()
        End Try
    End Sub

    Public Shared Function HasEnough(ByVal decDollarAmount As Decimal) As Boolean
        ' Compares against the balance cached by the last timer run, not a live value.
        Return BalanceDollars >= decDollarAmount
    End Function

    ''' <summary>
    ''' Returns Nothing without contacting the service when the cached balance is short; for
    ''' example, 10 against a balance of 7.5 gives Nothing. The refresh is triggered in both cases.
    ''' </summary>
    Public Shared Function Earn(ByVal decDollarAmount As Decimal) As Transaction
        Dim tTransaction As Transaction = Nothing

        'open our session
        If HasEnough(decDollarAmount) Then
            RefreshSession()

            'attempt to earn points for the cash amount
            tTransaction = PerformEarn(decDollarAmount)
        End If

        'trigger global points update
        TriggerPointsRefresh()

        Return tTransaction
    End Function

    Public Shared Function Pay(ByVal decAmount As Decimal) As Transaction
        'open our session
        RefreshSession()

        'attempt to purchase items with points
        Return PerformPay(decAmount)
    End Function

    Public Shared Function CheckStatus(ByVal tTransaction As Transaction) As TransactionStatusEnum
        'open our session
        RefreshSession()

        'query the transaction status
        Return PerformCheckStatus(tTransaction)
    End Function

    Public Shared Sub Cancel(ByVal tTransaction As Transaction)
        'open our session
        RefreshSession()

        'cancel the transaction
        PerformCancel(tTransaction)
    End Sub

#Region "Helper Methods"

    Private Shared Function PerformEarn(ByVal decDollarAmount As Decimal) As Transaction
        Dim tTransaction As Transaction = Nothing

        ' Each helper holds the mutex for one client call only, and releases it in Finally so an
        ' exception cannot leave the mutex owned.
        ms_mAccessMutex.WaitOne()
        Try
            tTransaction = ms_labLoyaltyApp.BeginPayWithCash(decDollarAmount)
        Finally
            ms_mAccessMutex.ReleaseMutex()
        End Try

        Return tTransaction
    End Function

    Private Shared Function PerformPay(ByVal decAmount As Decimal) As Transaction
        Dim tTransaction As Transaction = Nothing

        ms_mAccessMutex.WaitOne()
        Try
            tTransaction = ms_labLoyaltyApp.BeginPayWithPoints(decAmount)
        Finally
            ms_mAccessMutex.ReleaseMutex()
        End Try

        Return tTransaction
    End Function

    Private Shared Function PerformCheckStatus(ByVal tTransaction As Transaction) As TransactionStatusEnum
        'query for status
        ms_mAccessMutex.WaitOne()
        Try
            Return ms_labLoyaltyApp.GetTransactionStaus(tTransaction)
        Finally
            ms_mAccessMutex.ReleaseMutex()
        End Try
    End Function

    Private Shared Sub PerformCancel(ByVal tTransaction As Transaction)
        'cancel the transaction
        ms_mAccessMutex.WaitOne()
        Try
            ms_labLoyaltyApp.CancelTransaction(tTransaction.TransactionID)
        Finally
            ms_mAccessMutex.ReleaseMutex()
        End Try
    End Sub

    Private Shared Sub TriggerPointsRefresh()
        ' Change restarts the schedule, so the callback runs now and then every 300 seconds again.
        ' The timer must exist, as it does between Initialize and Shutdown.
        ms_tTimer.Change(TimeSpan.Zero, TimeSpan.FromSeconds(CHECK_TIMER_SECONDS))
    End Sub

    Private Shared Sub RefreshSession()
        ' When any credential is missing from Config, nothing is opened and the client call that
        ' follows runs without a session attempt.
        If LoyaltyappEnabled Then
            ms_mAccessMutex.WaitOne()
            Try
                'check if we need to update credentials
                If ms_blnRefreshCredentials Then
                    'update timeout
                    If Config.LoyaltyAppEnableTimeout Then
                        ' The timeout only changes here, when credentials are being refreshed.
                        ms_labLoyaltyApp.TimeoutMS = Config.LoyaltyAppEarnTimeout
                    End If

                    'close the old session before opening a new one
                    Try
                        If ms_labLoyaltyApp.IsSessionOpen Then
                            ms_labLoyaltyApp.CloseSession()
                        End If
                    Catch

                    End Try

                    ms_labLoyaltyApp.OpenSession(ms_strUser, ms_strPass, ms_strPin)
                    ' If OpenSession throws, this line is skipped and the flag stays True, so the
                    ' next call retries the full close and reopen.
                    ms_blnRefreshCredentials = False
                End If

                'check if session is open
                If Not ms_labLoyaltyApp.IsSessionOpen Then
                    ms_labLoyaltyApp.OpenSession(ms_strUser, ms_strPass, ms_strPin)
                End If
            Finally
                ms_mAccessMutex.ReleaseMutex()
            End Try
        End If
    End Sub

    Private Shared Sub RefreshPointsTimerExpire(ByVal state As Object)
        ' Runs on a thread pool thread. Every exception is caught below, so the timer keeps firing
        ' after a failure.
        ms_mAccessMutex.WaitOne()
        Try
            'compare if credentials have changed
            If Not Object.Equals(ms_strUser, Config.LoyaltyAppUser) OrElse _
                    Not Object.Equals(ms_strPass, Config.LoyaltyAppPass) OrElse _
                    Not Object.Equals(ms_strPin, Config.LoyaltyAppPin) Then

                'store the new credentials
                ms_strUser = Config.LoyaltyAppUser
                ms_strPass = Config.LoyaltyAppPass
                ms_strPin = Config.LoyaltyAppPin
                ms_blnRefreshCredentials = True
            End If

            'check that we can open session
            If Not String.IsNullOrEmpty(ms_strUser) AndAlso _
                    Not String.IsNullOrEmpty(ms_strPass) AndAlso _
                    Not String.IsNullOrEmpty(ms_strPin) Then

                'refresh session
                Try
                    ' On these two exception types the session is reopened, but the balance update
                    ' is not retried, so the balance below uses whatever StoreBalance the client
                    ' holds. Any other exception skips the balance update entirely.
                    ms_labLoyaltyApp.UpdateStoreBalance()
                Catch ex As InvalidOperationException
                    ms_labLoyaltyApp.OpenSession(ms_strUser, ms_strPass, ms_strPin)
                Catch ex As LoyaltyException
                    ms_labLoyaltyApp.OpenSession(ms_strUser, ms_strPass, ms_strPin)
                End Try

                SyncLock ms_objSyncRoot
                    ' For example, a StoreBalance of 2500 with a StoreMultiplier of 4 gives 2500 ×
                    ' 4 / 100 = 100 dollars.
                    ms_decBalanceDollars = ms_labLoyaltyApp.StoreBalance * ms_labLoyaltyApp.StoreMultiplier / 100
                End SyncLock
            End If
        Catch ex As Exception
            'don't terminate the application
        Finally
            ms_mAccessMutex.ReleaseMutex()
        End Try
    End Sub

#End Region
End Class
