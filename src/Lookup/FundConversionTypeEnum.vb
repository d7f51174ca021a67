' Numbers four fund conversion directions from 1 to 4, e.g. NSAToFood is 3.
Namespace Lookup
<Serializable>
Public Enum FundConversionTypeEnum
    FoodToNSATypeI = 1
    FoodToNSATypeII = 2
    NSAToFood = 3
    FMAdminToFMFood = 4

End Enum
End Namespace
