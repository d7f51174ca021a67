' Records one EBT benefit entry tied to a benefit activity file by ID, linking the EBT family,
' card and clinic identifiers to local family, individual, clinic and food instrument IDs, with
' per-category quantities in its detail list. The detail list is created on first read, and the
' linked FoodInstrument is loaded by ID on first read and then cached. Shared methods hand
' batches, single lookups and issued and voided summaries to the food data service.
Imports System.Runtime.Serialization

<DataContract>
Public Class EBTBenefitActivity
    Inherits ModelBase


    <DataMember> Public Property EBTBenefitActivityFileID As Integer
    <DataMember> Public Property ParticipationMonthID As Integer
    <DataMember> Public Property EBTFamilyId As String
    <DataMember> Public Property FamilyID As Integer?
    <DataMember> Public Property IndividualID As Integer?
    <DataMember> Public Property MockParticipantID As Integer?
    <DataMember> Public Property UniqueBenefitId As Decimal
    <DataMember> Public Property FoodInstrumentID As Integer?
    <DataMember> Public Property IsDebit As Boolean
    <DataMember> Public Property EBTCardNumber As String
    <DataMember> Public Property EBTClinicId As String
    <DataMember> Public Property ClinicID As Integer?
    <DataMember> Public Property FirstUseDate As DateTime
    <DataMember> Public Property LastUseDate As DateTime
    <DataMember> Public Property BenefitReasonID As Integer
    <DataMember> Public Property IsReconciled As Boolean
    <DataMember> Public Property BenefitAdjustmentDatetime As DateTime

    Private m_EBTBenefitActivityDetails As List(Of EBTBenefitActivityDetail)
    <DataMember> Public Overridable Property EBTBenefitActivityDetails As List(Of EBTBenefitActivityDetail)
        Get
            If m_EBTBenefitActivityDetails Is Nothing Then
                m_EBTBenefitActivityDetails = New List(Of EBTBenefitActivityDetail)
            End If

            Return m_EBTBenefitActivityDetails
        End Get
        Set(ByVal value As List(Of EBTBenefitActivityDetail))
            ' Stores the given list itself rather than a copy; assigning Nothing makes the next
            ' read create an empty list.
            m_EBTBenefitActivityDetails = value
        End Set
    End Property

    Private m_FoodInstrument As FoodInstrument
    Public Property FoodInstrument() As FoodInstrument
        Get
            ' Fetches only when nothing is cached and an ID exists; a fetched object is kept even
            ' if FoodInstrumentID later changes, and a Nothing result is fetched again on the next
            ' read.
            If m_FoodInstrument Is Nothing AndAlso FoodInstrumentID.HasValue Then
                m_FoodInstrument = Tormevo.Model.FoodInstrument.GetFoodInstrument(FoodInstrumentID.Value)
            End If

            Return m_FoodInstrument
        End Get
        Set(ByVal value As FoodInstrument)
            ' Setting the object does not update FoodInstrumentID.
            m_FoodInstrument = value
        End Set
    End Property

    Public Shared Function SaveEBTDailyBenefitTransaction(EbtDailyBenefitTransactionList As List(Of EBTBenefitActivity)) As Tuple(Of Boolean, String)
        Return DataServicesFactory.GetFoodDataService.SaveEBTDailyBenefitTransaction(EbtDailyBenefitTransactionList)
    End Function

    ''' <summary>
    ''' Results come back through the two ByRef lists, which the data service may fill or replace.
    ''' </summary>
    Public Shared Sub GetEBTBenefitActivityDetails(ByRef FoodBenefitsIssued As List(Of CatHelper), ByRef FoodBenefitsVoided As List(Of CatHelper), ParticipationMonth As ParticipationMonth, StateAgencyID As Integer)
        DataServicesFactory.GetFoodDataService.GetEBTBenefitActivityDetails(FoodBenefitsIssued, FoodBenefitsVoided, ParticipationMonth, StateAgencyID)
    End Sub

    Public Shared Function GetEBTBenefitActivitybyId(id As Integer) As EBTBenefitActivity
        Return DataServicesFactory.GetFoodDataService.GetEBTBenefitActivitybyId(id)
    End Function

End Class
