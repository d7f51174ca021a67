''' <summary>
''' The state of the locations a user is associated with, as the login service reports it.
''' </summary>
Public Enum AssociatedLocationStatus
    None = 0
    Active = 1
    Inactive = 2
End Enum
