' Numbers eight area or organization levels, from LocalAgency at 1 to CensusTract at 8.
Namespace Lookup
<Serializable>
Public Enum PotentialEligibleTypeEnum
    LocalAgency = 1
    Clinic = 2
    State = 3
    County = 4
    Zip = 5
    Zip4 = 6
    ZCTA = 7
    CensusTract = 8

End Enum
End Namespace
