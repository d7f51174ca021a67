''' <summary>
''' This enum is used to convert single character string from DB to more meaningful strings
''' <see cref="WICLMBO.WicStatusString"/>
''' </summary>
Public Enum WicStatus As Byte
    ''' <summary>
    ''' Numbered 0 to 9 in declaration order, so A is the value of an unset field.
    ''' </summary>
    A
    N
    T
    E
    X
    I
    D
    W
    X1
    DQ
End Enum
