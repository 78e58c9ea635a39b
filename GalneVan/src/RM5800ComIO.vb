' Wraps a serial port opened through Win32 CreateFile for blocking, synchronous byte reads and
' writes. The constructor first takes a per-port mutex from a shared table keyed by lower-cased
' port name. A second instance for the same port in this process therefore blocks until the first
' is disposed, and only then is the device opened exclusively. Write, Read and Flush act on that
' handle and do nothing when it is invalid. Write turns Win32 failures into exceptions through
' ThrowExceptionForFail, which adds the system message text. Dispose closes the handle and
' releases the mutex.
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Threading
Imports Microsoft.Win32.SafeHandles

Public Class RM5800ComIO
    Implements IDisposable

    ' ** COM port interaction

#Region "Interop declarations"
    Private Const GENERIC_READ As UInt32 = &H80000000UI
    Private Const GENERIC_WRITE As UInt32 = &H40000000UI
    Private Const OPEN_EXISTING As UInt32 = 3UI
    ''' <summary>
    ''' Asks the system to open the port without intermediate caching, so data goes directly to the
    ''' driver.
    ''' </summary>
    Private Const FILE_FLAG_NO_BUFFERING As UInt32 = &H20000000UI

    <DllImport("kernel32.dll", CharSet:=CharSet.Ansi, CallingConvention:=CallingConvention.StdCall, SetLastError:=True)>
    Private Shared Function CreateFile(ByVal lpFileName As String,
                                       ByVal dwDesiredAccess As UInt32,
                                       ByVal dwShareMode As UInt32,
                                       ByVal securityAttrs As IntPtr,
                                       ByVal dwCreationDisposition As UInt32,
                                       ByVal dwFlagsAndAttributes As UInt32,
                                       ByVal hTemplateFile As IntPtr) As SafeFileHandle
    End Function

    <DllImport("kernel32.dll", CharSet:=CharSet.Ansi, CallingConvention:=CallingConvention.StdCall, SetLastError:=True)>
    Private Shared Function ReadFile(ByVal hFile As SafeFileHandle,
                                     <Out()> ByVal lpBuffer As Byte(),
                                     ByVal nNumBytesToRead As UInt32,
                                     ByRef lpNumBytesRead As UInt32,
                                     <[In]> ByVal lpOverlapped As IntPtr) As Boolean
    End Function

    <DllImport("kernel32.dll", CharSet:=CharSet.Ansi, CallingConvention:=CallingConvention.StdCall, SetLastError:=True)>
    Private Shared Function WriteFile(ByVal hFile As SafeFileHandle,
                                      <[In]> ByVal lpBuffer As Byte(),
                                      ByVal nNumBytesToWrite As UInt32,
                                      ByRef lpNumBytesWritten As UInt32,
                                      <[In]> ByVal lpOverlapped As IntPtr) As Boolean
    End Function

    <DllImport("kernel32.dll", CharSet:=CharSet.Ansi, CallingConvention:=CallingConvention.StdCall, SetLastError:=True)>
    Private Shared Function FlushFileBuffers(ByVal hObject As SafeFileHandle) As Boolean
    End Function

    <DllImport("kernel32.dll", CharSet:=CharSet.Ansi, CallingConvention:=CallingConvention.StdCall, SetLastError:=True)>
    Private Shared Function CloseHandle(ByVal hObject As SafeFileHandle)
    End Function

    ''' <summary>
    ''' Called only from ThrowExceptionForFail, to turn a Win32 error code into its system message
    ''' text.
    ''' </summary>
    <DllImport("kernel32.dll", CharSet:=CharSet.Auto, BestFitMapping:=True, SetLastError:=True)>
    Friend Shared Function FormatMessage(ByVal dwFlags As Int32,
                                         ByVal lpSource_mustBeNull As IntPtr,
                                         ByVal dwMessageId As Int32,
                                         ByVal dwLanguageId As Int32,
                                         ByVal lpBuffer As StringBuilder,
                                         ByVal nSize As Int32,
                                         ByVal arguments As IntPtr()) As Int32
    End Function
