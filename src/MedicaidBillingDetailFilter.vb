' Carries search criteria for Medicaid billing detail records. Each criterion except Statuses is a
' nullable integer, so it can be left unset, and Statuses can hold any number of status values.
#Region "Imports"

Imports System.Runtime.Serialization

#End Region

<DataContract()>
Public Class MedicaidBillingDetailFilter

#Region "Constructors"

#End Region

#Region "Properties"

    <DataMember()>
    Public Property StateAgencyID As Nullable(Of Int32)

    <DataMember()>
    Public Property lkThirdPartyBillingParty As Nullable(Of Int32)

    <DataMember()>
    Public Property Statuses As List(Of Lookup.MedicaidBillingDetailStatus.Status)

    <DataMember()>
    Public Property BillingFileID As Nullable(Of Int32)

    <DataMember()>
    Public Property IndividualID As Nullable(Of Int32)

    <DataMember()>
    Public Property ResponseCode As Nullable(Of Int32)

#End Region

End Class
