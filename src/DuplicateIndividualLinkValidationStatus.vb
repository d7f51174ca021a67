Imports System.Runtime.Serialization

''' <summary>
''' Definition of duplicate individual link status
''' </summary>
<DataContract()>
Public Enum DuplicateIndividualLinkValidationStatus As Byte
    ''' <summary>
    ''' Values are implicit, 0 to 3 in declaration order. Valid is 0 and therefore the default.
    ''' </summary>
    <EnumMember> Valid
    <EnumMember> CurrentDuplicateExistedAsPrimary
    <EnumMember> CurrentPrimaryExistedAsDuplicate
    <EnumMember> CurrentDuplicateExistedAsDuplicate
End Enum
