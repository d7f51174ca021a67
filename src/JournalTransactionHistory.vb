' Holds one journal (activity history) entry as a serializable data contract and also serves as
' the entry point for history queries. The properties describe a single entry: who or what it
' concerns, when it happened, which staff created or changed it, and, for purchase-type entries,
' card, lane, vendor, total price and a list of EBT redemption detail lines. Each method passes
' its arguments unchanged to a data service from DataServicesFactory and returns that service's
' result. None of the methods read the instance's own properties, so any instance, even a freshly
' constructed one, can make the calls.
Imports System.Runtime.Serialization

<DataContract()>
Public Class JournalTransactionHistory
    Inherits ModelBase


    ''' <summary>
    ''' Integer with no null form, so an unset value reads as 0.
    ''' </summary>
    <DataMember()> _
    Public Property ActivityId As Integer
        Get
            Return _ActivityId
        End Get
        Set(value As Integer)
            _ActivityId = value
        End Set
    End Property
    Dim _ActivityId As Integer


    <DataMember()> _
    Public Property RedemptionNumber As String
        Get
            Return _RedemptionNumber
        End Get
        Set(value As String)
            _RedemptionNumber = value
        End Set
    End Property
    Dim _RedemptionNumber As String

    <DataMember()> _
    Public Property FamilyWICId As String
        Get
            Return _FamilyWICId
        End Get
        Set(value As String)
            _FamilyWICId = value
        End Set
    End Property
    Dim _FamilyWICId As String

    ''' <summary>
    ''' An unset value is the Date default rather than Nothing, so callers cannot tell "not loaded"
    ''' from a real date by a null check.
    ''' </summary>
    <DataMember()> _
    Public Property OccurrenceDate As Date
        Get
            Return _OccurrenceDate
        End Get
        Set(value As Date)
            _OccurrenceDate = value
        End Set
    End Property
    Dim _OccurrenceDate As Date


    <DataMember()> _
    Public Property ActivityDescription As String
        Get
            Return _ActivityDescription
        End Get
        Set(value As String)
            _ActivityDescription = value
        End Set
    End Property
    Dim _ActivityDescription As String


    <DataMember()> _
    Public Property IndividualName As String
        Get
            Return _IndividualName
        End Get
        Set(value As String)
            _IndividualName = value
        End Set
    End Property
    Dim _IndividualName As String


    <DataMember()> _
    Public Property WICStaffNameModified As String
        Get
            Return _WICStaffNameModified
        End Get
        Set(value As String)
            _WICStaffNameModified = value
        End Set
    End Property
    Dim _WICStaffNameModified As String


    <DataMember()> _
    Public Property WICStaffNameCreated As String
        Get
            Return _WICStaffNameCreated
        End Get
        Set(value As String)
            _WICStaffNameCreated = value
        End Set
    End Property
    Dim _WICStaffNameCreated As String


    <DataMember()> _
    Public Property ActivityType As String
        Get
            Return _ActivityType
        End Get
        Set(value As String)
            _ActivityType = value
        End Set
    End Property
    Dim _ActivityType As String

    ''' <summary>
    ''' Stored as two values per staff role, a display name and a numeric ID, which are set
    ''' independently; nothing here keeps the name and ID in step.
    ''' </summary>
    <DataMember()> _
            Public Property WICStaffModifiedID As Integer
        Get
            Return _WICStaffModifiedID
        End Get
        Set(value As Integer)
            _WICStaffModifiedID = value
        End Set
    End Property
    Dim _WICStaffModifiedID As Integer

    <DataMember()> _
         Public Property WICStaffCreatedID As Integer
        Get
            Return _WICStaffCreatedID
        End Get
        Set(value As Integer)
            _WICStaffCreatedID = value
        End Set
    End Property
    Dim _WICStaffCreatedID As Integer


    ''' <summary>
    ''' Nullable so an entry can carry no individual, for example one that concerns the family
    ''' rather than a person; HasValue must be checked before reading Value.
    ''' </summary>
    <DataMember()> _
    Public Property IndividualID As Nullable(Of Integer)
        Get
            Return _IndividualID
        End Get
        Set(value As Nullable(Of Integer))
            _IndividualID = value
        End Set
    End Property
    Dim _IndividualID As Nullable(Of Integer)

    <DataMember()> _
    Public Property CardNumber As String
        Get
            Return _CardNumber
        End Get
        Set(value As String)
            _CardNumber = value
        End Set
    End Property
    Dim _CardNumber As String

    <DataMember()> _
    Public Property CardHolder As String
        Get
            Return _CardHolder
        End Get
        Set(value As String)
            _CardHolder = value
        End Set
    End Property
    Dim _CardHolder As String

    <DataMember()> _
    Public Property LaneNumber As String
        Get
            Return _LaneNumber
        End Get
        Set(value As String)
            _LaneNumber = value
        End Set
    End Property
    Dim _LaneNumber As String

    ''' <summary>
    ''' Decimal keeps money amounts exact and avoids binary floating-point rounding.
    ''' </summary>
    <DataMember()> _
    Public Property TotalPurchasePrice As Decimal
        Get
            Return _TotalPurchasePrice
        End Get
        Set(value As Decimal)
            _TotalPurchasePrice = value
        End Set
    End Property
    Dim _TotalPurchasePrice As Decimal
    <DataMember()> _
         Public Property DeactivateReason As String
        Get
            Return _DeactivateReason
        End Get
        Set(value As String)
            _DeactivateReason = value

        End Set
    End Property
    Dim _DeactivateReason As String
    <DataMember()> _
        Public Property ActivityTypeID As Integer
        Get
            Return _ActivityTypeID
        End Get
        Set(value As Integer)
            _ActivityTypeID = value
        End Set
    End Property
    Dim _ActivityTypeID As Integer
    ''' <summary>
    ''' The constructor fills this with an empty list, but the setter accepts Nothing, so code that
    ''' assigns it must not rely on it staying non-null.
    ''' </summary>
    <DataMember()> _
       Public Property EBTRedemptionTransactiondetail As List(Of EBTRedemptionTransactionDetail)
        Get
            Return _EBTRedemptionTransactiondetail
        End Get
        Set(value As List(Of EBTRedemptionTransactionDetail))
            _EBTRedemptionTransactiondetail = value

        End Set
    End Property
    Dim _EBTRedemptionTransactiondetail As List(Of EBTRedemptionTransactionDetail)

    <DataMember()>
    Public Property VendorWicId As String
        Get
            Return _VendorWicId
        End Get
        Set(value As String)
            _VendorWicId = value
        End Set
    End Property
    Dim _VendorWicId As String

    <DataMember()>
    Public Property VendorName As String
        Get
            Return _VendorName
        End Get
        Set(value As String)
            _VendorName = value
        End Set
    End Property
    Dim _VendorName As String

    ''' <summary>
    ''' Holds the farmers-market instrument as a nested object; it defaults to Nothing when the
    ''' entry has none.
    ''' </summary>
    <DataMember()>
    Public Property FarmersMarketFI As FarmersMarketFoodInstrument
        Get
            Return _FarmersMarketFI
        End Get
        Set(value As FarmersMarketFoodInstrument)
            _FarmersMarketFI = value
        End Set
    End Property
    Dim _FarmersMarketFI As FarmersMarketFoodInstrument

    <DataMember()>
    Public Property AdditionalInfo As String
        Get
            Return _AdditionalInfo
        End Get
        Set(value As String)
            _AdditionalInfo = value
        End Set
    End Property
    Dim _AdditionalInfo As String

    ''' <summary>
    ''' Starting with an empty list lets callers append detail lines without a null check.
    ''' DataContract deserialization does not run constructors, so a deserialized instance holds
    ''' whatever list the payload carried, possibly Nothing.
    ''' </summary>
    Public Sub New()
        EBTRedemptionTransactiondetail = New List(Of EBTRedemptionTransactionDetail)
    End Sub

    ''' <summary>
    ''' Same query as GetAllActivityJournalHistory narrowed by one activity ID; both pass the
    ''' individual list, family, date range and the EBT, disconnected and all-participant flags
    ''' straight to the care-plan data service in the same order, so changing a parameter order here
    ''' must match the service signature.
    ''' </summary>
    Public Function GetSingleActivityJournalHistory(IndividualIDs As List(Of Integer), Activityid As Integer, FamilyID As Integer, StartDate As Date, EndDate As Date, IsEBTEnabled As Boolean, IsDisconnected As Boolean, IsSelectedAllParticipant As Boolean) As List(Of JournalTransactionHistory)
        Return DataServicesFactory.GetCarePlanDataService().GetSelectedActivityHistory(IndividualIDs, Activityid, FamilyID, StartDate, EndDate, IsEBTEnabled, IsDisconnected, IsSelectedAllParticipant)
    End Function
    Public Function GetAllActivityJournalHistory(IndividualIDs As List(Of Integer), FamilyID As Integer, StartDate As Date, EndDate As Date, IsEBTEnabled As Boolean, IsDisconnected As Boolean, IsSelectedAllParticipant As Boolean) As List(Of JournalTransactionHistory)
        Return DataServicesFactory.GetCarePlanDataService().GetAllActivityHistory(IndividualIDs, FamilyID, StartDate, EndDate, IsEBTEnabled, IsDisconnected, IsSelectedAllParticipant)
    End Function
    ''' <summary>
    ''' Each Get...Information method below takes the ID of one related record and returns that
    ''' record as its own model type, so a caller can open the detail behind a journal entry; they
    ''' do no checking of the ID and return whatever the service returns.
    ''' </summary>
    Public Function GetCertificationInformation(CertificationID As Integer) As Certification
        Return DataServicesFactory.GetCarePlanDataService().GetCertificationInformation(CertificationID)
    End Function

    Public Function GetNutritionEducationInformation(NutritionID As Integer) As NutritionEducationContactDetail
        Return DataServicesFactory.GetCarePlanDataService().GetNutritionEducationInformation(NutritionID)
    End Function
    Public Function GetBreastPumpInformation(BreastPumpIssuanceContactID As Integer) As BreastPumpIssuanceContact
        Return DataServicesFactory.GetCarePlanDataService().GetBreastPumpInformation(BreastPumpIssuanceContactID)
    End Function
    Public Function GetReferralInformation(ReferralContactDetailID As Integer) As ReferralContactDetail
        Return DataServicesFactory.GetCarePlanDataService().GetReferralInformation(ReferralContactDetailID)
    End Function
    Public Function GetPeerInformation(PeerID As Integer) As BreastFeedingPeerCounseling
        Return DataServicesFactory.GetCarePlanDataService().GetPeerInformation(PeerID)
    End Function
    Public Function GetGoalsInformation(CarePlanGoalAssignedID As Integer) As CarePlanGoalAssigned
        Return DataServicesFactory.GetCarePlanDataService().GetGoalsInformation(CarePlanGoalAssignedID)
    End Function
    Public Function GetFoodInstrumentInformation(FoodInstrumentID As Integer) As FoodInstrument
        Return DataServicesFactory.GetCarePlanDataService().GetFoodInstrumentInformation(FoodInstrumentID)
    End Function
    Public Function GetFoodPrescribedInformation(FoodPrescribedID As Integer) As FoodPrescriptionDetail
        Return DataServicesFactory.GetCarePlanDataService().GetFoodPrescribedInformation(FoodPrescribedID)
    End Function
    ''' <summary>
    ''' The service method called here is GetCardIssuanceInformation; the extra "IDEBT" in this
    ''' wrapper's name has no counterpart in the call.
    ''' </summary>
    Public Function GetIDEBTCardIssuanceInformation(CardIssuanceID As Integer) As CardIssuance
        Return DataServicesFactory.GetCarePlanDataService().GetCardIssuanceInformation(CardIssuanceID)
    End Function
    ''' <summary>
    ''' Uses the same card issuance ID as GetIDEBTCardIssuanceInformation but calls the service's
    ''' CardDeactivationInformation, returning the deactivation record for that card.
    ''' </summary>
    Public Function GetCardDeactivationInformation(CardIssuanceID As Integer) As CardDeactivation
        Return DataServicesFactory.GetCarePlanDataService().CardDeactivationInformation(CardIssuanceID)
    End Function

    Public Function GetTransferLogClinicInformation(TransferLogClinicID As Integer) As TransferLogClinic
        Return DataServicesFactory.GetCarePlanDataService().GetTransferLogClinicInformation(TransferLogClinicID)
    End Function
    Public Function GetTransferLogFamilyInformation(TransferLogFamilyID As Integer) As TransferLogFamily
        Return DataServicesFactory.GetCarePlanDataService().GetTransferLogFamilyInformation(TransferLogFamilyID)
    End Function

    ''' <summary>
    ''' The only method here that uses the food data service instead of the care-plan one, and it
    ''' returns every detail line for a prescription rather than a single record.
    ''' </summary>
    Public Function GetFoodPrescriptionDetailsForPrescription(FoodPrescribedID As Integer) As List(Of FoodPrescriptionDetail)
        Return DataServicesFactory.GetFoodDataService.GetFoodPrescriptionDetailsForPrescription(FoodPrescribedID)
    End Function
End Class
