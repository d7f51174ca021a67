' Gender codes 0–2; DataContract sends members by name U, M, F, each tagged with StringEnumValue
' text.
Imports System.Runtime.Serialization
Imports Tormevo.Framework.Attributes

''' <summary>
''' Definition of gender
''' </summary>
<DataContract()>
Public Enum Gender As Byte
    <EnumMember> <StringEnumValue("UnknownOrNotSet")> U = 0
    <EnumMember> <StringEnumValue("Male")> M = 1
    <EnumMember> <StringEnumValue("Female")> F = 2
End Enum
