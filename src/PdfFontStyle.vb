''' <summary>
''' Each style is a distinct bit from 1 to 8, and Normal is 0.
''' </summary>
Public Enum PdfFontStyle
    Normal = 0
    Bold = 1
    Italic = 2
    Underline = 4
    StrikeThru = 8
End Enum
