''' <summary>
''' Product categories numbered 1 to 12, then 15, so 13 and 14 name nothing. The numbers match those
''' in ProductTypes.
''' </summary>
Public Enum ProductTypeCategory
    SingleUseBreastPumps = 1
    SingleUseElectricBreastPumps = 2
    MultiUseBreastPumps = 3
    BreastPumpSupplies = 4
    EbtCards = 5
    ManualFoodInstruments = 6
    IdCards = 7
    FormulaInLieuOfIssuance = 8
    CheckStocks = 9
    Book = 10
    PhysicalActivityKit = 11
    FarmersMarketBooklets = 12
    SingleUseManualBreastPumps = 15
End Enum
