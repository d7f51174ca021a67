' Data-contract byte codes for a resource kind: NotSet 0, WicStaff 1, Asset 2.
Imports System.Runtime.Serialization
<DataContract>
Public Enum StaffEventResourceType As Byte
    <EnumMember>
    NotSet = 0
    <EnumMember>
    WicStaff
    <EnumMember>
    Asset
End Enum
