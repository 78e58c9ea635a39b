Imports System.IO

Namespace Logging
    ''' <summary>Writes entries to a file per day, named baseName_yyyyMMdd.log, in the given folder.</summary>
    Public Class FileLogListener
        Inherits LogListenerBase
        Implements IDisposable

        Private ReadOnly m_strFolder As String
        Private ReadOnly m_strBaseName As String
        ''' <summary>
        ''' Guards the writer and the current path, because Log calls WriteLog without a lock and
        ''' several threads may write or swap files at once.
        ''' </summary>
        Private ReadOnly m_objLock As New Object
        Private m_swWriter As StreamWriter
        ''' <summary>
        ''' The path the open writer points at; comparing it with FilePath on each write shows when
        ''' the day has changed.
        ''' </summary>
        Private m_strCurrentPath As String

        Public Sub New(minLevel As LogLevel, folder As String, baseName As String)
            MyBase.New(minLevel)
            m_strFolder = folder
            m_strBaseName = baseName
        End Sub

        ''' <summary>The file that entries written now go to.</summary>
        Public ReadOnly Property FilePath As String
            Get
                Return Path.Combine(m_strFolder, m_strBaseName & "_" & DateTime.Now.ToString("yyyyMMdd") & ".log")
            End Get
        End Property

        Public Overrides Sub WriteLog(entry As LogEntry)
            SyncLock m_objLock
                Dim strPath As String = FilePath
                ' A file is opened on the first write, and again whenever the date in FilePath
                ' moves on, so the first entry after midnight starts the next day's file.
                If m_swWriter Is Nothing OrElse strPath <> m_strCurrentPath Then
                    If m_swWriter IsNot Nothing Then m_swWriter.Dispose()
                    Directory.CreateDirectory(m_strFolder)
                    ' Append keeps the entries of earlier runs on the same day,
                    ' FileShare.ReadWrite lets others open the file while it is held, and
                    ' AutoFlush sends each line to the file without waiting for Dispose.
                    m_swWriter = New StreamWriter(New FileStream(strPath, FileMode.Append, FileAccess.Write, FileShare.ReadWrite)) With {.AutoFlush = True}
                    m_strCurrentPath = strPath
                End If
                m_swWriter.WriteLine(entry.ToString())
            End SyncLock
        End Sub

        ''' <summary>
        ''' After Dispose, a later WriteLog opens the file again, because a writer of Nothing is
        ''' handled like a first write.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            SyncLock m_objLock
                If m_swWriter IsNot Nothing Then m_swWriter.Dispose()
                m_swWriter = Nothing
            End SyncLock
        End Sub
    End Class
End Namespace
