' Numbers FTP configuration kinds mostly by position. Only the first member and
' MinimumAndSupplementalDataSet carry explicit values, so the list runs 1 to 10, skips 11, then
' runs 12 to 14.
Namespace Lookup
Public Enum FtpConfigTypes
    RedemptionFTPConfiguration = 1
    FinanceFTPConfiguration
    MAROFTPConfiguration
    CustomerServiceIssueFTPConfiguration
    EnvironmentalHealthLabConfiguration
    EBTFTPConfiguration
    MCHFTPConfiguration
    CAPFTPConfiguration
    AidtoCountiesConfiguration '2.65
    MedicaidBillingConfiguration '2.65
    MinimumAndSupplementalDataSet = 12  '2.79
    ''' <summary>
    ''' RebateInvoice and GadLocData take 13 and 14 by counting on from the explicit 12 above.
    ''' </summary>
    RebateInvoice  '  2.97
    GadLocData '2.100
End Enum
End Namespace
