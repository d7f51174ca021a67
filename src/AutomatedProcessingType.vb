''' <summary>
''' The automated processing task types that AutomatedProcessing runs by their own code. Any other
''' type restarts its batch group. Lookup.AutomatedProcessingType holds the configured records.
''' </summary>
Public Enum AutomatedProcessingType
    ClinicEOD = 1
    Redemption = 2
    VendorEOD = 3
    WicMaroDualParticipation = 4
    FamilyWorkFlowEOD = 5
    EnvironmentalHealthLab = 6
    CAPOrderProcessing = 7
    EBT = 8
    ProcessABIQueue = 9
    EBTFailures = 10
    WIRMAidtoCounties = 11
    AutoSMS = 12
    Finance = 13
    RebateInvoice = 14
    SecurityEOD = 15
End Enum
