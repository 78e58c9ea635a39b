' Reads the updater's INI file next to the running assembly to find a manifest URL, downloads that
' manifest, and reports the highest "Version" entry in it; a separate call starts the updater
' executable with "/checknow". GetLatestUpdateVersion chains GetUpdateManifestUrl, DownloadFile
' and GetLatestVersionFromManifest. Any failure along that chain gives back an empty Version
' (0.0), so callers can compare it with the running version without handling exceptions.
Imports System.IO
Imports System.Net

Public Class AdvancedInstallerUpdate

	Public Shared Function GetLatestUpdateVersion() As Version
		Try
			Dim strManifestUrl As String = GetUpdateManifestUrl()
			' If the INI has no URL key under [General], no download is attempted and the empty
			' Version results, just as on error.
			Return If(strManifestUrl IsNot Nothing, GetLatestVersionFromManifest(DownloadFile(strManifestUrl)), New Version)
		Catch
			' Download failures and Version.Parse exceptions from the manifest both end here.
			Return New Version
		End Try
	End Function

	Public Shared Sub PerformUpdate()
		' Close only releases the Process handle, so this returns at once while the updater keeps
		' running.
		Process.Start(GetUpdaterExePath(), "/checknow").Close()
	End Sub

	Private Shared Function GetUpdaterExePath() As String
		Return Path.Combine(Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly.Location), "Update PCS Point of Sale.exe")
	End Function

	Private Shared Function GetUpdateManifestUrl() As String
		Dim strIniPath As String = Path.Combine(Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly.Location), "Update PCS Point of Sale.ini")
		If File.Exists(strIniPath) Then
			Dim strIniContents As String = File.ReadAllText(strIniPath)
			Dim blnInGeneral As Boolean = False
			Using strr As New StringReader(strIniContents)
				Dim strLine As String
				Do
					strLine = strr.ReadLine()
					If strLine Is Nothing Then Exit Do
					' Section headers must match exactly, so a padded "[General]" line is not
					' recognised, and any other line starting with "[" ends the section.
					If strLine.Equals("[General]", StringComparison.OrdinalIgnoreCase) Then
						blnInGeneral = True
					ElseIf strLine.StartsWith("[") Then
						blnInGeneral = False
					ElseIf blnInGeneral Then
						If strLine.Length > 0 Then
							If strLine.Contains("=") Then
								' The limit of 2 keeps any later "=" in the value, so "URL=a=b"
								' gives "a=b". The key is not trimmed here, so "URL =" does not
								' match.
								Dim strSplit() As String = strLine.Split(New Char() {"="c}, 2)
								If strSplit(0).Equals("URL", StringComparison.OrdinalIgnoreCase) Then Return strSplit(1)
							End If
						End If
					End If
				Loop
			End Using
		End If
		Return Nothing
	End Function

	Private Shared Function GetLatestVersionFromManifest(strManifest As String) As Version
		Dim objLatestVersion As New Version
		Using strr As New StringReader(strManifest)
			Dim strLine As String
			Do
				strLine = strr.ReadLine()
				If strLine Is Nothing Then Exit Do
				' Headers are skipped but not tracked, so a Version key in any section counts.
				' Version compares each part as a number, so 1.10.0 beats 1.2.0.
				If Not strLine.StartsWith("[") Then
					If strLine.Length > 0 Then
						If strLine.Contains("=") Then
							Dim strSplit() As String = strLine.Split(New Char() {"="c}, 2)
							If strSplit(0).Trim.Equals("Version", StringComparison.OrdinalIgnoreCase) Then
								' Malformed text throws, which ends the whole lookup in the
								' caller's Catch.
								Dim objVersion As Version = Version.Parse(strSplit(1).Trim())
								If objVersion > objLatestVersion Then objLatestVersion = objVersion
							End If
						End If
					End If
				End If
			Loop
		End Using
		Return objLatestVersion
	End Function

	Private Shared Function DownloadFile(strUrl As String) As String
		Using wc As New WebClient
			Return wc.DownloadString(strUrl)
		End Using
	End Function

End Class
