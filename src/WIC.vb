''' <summary>Identifies the class of the Food Instrument.  WIC, Compliance Buy, or Educational Buy</summary>
Public Enum FoodInstrumentTypeEnum
    WICFoodInstrument = 0
    ComplianceBuyFoodInstrument = 1
    EducationalBuyFoodInstrument = 2
End Enum


''' <summary>
''' Each format has a fixed value, and NotIssuedYet comes after EBT, so add new formats with new
''' numbers and leave the existing ones unchanged.
''' </summary>
Public Enum FoodInstrumentIssuedFormat
    Paper = 0
    EBT = 1
    NotIssuedYet = 2

End Enum
