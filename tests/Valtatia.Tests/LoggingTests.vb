Imports System.IO
Imports Valtatia.Logging

Public Class LoggingTests
    <Fact>
    Public Sub FileListenerWritesWhatReachesItsLevelOrItsTagLevel()
        ' A unique folder per run, deleted at the end.
        Dim strFolder As String = Path.Combine(Path.GetTempPath(), "logtest_" & Guid.NewGuid().ToString("N"))
        Using fll As New FileLogListener(LogLevel.Warning, strFolder, "Log")
            ' The tag level lowers the threshold to Debug for EFT only; untagged debug and OTHER
            ' info stay below Warning and are dropped.
            fll.LogLevelForTag("EFT") = LogLevel.Debug
            Log.AddListener(fll)
            Try
                Log.LogDebug("plain debug")
                Log.LogDebug("EFT", "tagged debug")
                Log.LogInfo("OTHER", "other info")
                Log.LogError("an error", New InvalidOperationException("boom"))
            Finally
                ' Log's listeners are shared, so removal sits in Finally to keep this listener out
                ' of other tests.
                Log.RemoveListener(fll)
            End Try
            ' Logged after removal, so it must not reach the file.
            Log.LogError("after removal", Nothing)
            Dim strText As String = File.ReadAllText(fll.FilePath)
            Assert.DoesNotContain("plain debug", strText)
            Assert.Contains("[EFT] tagged debug", strText)
            Assert.DoesNotContain("other info", strText)
            Assert.Contains("an error", strText)
            Assert.Contains("boom", strText)
            Assert.DoesNotContain("after removal", strText)
        End Using
        ' Deleted after the Using, so the listener has already released its file.
        Directory.Delete(strFolder, True)
    End Sub
End Class
