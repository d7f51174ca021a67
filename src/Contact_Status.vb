''' <summary>Indicates the various statuses for phone/address/email contact accepted.</summary>
Public Enum Contact_Status

    ''' <summary>
    ''' Optional is bracketed because it is a Visual Basic keyword. As 0, it is also the value
    ''' of an unset field.
    ''' </summary>
    [Optional] = 0
    NotRequired = 1
    NotRequiredByState = 2
    Valid = 3
    Required = 4
    Invalid = 5
End Enum
