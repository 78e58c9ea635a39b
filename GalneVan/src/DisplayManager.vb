' Owns the staff form and the optional customer form, places them on the monitors and rebuilds
' that layout when the full-screen or second-screen setting changes. Initialize must run once
' settings are loaded: it caches both settings, calls ReconfigureScreens and subscribes to
' config-change messages, whose handler reruns ReconfigureScreens only when a cached value
' differs. Closing the staff form closes the customer form and exits the application, while
' closing the customer form only drops it. Dispose unhooks the message handler and tears down both
' forms.
Imports Valtatia.Logging

Public Class DisplayManager
    Implements IDisposable
    ''' <summary>
    ''' Makes Dispose run Destructor at most once.
    ''' </summary>
    Private m_blnDisposed As Boolean

    ''' <summary>
    ''' Both forms are created by ReconfigureScreens and set to Nothing once closed or disposed.
    ''' </summary>
    Private m_frmPrimary As frmPrimary
    Private m_frmSecondary As frmSecondary

    Public Property PrimaryScreen As Screen
    Public Property SecondaryScreen As Screen

    ''' <summary>
    ''' Cached copies of the two settings, compared on each config change so that unrelated setting
    ''' changes do not rebuild the screens.
    ''' </summary>
    Private m_blnFullScreen As Boolean
    Private m_semDisplaySecondaryMode As clsSettings.ScreenEnableMode

    ReadOnly Property PrimaryForm As frmPrimary
        Get
            Return m_frmPrimary
        End Get
    End Property

    ReadOnly Property SecondaryForm As frmSecondary
        Get
            Return m_frmSecondary
        End Get
    End Property

    ''' <summary>
    ''' g_objDisplayManager is made before the settings are loaded, so the screens are set up only
    ''' here, once the front end starts.
    ''' </summary>
    Public Sub Initialize()
        Using oTImer As New TraceObject
            m_blnFullScreen = Settings.FullScreen
            m_semDisplaySecondaryMode = Settings.DisplaySecondaryMode

            ReconfigureScreens()

            AddHandler ApplicationMessager.AppConfigChanged, AddressOf EventHandlerAppConfigChanged
        End Using
    End Sub

    ''' <summary>
    ''' The FormClosed handlers are removed before Close so that tearing down here does not reach
    ''' PrimaryFormClosed and its Application.Exit. Each form has its own Try, so a failure with the
    ''' customer form still lets the staff form be disposed.
    ''' </summary>
    Private Sub Destructor()
        Using oTImer As New TraceObject

            RemoveHandler ApplicationMessager.AppConfigChanged, AddressOf EventHandlerAppConfigChanged

            Try
                If m_frmSecondary IsNot Nothing Then
                    RemoveHandler m_frmSecondary.FormClosed, AddressOf SecondaryFormClosed
                    m_frmSecondary.Hide()
                    m_frmSecondary.Close()
                    m_frmSecondary.Dispose()
                    m_frmSecondary = Nothing
                End If
            Catch ex As Exception
                oTImer.Exception(ex)
            End Try

            Try
                If m_frmPrimary IsNot Nothing Then
                    RemoveHandler m_frmPrimary.FormClosed, AddressOf PrimaryFormClosed
                    m_frmPrimary.Hide()
                    m_frmPrimary.Close()
                    m_frmPrimary.Dispose()
                    m_frmPrimary = Nothing
                End If
            Catch ex As Exception
                oTImer.Exception(ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Without a customer form this does nothing.
    ''' </summary>
    Public Sub StartAdverts()
        If m_frmSecondary IsNot Nothing Then
            m_frmSecondary.StartAdverts()
        End If
    End Sub

    Public Sub ShowPrimaryForm(frmPrimaryForm As SaleFormBase)
        Using oTImer As New TraceObject
            ' Before Initialize has created the staff form the request is ignored.
            If m_frmPrimary IsNot Nothing Then m_frmPrimary.SetDispalyedForm(frmPrimaryForm)
        End Using
    End Sub

    Public Sub ShowSecondaryForm(frmSecondaryForm As Form)
        Using oTImer As New TraceObject
            If m_frmSecondary IsNot Nothing Then m_frmSecondary.SetDispalyedForm(frmSecondaryForm)
        End Using
    End Sub

    Public Sub UpdateStatusDisplay()
        Using oTImer As New TraceObject
            ' Unlike the Show methods there is no null check: this needs the staff form to exist,
            ' that is after Initialize and before the staff form is closed.
            m_frmPrimary.UpdateStatusDisplay()
        End Using
    End Sub

    Public Sub LockScreen()
        Using oTImer As New TraceObject
            ' Same precondition as UpdateStatusDisplay; UnlockScreen below has it too.
            m_frmPrimary.LockForm()
        End Using
    End Sub

    Public Sub UnlockScreen()
        Using oTImer As New TraceObject
            m_frmPrimary.UnlockForm()
        End Using
    End Sub

    Private Sub EventHandlerAppConfigChanged()
        Using oTImer As New TraceObject
            ' Only these two settings affect the layout, so other config changes leave the forms
            ' alone.
            If m_blnFullScreen <> Settings.FullScreen OrElse m_semDisplaySecondaryMode <> Settings.DisplaySecondaryMode Then
                m_blnFullScreen = Settings.FullScreen
                m_semDisplaySecondaryMode = Settings.DisplaySecondaryMode

                ReconfigureScreens()
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Runs in three phases (find screens, create or remove forms, show them), each logging its own
    ''' step and rethrowing. Existing forms are reused, so it can be called again on every relevant
    ''' setting change.
    ''' </summary>
    Private Sub ReconfigureScreens()

        Using oTImer As New TraceObject
            Try
                'Factor Screen 
                PrimaryScreen = Screen.PrimaryScreen
                ' Reset first so a monitor that has gone away is not kept. The first non-primary
                ' screen in AllScreens order wins; with three monitors the third is never used.
                SecondaryScreen = Nothing
                For Each scrMonitor As Screen In System.Windows.Forms.Screen.AllScreens
                    If Not scrMonitor.Primary Then
                        SecondaryScreen = scrMonitor
                        Exit For
                    End If
                Next

            Catch ex As Exception
                oTImer.Exception(ex, "Finding screens")
                Throw
            End Try

            Try
                If m_frmPrimary Is Nothing Then
                    m_frmPrimary = New frmPrimary()
                    AddHandler m_frmPrimary.FormClosed, AddressOf PrimaryFormClosed
                End If

                ' Automatic follows whether a second monitor exists, Enabled creates the customer
                ' form even with one monitor, and Disabled removes it. The handler is removed
                ' before Close so SecondaryFormClosed does not run for a form this code disposes
                ' itself.
                Select Case Settings.DisplaySecondaryMode
                    Case clsSettings.ScreenEnableMode.Automatic
                        If SecondaryScreen IsNot Nothing Then
                            If m_frmSecondary Is Nothing Then
                                m_frmSecondary = New frmSecondary()
                                AddHandler m_frmSecondary.FormClosed, AddressOf SecondaryFormClosed
                            End If
                        Else
                            If m_frmSecondary IsNot Nothing Then
                                RemoveHandler m_frmSecondary.FormClosed, AddressOf SecondaryFormClosed
                                m_frmSecondary.Close()
                                m_frmSecondary.Dispose()
                                m_frmSecondary = Nothing
                            End If
                        End If

                    Case clsSettings.ScreenEnableMode.Enabled
                        If m_frmSecondary Is Nothing Then
                            m_frmSecondary = New frmSecondary()
                            AddHandler m_frmSecondary.FormClosed, AddressOf SecondaryFormClosed
                        End If

                    Case clsSettings.ScreenEnableMode.Disabled
                        If m_frmSecondary IsNot Nothing Then
                            RemoveHandler m_frmSecondary.FormClosed, AddressOf SecondaryFormClosed
                            m_frmSecondary.Close()
                            m_frmSecondary.Dispose()
                            m_frmSecondary = Nothing
                        End If
                End Select
            Catch ex As Exception
                oTImer.Exception(ex, "Creating forms")
                Throw
            End Try

            Try
                m_frmPrimary.Show()
                If m_frmSecondary IsNot Nothing Then
                    ' The customer form's handle is made before Show: its Load turns ShowInTaskbar on, and under
                    ' Mono a window recreated inside its first creation is left with no handle for the advert
                    ' thread to Invoke on.
                    Dim hSecondary As IntPtr = m_frmSecondary.Handle
                    m_frmSecondary.Show()
                End If

            Catch ex As Exception
                oTImer.Exception(ex, "Showing screens")
                Throw 'This is fatal
            End Try


            ' In Enabled mode with a single monitor, SecondaryScreen is Nothing here, the same
            ' value the windowed branch passes.
            If Settings.FullScreen Then
                m_frmPrimary.FullScreen = PrimaryScreen
                If m_frmSecondary IsNot Nothing Then
                    m_frmSecondary.FullScreen = SecondaryScreen
                End If
            Else
                m_frmPrimary.FullScreen = Nothing
                If m_frmSecondary IsNot Nothing Then
                    m_frmSecondary.FullScreen = Nothing
                End If
            End If

            ' CObj boxes the nullable width and height, so a missing screen yields Nothing and the
            ' If falls back to "N/A".
            Log.LogInfo(String.Format("Primary screen: {0} x {1}", If(CObj(PrimaryScreen?.Bounds.Width), "N/A"), If(CObj(PrimaryScreen?.Bounds.Height), "N/A")))
            Log.LogInfo(String.Format("Secondary screen: {0} x {1}", If(CObj(SecondaryScreen?.Bounds.Width), "N/A"), If(CObj(SecondaryScreen?.Bounds.Height), "N/A")))
        End Using
    End Sub

    ''' <summary>
    ''' The staff form is the main window: closing it closes the customer form (whose own handler
    ''' disposes it), disposes the staff form and ends the application.
    ''' </summary>
    Private Sub PrimaryFormClosed(sender As Object, e As FormClosedEventArgs)
        Using oTImer As New TraceObject
            If m_frmSecondary IsNot Nothing Then
                m_frmSecondary.Close()
            End If
            If m_frmPrimary IsNot Nothing Then
                RemoveHandler m_frmPrimary.FormClosed, AddressOf PrimaryFormClosed
                m_frmPrimary.Dispose()
                m_frmPrimary = Nothing
            End If
            Application.Exit()
        End Using
    End Sub

    ''' <summary>
    ''' Dropping the reference lets a later ReconfigureScreens create a fresh customer form, and
    ''' makes StartAdverts and ShowSecondaryForm skip it meanwhile.
    ''' </summary>
    Private Sub SecondaryFormClosed(sender As Object, e As FormClosedEventArgs)
        Using oTImer As New TraceObject
            If m_frmSecondary IsNot Nothing Then
                RemoveHandler m_frmSecondary.FormClosed, AddressOf SecondaryFormClosed
                m_frmSecondary.Dispose()
                m_frmSecondary = Nothing
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Keeps a form inside the working area of the screen that the staff form is on (the primary
    ''' screen before it exists): a larger form is shrunk to it, and a form that sticks out is
    ''' moved back in.
    ''' </summary>
    Public Sub CheckFormBounds(frmForm As Form)
        ' The screen is looked up from the staff form's current position, so the area follows that
        ' form if it is moved to another monitor.
        Dim rctArea As Rectangle = If(m_frmPrimary IsNot Nothing, Screen.FromControl(m_frmPrimary), Screen.PrimaryScreen).WorkingArea
        Dim rctForm As Rectangle = frmForm.Bounds

        ' Size is clamped first so the position clamp below always has room. Example: working area
        ' 0,0 to 1920x1040, form at X=1500 with width 600 gives X = Max(0, Min(1500, 1920-600)) =
        ' 1320; a form 2500 wide is cut to 1920 and placed at X=0.
        rctForm.Width = Math.Min(rctForm.Width, rctArea.Width)
        rctForm.Height = Math.Min(rctForm.Height, rctArea.Height)
        rctForm.X = Math.Max(rctArea.Left, Math.Min(rctForm.X, rctArea.Right - rctForm.Width))
        rctForm.Y = Math.Max(rctArea.Top, Math.Min(rctForm.Y, rctArea.Bottom - rctForm.Height))

        ' Bounds are only assigned when something changed, so a form already inside is not moved
        ' or resized.
        If rctForm <> frmForm.Bounds Then frmForm.Bounds = rctForm
    End Sub

#Region " IDisposable Support "
    Public Sub Dispose() Implements IDisposable.Dispose
        ' A second call does nothing, because the flag is set after the first teardown.
        If Not Me.m_blnDisposed Then
            Destructor()
            GC.SuppressFinalize(Me)
            Me.m_blnDisposed = True
        End If
    End Sub
#End Region
End Class
