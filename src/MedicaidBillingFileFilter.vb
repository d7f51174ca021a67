' Carries search criteria for Medicaid billing files: state agency, date range, resolution status
' and billing party. No member is nullable, so unset fields hold 0 or Date.MinValue.
#Region "Imports"

Imports System.Runtime.Serialization

#End Region

<DataContract()>
Public Class MedicaidBillingFileFilter

#Region "Constructors"

#End Region

#Region "Properties"

    <DataMember()>
    Public Property StateAgencyID As Int32

    <DataMember()>
    Public Property StartDate As Date

    <DataMember()>
    Public Property EndDate As Date

    <DataMember()>
    Public Property Status As MedicaidBillingFile.ResolutionStatus

    <DataMember()>
    Public Property lkThirdPartyBillingPartyID As Int32

#End Region

End Class
