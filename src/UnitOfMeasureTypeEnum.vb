''' <summary>
''' Unit of measure IDs of risk factor thresholds: a threshold in unit 1 is compared with a weight
''' in ounces as it is, one in unit 2 after multiplying by 16, and one in unit 3 with grams.
''' </summary>
Public Enum UnitOfMeasureTypeEnum
    Ounces = 1
    Pounds = 2
    Grams = 3
End Enum