#End Region


    Private _Port As String

    Public ReadOnly Property Port As String
        Get
            Return _Port
        End Get
    End Property

    ''' <summary>
    ''' Owned from construction until Dispose; it is the same Mutex object for every instance opened
    ''' on the same port name.
    ''' </summary>
    Private m_mPortMutex As Mutex
    Private m_sfhDeviceHandle As SafeFileHandle

    ''' <summary>
    ''' Process-wide map from lower-cased port name to mutex; entries are added but never removed,
    ''' so each name keeps one mutex for the life of the process.
    ''' </summary>
    Private Shared ReadOnly ms_dicPortMutexes As New Dictionary(Of String, Mutex)

    Public Sub New(ByVal strPort As String)
        _Port = strPort
        m_mPortMutex = GetPortMutex(strPort)
        ' WaitOne with no timeout blocks until no other instance in this process holds this port.
        If Not m_mPortMutex.WaitOne Then
            Throw New Exception("Failed to own COM port mutex; this should never happen")
        End If

        ' The \\.\ prefix opens the port through the device namespace, which also reaches names
        ' such as COM10. Share mode 0 keeps any other handle off the port while this one is open.
        m_sfhDeviceHandle = CreateFile("\\.\" & strPort,
                                       GENERIC_READ Or GENERIC_WRITE,
                                       0,
                                       IntPtr.Zero,
                                       OPEN_EXISTING,
                                       FILE_FLAG_NO_BUFFERING,
                                       IntPtr.Zero)
        ' The mutex is released before throwing because no object will exist whose Dispose could
        ' release it; otherwise every later open of this port would block forever.
        If m_sfhDeviceHandle.IsInvalid Then
            m_mPortMutex.ReleaseMutex()
            ThrowExceptionForFail(System.Runtime.InteropServices.Marshal.GetLastWin32Error,
                                  String.Format("Failed to open COM port ""{0}""", strPort))
        End If
    End Sub

    Private m_blnDisposed As Boolean

    ''' <summary>
    ''' Sends intLength bytes starting at intOffset in one blocking WriteFile call. The slice is
    ''' copied into a new zero-based array because WriteFile here always reads from the start of the
    ''' array it is given. A failed call throws a Win32Exception, a short write such as 3000 of 4096
    ''' bytes throws IOException, and an invalid handle makes the call do nothing.
    ''' </summary>
    Public Sub Write(ByVal abytData As Byte(), ByVal intOffset As Integer, ByVal intLength As Integer)
        Dim dwBytesWritten As UInt32
        Dim abytWriteBuffer(0 To intLength - 1) As Byte

        If Not m_sfhDeviceHandle.IsInvalid Then
            Buffer.BlockCopy(abytData, intOffset, abytWriteBuffer, 0, intLength)
            If Not WriteFile(m_sfhDeviceHandle, abytWriteBuffer, intLength, dwBytesWritten, IntPtr.Zero) Then
                ThrowExceptionForFail(System.Runtime.InteropServices.Marshal.GetLastWin32Error,
                                      String.Format("Failed to write to COM port ""{0}""", _Port))
            ElseIf dwBytesWritten <> intLength Then
                Throw New System.IO.IOException(String.Format("Wrote {0} of {1} bytes to COM port ""{2}""", dwBytesWritten, intLength, _Port))
            End If
        End If

    End Sub

    ''' <summary>
    ''' Reads up to intLength bytes in one blocking ReadFile call into a scratch array, then copies
    ''' whatever arrived into abytBuffer at intOffset and returns the count. Unlike Write, a failed
    ''' call and an invalid handle both return 0 instead of throwing, so a caller cannot tell an
    ''' error from no data.
    ''' </summary>
    Public Function Read(ByVal abytBuffer As Byte(), ByVal intOffset As Integer, ByVal intLength As Integer) As Integer
        Dim blnRet As Boolean
        Dim abytReadBuffer(0 To intLength - 1) As Byte
        Dim dwBytesRead As UInt32

        If m_sfhDeviceHandle.IsInvalid Then
            Return 0
        End If

        blnRet = ReadFile(m_sfhDeviceHandle, abytReadBuffer, intLength, dwBytesRead, IntPtr.Zero)
        If Not blnRet Then
            Return 0
        End If

        ' Only the bytes received are copied: with intLength 64 and 10 bytes received, positions
        ' intOffset to intOffset + 9 are filled and the rest of the caller's range is left as it
        ' was.
        Array.Copy(abytReadBuffer, 0, abytBuffer, intOffset, dwBytesRead)

        Return dwBytesRead
    End Function

    Public Sub Flush()
        If Not m_sfhDeviceHandle.IsInvalid Then
            ' The result of FlushFileBuffers is not checked, so a failed flush goes unreported.
            FlushFileBuffers(m_sfhDeviceHandle)
        End If
    End Sub

    ''' <summary>
    ''' Always ends by throwing a Win32Exception carrying intError. It asks FormatMessage for the
    ''' system text of the code, growing the buffer when it is too small, and trims trailing periods
    ''' and whitespace from that text. If no text can be obtained, the message ends in "Unknown
    ''' error." instead.
    ''' </summary>
    Private Sub ThrowExceptionForFail(ByVal intError As Integer, ByVal strMessage As String)
        ' If using P/Invoke, then instead of throwing a generic Win32Exception, examine the error code,
        ' to enhance the exception message, and throw an appropriate derivation of Win32Exception 

        Dim intMessageBufferSize As Integer
        Dim sbMessageBuffer As StringBuilder
        Const FORMAT_MESSAGE_FROM_SYSTEM As Int32 = &H1000
        Const FORMAT_MESSAGE_IGNORE_INSERTS As Int32 = &H200
        Const FORMAT_MESSAGE_ARGUMENT_ARRAY As Int32 = &H2000
        Const ERROR_INSUFFICIENT_BUFFER As Int32 = 122

        ' Starts at 256 characters and grows fourfold on ERROR_INSUFFICIENT_BUFFER: 256, 1024,
        ' 4096, 16384, 65536. The loop stops once capacity reaches 65 * 1024 = 66560 or more, so
        ' 65536 is the largest size actually tried.
        sbMessageBuffer = New StringBuilder(256)

        ' Each message below is strMessage followed by the code as eight hex digits and then the
        ' text; for example, intError 2 adds ". Error 0x00000002. " and then the trimmed system
        ' text.
        Do
            If 0 <> FormatMessage(FORMAT_MESSAGE_FROM_SYSTEM Or FORMAT_MESSAGE_IGNORE_INSERTS Or FORMAT_MESSAGE_ARGUMENT_ARRAY, _
                                  IntPtr.Zero, _
                                  intError, _
                                  0, _
                                  sbMessageBuffer, _
                                  sbMessageBuffer.Capacity + 1, _
                                  Nothing) Then
                ' Remove CR\LF at end
                intMessageBufferSize = sbMessageBuffer.Length
                ' Walks backwards over trailing periods, control characters and spaces. A message
                ' ending in a period and CR LF is cut after its last visible word, and an
                ' all-blank message is cut to length 0.
                Do While intMessageBufferSize >= 1
                    Select Case sbMessageBuffer(intMessageBufferSize - 1)
                        Case "."c, ChrW(0) To " "c
                            ' Ignore
                        Case Else
                            Exit Do
                    End Select

                    intMessageBufferSize -= 1
                Loop

                ' Message formatted
                Throw New Win32Exception(intError, _
                                         strMessage & String.Format(". Error 0x{0:X8}. ", intError) & sbMessageBuffer.ToString(0, intMessageBufferSize))
            ElseIf System.Runtime.InteropServices.Marshal.GetLastWin32Error() = ERROR_INSUFFICIENT_BUFFER Then
                ' Need to increase buffer
                sbMessageBuffer.Capacity *= 4
            Else
                ' Any failure other than a too-small buffer means no text is available for this
                ' code, so only the hex code is reported.
                Throw New Win32Exception(intError, _
                                         strMessage & String.Format(". Error 0x{0:X8}. Unknown error.", intError))
            End If
        Loop While sbMessageBuffer.Capacity < 65 * 1024

        ' Message not formatted
        Throw New Win32Exception(intError, _
                                 strMessage & String.Format(". Error 0x{0:X8}. Unknown error.", intError))

    End Sub

    ''' <summary>
    ''' Cleanup runs once; later calls do nothing. The handle is closed whether or not disposing is
    ''' True. A Mutex belongs to the thread that waited on it, so the release succeeds only when
    ''' this runs on the thread that ran the constructor.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not m_blnDisposed Then
            If Not m_sfhDeviceHandle Is Nothing Then
                m_sfhDeviceHandle.Close()
                m_sfhDeviceHandle.Dispose()
            End If
            m_sfhDeviceHandle = Nothing
            ' Releasing the mutex lets an instance waiting on this port in its constructor
            ' continue.
            m_mPortMutex.ReleaseMutex()
            m_mPortMutex = Nothing
            m_blnDisposed = True
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' Lower-casing the key makes "COM3" and "com3" share one mutex. The SyncLock makes the check
    ''' and the add one step, so two threads opening a new name at once still get the same Mutex
    ''' object.
    ''' </summary>
    Private Shared Function GetPortMutex(ByVal strPort As String) As Mutex
        Dim strPortLower As String
        Dim mResult As Mutex

        strPortLower = strPort.ToLower
        SyncLock ms_dicPortMutexes
            If ms_dicPortMutexes.ContainsKey(strPortLower) Then
                mResult = ms_dicPortMutexes(strPortLower)
            Else
                mResult = New Mutex
                ms_dicPortMutexes.Add(strPortLower, mResult)
            End If
        End SyncLock
        GetPortMutex = mResult
    End Function

End Class
