''' <summary>
''' The EBT batch files whose names GetFileNameFormat builds. Each value is the file's batch group
''' ID, so a processor passes the same number as its BatchGroup. VendorProducts is the FMNP vendor
''' file, which carries the same 9100 vendor message as VENDOR.
''' </summary>
Public Enum BatchProcessType
    VENDOR = Lookup.BatchGroups.WICVendorBatchFile
    VENDOR_CORP = Lookup.BatchGroups.WICCorporationBatchFile
    CATSUBCAT = Lookup.BatchGroups.CategorySubcategoryBatchFile
    UPCNTE = Lookup.BatchGroups.UPCPLUNTEBatchFile
    ACHREQUEST = Lookup.BatchGroups.RequestACHPaymentFile
    VendorProducts = Lookup.BatchGroups.FMNPVendorBatchFile
End Enum
