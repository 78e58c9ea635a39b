''' <summary>
''' Ways to size an image on the secondary screen, numbered 0 to 3.
''' </summary>
Public Enum SecondaryScreenImageSizingEnum
    CenterAndClip
    ScaleToFitInside
    ScaleToFitOutside
    ScaleToFitInsideNoBackground
End Enum
