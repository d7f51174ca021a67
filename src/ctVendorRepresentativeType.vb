''' <summary>
''' Two vendor representative types: Appeal is 1 and Training is 2.
''' </summary>
Public Enum ctVendorRepresentativeType
    Appeal = 1
    Training
End Enum
