''' <summary>
''' Secondary screen modes: WelcomeText is 0 and StaticImage is 1.
''' </summary>
Public Enum SecondaryScreenModeEnum
    WelcomeText
    StaticImage
End Enum
