' Repeats the four members and values of FundConversionTypeEnum, so a cast between the two keeps
' each name.
Namespace Lookup
<Serializable>
Public Enum GrantStatusEnum
    FoodToNSATypeI = 1
    FoodToNSATypeII = 2
    NSAToFood = 3
    FMAdminToFMFood = 4
End Enum
End Namespace
