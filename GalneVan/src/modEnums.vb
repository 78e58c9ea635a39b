' Groups enumerations for button highlights, customer demographics, markdowns, product cache
' triggers, receipts, printing, gift card sources and sale modes in one module, so each can be
' used by its simple name. Members take values from 0 in declaration order.
Option Strict On
Option Explicit On
Option Infer Off

Public Module modEnums

#Region "Public Enums"
    ''' <summary>
    ''' None is 0, so an unset ButtonHighlightType field holds None.
    ''' </summary>
    Public Enum ButtonHighlightType
        None
        Red
        Yellow
        Green
        Aqua
        Blue
        Purple
    End Enum

#Region "Demographic enums"

    ''' <summary>
    ''' Unknown is 0, so an unset DemographicAge field reads as Unknown.
    ''' </summary>
    Public Enum DemographicAge
        Unknown
        Age15Below
        Age16To24
        Age25To39
        Age40Above
    End Enum

    Public Enum DemographicGroup
        SinglePerson
        Group
    End Enum

    ''' <summary>
    ''' Unknown is 0 here too, so an unset DemographicGender field reads as Unknown.
    ''' </summary>
    Public Enum DemographicGender
        Unknown
        Male
        Female
        Other
    End Enum

#End Region

    Public Enum PercentageMarkdownTypeEnum
        PercentageOfTotal
        PercentageOff
    End Enum

    Public Enum ProductCacheTriggerEnum
        SaleBegin
        LogIn
        OperatorSelect
    End Enum

    Public Enum ReceiptMethodEnum
        Basic
        Popup
    End Enum

    Public Enum EberCategorySourceEnum
        ProductType
        ProductCategory
        ProductGrade
    End Enum

    ''' <summary>
    ''' Never is 0, so an unset SecondReceiptPrintModeEnum value reads as Never.
    ''' </summary>
    Public Enum SecondReceiptPrintModeEnum
        Never
        Always
        Ask
    End Enum

    Public Enum ProductPrinterTypeEnum
        Windows
        RawEscP
    End Enum

    Public Enum GiftCardSource
        Local
        HeadOffice
    End Enum

    Public Enum SaleModeEnum
        Original
        Boutique
    End Enum

#End Region

End Module
