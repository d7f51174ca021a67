''' <summary>
''' Indicates types of Manual Food Instruments.
''' </summary>
Public Enum ManualFoodInstrumentType

    StandardPackage = 0
    ManualTemplate = 1
    ''' <summary>
    ''' All is its own value, 2, not a combination of the other members.
    ''' </summary>
    All = 2

End Enum
