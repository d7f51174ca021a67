Imports System.Runtime.Serialization
<DataContract>
Public Enum StaffEventResourceUnavailableReasonType As Byte
    ''' <summary>
    ''' NotSet is the 0 default and later members follow implicitly. Only appending keeps the
    ''' existing numbers.
    ''' </summary>
    <EnumMember>
    NotSet = 0
    <EnumMember>
    Appointment
    <EnumMember>
    [Class] ' "Class" is  a keyword in vb.net
    <Enummember>
    StaffEvent
    <EnumMember>
    Other
End Enum
