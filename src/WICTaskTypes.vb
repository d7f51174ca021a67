''' <summary>
''' WIC task type IDs that the model refers to by name. WICTask uses the others as plain numbers,
''' up to 34.
''' </summary>
Public Enum WICTaskTypes
    ApproveStaff = 35
End Enum
