''' <summary>
''' Holds the application's shared look, chosen by a branding value that is stored as one lowercase
''' member name in Branding.txt under the settings path. The first read of Branding loads that file
''' through GetBranding, which falls back to PCS and writes its result back to the file. Setting
''' Branding also rewrites the file. LoadStyles must then run to copy that branding's colours,
''' titles and splash image into the shared properties, whose starting values match the PCS case.
''' </summary>
Public Class Style
    Public Enum BrandingEnum As Integer
        PCS
        Loyaltyapp
        Nexus
        Valtatia
        Evvazo
    End Enum
    ''' <summary>
    ''' These starting values equal the PCS case, so the PCS look holds until LoadStyles runs.
    ''' </summary>
    Public Shared Property BackgroundColor As System.Drawing.Color = Color.Maroon
    Public Shared Property AppTitleTextColor As System.Drawing.Color = Color.White
    Public Shared Property AppTitle As String = "Plant Control System Point of Sale"
    Public Shared Property SplashText As String = "Point of Sale"
    Public Shared Property SplashImage As Image = My.Resources.SplashImageNormal
    Public Shared Sub LoadStyles()
        ' Reading Branding here may trigger the one-time file load. A parsed number that names no
        ' member matches no Case and leaves every property unchanged.
        Select Case Branding
            Case BrandingEnum.PCS
                BackgroundColor = Color.Maroon
                AppTitleTextColor = Color.White
                AppTitle = "Plant Control System Point of Sale"
                SplashText = "Point of Sale"
                SplashImage = My.Resources.SplashImageNormal
            Case BrandingEnum.Loyaltyapp
                BackgroundColor = Color.FromArgb(-11548479)
                AppTitleTextColor = Color.FromArgb(-13947340)
                AppTitle = "Loyalty app POS"
                SplashText = "Loyalty app POS"
                SplashImage = My.Resources.SplashImageLoyaltyApp
            Case BrandingEnum.Nexus
                BackgroundColor = Color.FromArgb(-10379643)
                AppTitleTextColor = Color.FromArgb(-1)
                AppTitle = "Nexus POS"
                SplashText = "Nexus POS"
                SplashImage = My.Resources.SplashImageNexus
            Case BrandingEnum.Valtatia
                BackgroundColor = Color.Maroon
                AppTitleTextColor = Color.White
                AppTitle = "Valtatia Point of Sale"
                SplashText = "Point of Sale"
                SplashImage = My.Resources.SplashImageValtatia
            Case BrandingEnum.Evvazo
                BackgroundColor = Color.FromArgb(-16106399)
                AppTitleTextColor = Color.White
                AppTitle = "Evvazo Point of Sale"
                SplashText = "Point of Sale"
                SplashImage = My.Resources.SplashImageEvvazo
        End Select

    End Sub

    Public Shared Property Branding() As BrandingEnum
        Get
            ' The file is read only on the first Get, and later reads return the cached value.
            If Not m_blnBrandingLoaded Then
                m_beBranding = GetBranding()
                m_blnBrandingLoaded = True
            End If

            Return m_beBranding
        End Get
        Set(ByVal Value As BrandingEnum)
            ' The loaded flag is left as it is, so a first Get after this reloads the file just
            ' written and gets the same value.
            m_beBranding = Value
            SetBranding(m_beBranding)
        End Set
    End Property

    Private Shared Function GetBranding() As BrandingEnum
        Dim strFilePath As String = System.IO.Path.Combine(clsSettings.SettingsPath, "Branding.txt")
        Dim strFileData As String
        Dim strBrandingTypes() As String
        Dim bBrandingType As BrandingEnum

        If System.IO.File.Exists(strFilePath) Then ' load the branding type from file
            strFileData = ReadFileContents(strFilePath)
            ' Turning LF into CR before splitting handles CRLF, LF and CR endings alike, and
            ' dropping empty entries skips blank lines, so "\r\n\r\npcs" yields "pcs" first.
            strBrandingTypes = strFileData.Replace(vbLf, vbCr).Split(New String() {vbCr}, StringSplitOptions.RemoveEmptyEntries)

            If strBrandingTypes.Length > 0 Then
                ' Only the first line counts, matched ignoring case; numeric text also parses, so
                ' "0" gives PCS.
                If Not [Enum].TryParse(strBrandingTypes(0), True, bBrandingType) Then bBrandingType = BrandingEnum.PCS
            Else
                bBrandingType = BrandingEnum.PCS
            End If
        Else
            bBrandingType = BrandingEnum.PCS
        End If

        ' Every path writes the result back, so "PCS\r\nextra" or a missing file leaves the file
        ' holding "pcs".
        SetBranding(bBrandingType)

        Return bBrandingType
    End Function

    Private Shared Sub SetBranding(ByVal bBranding As BrandingEnum)
        WriteFileContents(System.IO.Path.Combine(clsSettings.SettingsPath, "Branding.txt"), bBranding.ToString.ToLower)
    End Sub

    Private Shared Function ReadFileContents(ByVal strFile As String) As String
        Dim byFileContents() As Byte

        Dim fsCfg As IO.FileStream
        Dim intBytesToRead As Integer
        Dim intBytesReadTotal As Integer
        Dim intBytesReadIteration As Integer

        fsCfg = New IO.FileStream(strFile, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read)

        Try
            ' An empty file gives a zero-length array and a zero count, so one zero-byte read ends
            ' the loop and an empty string is returned.
            ReDim byFileContents(fsCfg.Length - 1)
            intBytesToRead = fsCfg.Length

            Do
                ' Read may return fewer bytes than asked, so reading resumes at the running offset
                ' until the count is used up or Read returns 0.
                intBytesReadIteration = fsCfg.Read(byFileContents, intBytesReadTotal, byFileContents.Length - intBytesReadTotal)
                intBytesReadTotal += intBytesReadIteration
                intBytesToRead -= intBytesReadIteration
            Loop While intBytesToRead <> 0 AndAlso intBytesReadIteration <> 0
        Finally
            If fsCfg IsNot Nothing Then
                CType(fsCfg, IDisposable).Dispose()
            End If
        End Try

        Return System.Text.Encoding.UTF8.GetString(byFileContents, 0, intBytesReadTotal)
    End Function

    Private Shared Sub WriteFileContents(ByVal strFile As String, ByVal strFileContents As String)
        Dim byFileContents As Byte()

        byFileContents = System.Text.Encoding.UTF8.GetBytes(strFileContents)

        If Not System.IO.Directory.Exists(System.IO.Path.GetDirectoryName(strFile)) Then
            System.IO.Directory.CreateDirectory(System.IO.Path.GetDirectoryName(strFile))
        End If

        ' FileMode.Create truncates any existing file, so only the new name remains, as UTF-8
        ' without a byte order mark.
        Using fsFile As System.IO.FileStream = New System.IO.FileStream(strFile, System.IO.FileMode.Create, System.IO.FileAccess.Write, System.IO.FileShare.None)
            fsFile.Write(byFileContents, 0, byFileContents.Length)
        End Using
    End Sub

    Private Shared m_blnBrandingLoaded As Boolean
    Private Shared m_beBranding As BrandingEnum
End Class
