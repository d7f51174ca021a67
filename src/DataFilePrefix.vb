''' <summary>defines outreach data file prefixes</summary>
Public Enum DataFilePrefix
    ''' <summary>
    ''' Values are implicit, 0 to 3 in declaration order. Inserting a member shifts the values
    ''' of the ones after it.
    ''' </summary>
    ALI
    ALV
    ALSM
    ALR
End Enum
