' Numbers three military status choices from 1 to 3, with NonMilitary at 3 rather than 0.
Namespace Lookup

<Serializable>
Public Enum MilitaryStatusIdEnum

    ActiveMilitary = 1
    NationalGuard = 2
    NonMilitary = 3

End Enum

End Namespace
