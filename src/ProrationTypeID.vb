''' <summary>
''' These are ids for the ProrationType table.
''' These ids must never change.
''' </summary>
Public Enum ProrationTypeID

    ''' <summary>
    ''' The names describe fractions, but the values are table IDs, not ratios.
    ''' </summary>
    OneQuarterProration = 1
    OneThirdProration = 2

End Enum
