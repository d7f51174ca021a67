' Numbers system process areas by position, from Redemption at 1 to Other at 9, so inserting a
' member shifts every later value.
Namespace Lookup
<Serializable>
Public Enum SystemProcesses
    Redemption = 1
    Finance
    ClinicEOD
    Reporting
    VendorEOD
    SecurityEOD
    EBT
    MedicaidBilling
    Other
End Enum
End Namespace
