' Byte-backed contact methods from 1, so Text is 5; E_mail displays as "E-mail".
Imports Tormevo.Framework.Attributes
Public Enum PreferredMethodOfContact As Byte
    <StringEnumValue("Mail")> Mail = 1
    <StringEnumValue("E-mail")> E_mail
    <StringEnumValue("Phone")> Phone
    <StringEnumValue("No Contact")> No_Contact
    <StringEnumValue("Text")> Text
End Enum
