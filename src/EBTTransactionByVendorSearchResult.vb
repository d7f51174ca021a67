''' <summary>
''' Data contract for one row of an EBT transaction search result: a dated activity with its family,
''' individual and staff identifiers and a redemption number. All eleven auto-properties are data
''' members with no validation, so an integer left unset is sent as 0 and a string as null.
''' </summary>
<Runtime.Serialization.DataContractAttribute()>
Public Class EBTTransactionByVendorSearchResult
    
    <Runtime.Serialization.DataMemberAttribute()>
    Public Property ActivityId As Integer

    ''' <summary>
    ''' Date is a value type, so an unset OccurrenceDate is serialized as DateTime.MinValue rather
    ''' than left out.
    ''' </summary>
    <Runtime.Serialization.DataMemberAttribute()>
    Public Property OccurrenceDate As Date

    <Runtime.Serialization.DataMemberAttribute()>
    Public Property ActivityDescription As String

    <Runtime.Serialization.DataMemberAttribute()>
    Public Property IndividualName As String

    <Runtime.Serialization.DataMemberAttribute()>
    Public Property WICStaffName As String

    <Runtime.Serialization.DataMemberAttribute()>
    Public Property WICStaffID As Integer

    <Runtime.Serialization.DataMemberAttribute()>
    Public Property FamilyID As Integer

    <Runtime.Serialization.DataMemberAttribute()>
    Public Property IndividualID As Integer

    <Runtime.Serialization.DataMemberAttribute()>
    Public Property MockParticipantID As Integer

    <Runtime.Serialization.DataMemberAttribute()>
    Public Property RedemptionNumber As String

    <Runtime.Serialization.DataMemberAttribute()>
    Public Property FamilyWICId As String

End Class
