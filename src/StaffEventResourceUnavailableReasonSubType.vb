' Data-contract byte codes, with text labels, for the sub-reason a resource is unavailable.
Imports System.Runtime.Serialization
Imports Tormevo.Framework.Attributes
<DataContract>
Public Enum StaffEventResourceUnavailableReasonSubType As Byte

    <EnumMember>
    <StringEnumValue("Unknown or NotSet")>
    NotSet = 0

    <EnumMember>
    <StringEnumValue("Staff Event")>
    StaffEvent = 1

    ''' <summary>
    ''' Declared before the member with value 2, so declaration order is not value order.
    ''' </summary>
    <EnumMember>
    <StringEnumValue("Staff Training Event")>
    StaffTrainingEvent = 3
    
    <EnumMember>
    <StringEnumValue("Vendor Training Event")>
    VendorTrainingEvent = 2
End Enum
