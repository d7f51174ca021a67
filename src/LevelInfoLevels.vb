''' <summary>
''' Same names and values as LevelEnum, but Integer-backed instead of Byte.
''' </summary>
Public Enum LevelInfoLevels
    Level1 = 0
    Level2 = 1
    Level3 = 2
    Level4 = 3
End Enum
