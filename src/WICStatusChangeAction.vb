''' <summary>
''' Byte codes for status-change actions, numbered from 0 for Certified to 5.
''' </summary>
Public Enum WICStatusChangeAction As Byte
    Certified
    CertificationTerminated
    CertificationReinstated
    InEligible
    ReportedAsDeceased
    ReApplied
End Enum
