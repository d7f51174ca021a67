''' <summary>
''' Four levels stored as Byte and numbered from 0, so Level1 is 0.
''' </summary>
Public Enum LevelEnum As Byte
    Level1 = 0
    Level2 = 1
    Level3 = 2
    Level4 = 3
End Enum
