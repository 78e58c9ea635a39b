Imports System.Drawing
Imports System.Windows.Forms

Namespace Logging
    ''' <summary>A window that shows the entries as they are written, newest first (the till's debug log window).</summary>
    Public Class FormLogListener
        Inherits LogListenerBase

        Private Const MAX_LINES As Integer = 1000
        Private m_frmWindow As Form
        Private m_lbLines As ListBox
        Private ReadOnly m_lstPending As New List(Of String)

        Public Event Closed As EventHandler

        Public Sub New()
            MyBase.New(LogLevel.Debug)
        End Sub

        Public ReadOnly Property IsVisible As Boolean
            Get
                Return m_frmWindow IsNot Nothing AndAlso Not m_frmWindow.IsDisposed AndAlso m_frmWindow.Visible
            End Get
        End Property

        Public Sub Show()
            If m_frmWindow Is Nothing OrElse m_frmWindow.IsDisposed Then
                m_frmWindow = New Form With {.Text = "Log", .Size = New Size(800, 400), .ShowInTaskbar = False}
                m_lbLines = New ListBox With {.Dock = DockStyle.Fill, .HorizontalScrollbar = True, .IntegralHeight = False}
                m_frmWindow.Controls.Add(m_lbLines)
                AddHandler m_frmWindow.FormClosing, AddressOf Window_FormClosing
                SyncLock m_lstPending
                    m_lbLines.Items.AddRange(Enumerable.Reverse(m_lstPending).ToArray())
                End SyncLock
            End If
            m_frmWindow.Show()
        End Sub

        Public Sub Hide()
            If m_frmWindow IsNot Nothing AndAlso Not m_frmWindow.IsDisposed Then m_frmWindow.Hide()
        End Sub

        Private Sub Window_FormClosing(sender As Object, e As FormClosingEventArgs)
            ' Closing only hides the window, so the lines it holds stay for the next Show.
            If e.CloseReason = CloseReason.UserClosing Then
                e.Cancel = True
                m_frmWindow.Hide()
            End If
            RaiseEvent Closed(Me, EventArgs.Empty)
        End Sub

        Public Overrides Sub WriteLog(entry As LogEntry)
            Dim strLine As String = entry.ToString()
            SyncLock m_lstPending
                m_lstPending.Add(strLine)
                If m_lstPending.Count > MAX_LINES Then m_lstPending.RemoveAt(0)
            End SyncLock
            Dim lb As ListBox = m_lbLines
            If lb Is Nothing OrElse lb.IsDisposed OrElse Not lb.IsHandleCreated Then Return
            ' The newest line goes on top, so the list never has to scroll to show it: under Mono a
            ' scroll waits for an X event that the simulator's UI thread can take first, and hangs.
            lb.BeginInvoke(New Action(Sub()
                                          lb.Items.Insert(0, strLine)
                                          If lb.Items.Count > MAX_LINES Then lb.Items.RemoveAt(MAX_LINES)
                                      End Sub))
        End Sub
    End Class
End Namespace
