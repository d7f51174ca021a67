''' <summary>
''' Training event kinds with explicit values 1 to 10, so reordering the members changes no value.
''' </summary>
Public Enum TrainingEventTypes
    Authorization = 1
    AnnualTraining = 2
    CorporateCertification = 3
    AnnualCorporateRefresher = 4
    VendorRequested = 5
    NewsletterTraining = 6
    ExternalSystemInterface = 7
    Compliance = 8
    Above50WICVendor = 9  ' obsolete.. 
    Other = 10
End Enum
