Imports System.ComponentModel
Imports System.Data.SqlClient

''' <summary>
''' Logs the operator off the sale screen after the operator's idle time (g_tsOperatorExpiry) and,
''' with OperatorSingleLogon, when the operator is no longer logged in on this till (checked every
''' ExpiryLoginCheck), as boutique mode's login timer does. While any handle from
''' AcquireDisableHandle is held (a dialog is open) the idle time does not run out; ResetTimer
''' marks activity.
''' </summary>
Public Class TimeoutManager
    Inherits Component

    Private WithEvents m_timTick As New Timer With {.Interval = 1000}
    Private m_dtLastActivityUtc As DateTime = DateTime.UtcNow
    Private m_dtLastLoginCheckUtc As DateTime = DateTime.UtcNow
    Private m_intDisableCount As Integer

    Public Sub New()
        m_timTick.Enabled = Not (LicenseManager.UsageMode = LicenseUsageMode.Designtime)
    End Sub

    <DefaultValue(True)>
    Public Property Enabled As Boolean
        Get
            Return m_timTick.Enabled
        End Get
        Set(value As Boolean)
            m_timTick.Enabled = value
        End Set
    End Property

    Public Property ExpiryLoginCheck As TimeSpan = TimeSpan.FromMinutes(1)

    Public Sub ResetTimer()
        m_dtLastActivityUtc = DateTime.UtcNow
    End Sub

    ''' <summary>
    ''' Stops the idle time running out until the returned handle is disposed; the idle time then
    ''' starts again.
    ''' </summary>
    Public Function AcquireDisableHandle() As IDisposable
        m_intDisableCount += 1
        Return New DisableHandle(Me)
    End Function

    Private Sub Release()
        m_intDisableCount -= 1
        ResetTimer()
    End Sub

    Private Sub m_timTick_Tick(sender As Object, e As EventArgs) Handles m_timTick.Tick
        If Config.OperatorSingleLogon AndAlso m_dtLastLoginCheckUtc + ExpiryLoginCheck < DateTime.UtcNow Then
            m_dtLastLoginCheckUtc = DateTime.UtcNow
            Dim blnIsLoggedIn As Boolean
            Using scConnection As New SqlConnection(g_strConnectionString)
                scConnection.Open()
                blnIsLoggedIn = DbPcsOperatorLoggedIn.UpdateOperatorLoggedIn(g_intOperatorCode, Settings.TerminalName, scConnection)
                scConnection.Close()
            End Using
            If Not blnIsLoggedIn Then
                LogOut()
                Exit Sub
            End If
        End If

        If g_blnOperatorExpiryEnabled AndAlso m_intDisableCount = 0 AndAlso (m_dtLastActivityUtc + g_tsOperatorExpiry) < DateTime.UtcNow Then LogOut()
    End Sub

    Private Sub LogOut()
        m_timTick.Enabled = False
        BusinessLogic.OperatorLogout()
        g_objDisplayManager.ShowPrimaryForm(New frmSaleLogin)
    End Sub

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing Then m_timTick.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    Private Class DisableHandle
        Implements IDisposable

        Private m_tmOwner As TimeoutManager

        Public Sub New(tmOwner As TimeoutManager)
            m_tmOwner = tmOwner
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            If m_tmOwner IsNot Nothing Then m_tmOwner.Release()
            m_tmOwner = Nothing
        End Sub
    End Class
End Class
