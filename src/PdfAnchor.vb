''' <summary>
''' Nine anchor positions, each a power of two, from TopLeft at 1 to BottomRight at 1024.
''' </summary>
Public Enum PdfAnchor
    BottomCenter = 512
    BottomLeft = 256
    BottomRight = 1024
    MiddleCenter = 32
    MiddleLeft = 16
    MiddleRight = 64
    TopCenter = 2
    TopLeft = 1
    TopRight = 4
End Enum
