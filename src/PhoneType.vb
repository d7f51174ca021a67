' Phone kinds with display strings, numbered upward from 1, so Fax is 5.
Imports Tormevo.Framework.Attributes
Public Enum PhoneType
    <StringEnumValue("Home")> Home = 1
    <StringEnumValue("Work")> Work
    <StringEnumValue("Cellular")> Cellular
    <StringEnumValue("Message")> Message
    <StringEnumValue("Fax")> Fax
End Enum
