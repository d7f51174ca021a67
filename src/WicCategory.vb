Imports Tormevo.Framework.Attributes
''' <summary>
''' This enum is used to convert single character string from DB to more meaningful strings
''' </summary>
Public Enum WicCategory As Byte
    ''' <summary>
    ''' Values run from P = 1 to C = 5, so a zero byte is not a category.
    ''' </summary>
    <StringEnumValue("Pregnant")>
    P = 1
    <StringEnumValue("Breastfeeding")>
    B
    <StringEnumValue("Non Breastfeeding")>
    N
    <StringEnumValue("Infant")>
    I
    <StringEnumValue("Child")>
    C
End Enum
