''' <summary>
''' The kinds of [PosMarkdowns] row, stored in POSMarkdownType: a fixed amount off, or (any other
''' value) a whole percentage of the original price, as frmPopupMarkdown reads them.
''' </summary>
Public Enum ePosMarkdownType
    Percentage = 0
    Amount = 1
End Enum
