' Maps geographic and organizational unit kinds to single-letter codes; the letters are not always
' initials, for example Clinic is "I".
Namespace Lookup
Public NotInheritable Class UnitType
    Public Const LocalAgency = "L"
    Public Const Clinic = "I"
    Public Const State = "S"
    Public Const County = "C"
    Public Const Zip = "Z"
    Public Const Zip4 = "X"
    Public Const ZCTA = "Y"
    Public Const CensusTract = "T"
End Class
End Namespace
