' Holds one clinic's month-end close record for a participation month and carries it over
' data-contract serialization. The record covers who closed or reopened the month and when,
' enrollment and participation counts, food cost and rebate amounts, and nullable counts and
' amounts for FI and FM voucher processing. It links to its participation month through a foreign
' key, and the related ParticipationMonth object is loaded on first read and dropped whenever the
' key changes. Shared methods pass their work to the finance data service returned by
' DataServicesFactory. One reopens a month for all clinics of a state agency, and two fetch lists
' of these records across a range of participation months.
Imports Tormevo.Framework
Imports System.Runtime.Serialization
Imports Tormevo.Framework.Settings

''' <summary>
''' Under DataContract only members marked DataMember are serialized, so the lazily loaded
''' ParticipationMonth travels only as its ID and is fetched again on the receiving side.
''' </summary>
<DataContract()>
Public Class MonthEndCloseClinic
  Inherits ModelBase

  Public Sub New()
    ' No field is initialised here, so every field starts at its type default. Counts and amounts
    ' start at zero, MonthClosedOnDateTime at Date.MinValue, IsMonthReopen at False, and the
    ' nullable members at Nothing.
    MyBase.New
  End Sub
 
#Region " Business Properties and Methods "

  ''' <summary>
  '''  ClinicID
  ''' </summary>
  <DataMember()> Public Property ClinicID() As Int32
    Get
      Return _ClinicID
    End Get
    Set(ByVal value As Int32)
      _ClinicID = value
    End Set
  End Property
  ''' <summary>
  ''' Unlike ParticipationMonthID, changing this key does no change detection and clears no cached
  ''' object.
  ''' </summary>
  Private _ClinicID As Int32

  ''' <summary>
  '''  MonthClosedByAppUserID
  ''' </summary>
  <DataMember()> Public Property MonthClosedByAppUserID() As Int32
    Get
      Return _MonthClosedByAppUserID
    End Get
    Set(ByVal value As Int32)
      _MonthClosedByAppUserID = value
    End Set
  End Property
  Private _MonthClosedByAppUserID As Int32

  ''' <summary>
  '''  MonthClosedOnDateTime
  ''' </summary>
  <DataMember()> Public Property MonthClosedOnDateTime() As Date
    Get
      Return _MonthClosedOnDateTime
    End Get
    Set(ByVal value As Date)
      _MonthClosedOnDateTime = value
    End Set
  End Property
  ''' <summary>
  ''' This is a plain Date, not a nullable one, so an unset close time reads as Date.MinValue rather
  ''' than Nothing; callers cannot test it for Nothing.
  ''' </summary>
  Private _MonthClosedOnDateTime As Date

  ''' <summary>
  ''' To allow for month-reopen functionality at clinic level
  ''' </summary>
  <DataMember()> Public Property IsMonthReopen() As Boolean
    Get
      Return _IsMonthReopen
    End Get
    Set(ByVal value As Boolean)
      _IsMonthReopen = value
    End Set
  End Property
  ''' <summary>
  ''' Nothing in this class keeps this flag consistent with MonthReopenByAppUserID and
  ''' MonthReopenOnDateTime; each setter only stores its own value.
  ''' </summary>
  Private _IsMonthReopen As Boolean


  ''' <summary>
  '''  MonthReopenByAppUserID
  ''' </summary>
  <DataMember()> Public Property MonthReopenByAppUserID() As System.Nullable(Of Integer)
    Get
      Return _MonthReopenByAppUserID
    End Get
    Set(ByVal value As System.Nullable(Of Integer))
      _MonthReopenByAppUserID = value
    End Set
  End Property
  ''' <summary>
  ''' Being nullable, this can tell "never reopened" (Nothing) apart from a user ID, which the
  ''' non-nullable MonthClosedByAppUserID cannot.
  ''' </summary>
  Private _MonthReopenByAppUserID As System.Nullable(Of Integer)

  ''' <summary>
  '''  MonthReopenOnDateTime
  ''' </summary>
  <DataMember()> Public Property MonthReopenOnDateTime() As System.Nullable(Of Date)
    Get
      Return _MonthReopenOnDateTime
    End Get
    Set(ByVal value As System.Nullable(Of Date))
      _MonthReopenOnDateTime = value
    End Set
  End Property
  Private _MonthReopenOnDateTime As System.Nullable(Of Date)

  ''' <summary>
  '''  EnrollmentCount
  ''' </summary>
  <DataMember()> Public Property EnrollmentCount() As Int32
    Get
      Return _EnrollmentCount
    End Get
    Set(ByVal value As Int32)
      _EnrollmentCount = value
    End Set
  End Property
  Private _EnrollmentCount As Int32

  ''' <summary>
  '''  ParticipationCount
  ''' </summary>
  <DataMember()> Public Property ParticipationCount() As Int32
    Get
      Return _ParticipationCount
    End Get
    Set(ByVal value As Int32)
      _ParticipationCount = value
    End Set
  End Property
  Private _ParticipationCount As Int32

  ''' <summary>
  '''  FoodInstrumentCost
  ''' </summary>
  <DataMember()> Public Property FoodInstrumentCost() As Decimal
    Get
      Return _FoodInstrumentCost
    End Get
    Set(ByVal value As Decimal)
      _FoodInstrumentCost = value
    End Set
  End Property
  Private _FoodInstrumentCost As Decimal

  ''' <summary>
  '''  AverageFoodCost
  ''' </summary>
  <DataMember()> Public Property AverageFoodCost() As Decimal
    Get
      Return _AverageFoodCost
    End Get
    Set(ByVal value As Decimal)
      _AverageFoodCost = value
    End Set
  End Property
  ''' <summary>
  ''' Stored as given, not derived here from FoodInstrumentCost and ParticipationCount, so changing
  ''' either of those leaves this value unchanged.
  ''' </summary>
  Private _AverageFoodCost As Decimal

  ''' <summary>
  '''  RebateAmount
  ''' </summary>
  <DataMember()> Public Property RebateAmount() As Decimal
    Get
      Return _RebateAmount
    End Get
    Set(ByVal value As Decimal)
      _RebateAmount = value
    End Set
  End Property
  Private _RebateAmount As Decimal

  ''' <summary>
  ''' FIIssued
  ''' </summary>
  <DataMember()>
  Public Property FIIssued() As Integer?
      Get
          Return _FIIssued
      End Get
      Set(ByVal value As Integer?)
          _FIIssued = value
      End Set
  End Property
  ''' <summary>
  ''' The FI and FM counts are Integer?, so a missing figure is Nothing rather than zero. VB
  ''' arithmetic on nullables yields Nothing when either operand is Nothing, so adding FIIssued and
  ''' FIVoided when one is unset gives Nothing, not a partial sum.
  ''' </summary>
  Private _FIIssued As Integer?

  ''' <summary>
  ''' FIRedeemed
  ''' </summary>
  <DataMember()>
  Public Property FIRedeemed() As Integer?
      Get
          Return _FIRedeemed
      End Get
      Set(ByVal value As Integer?)
          _FIRedeemed = value
      End Set
  End Property
  Private _FIRedeemed As Integer?

  ''' <summary>
  ''' FIVoided
  ''' </summary>
  <DataMember()>
  Public Property FIVoided() As Integer?
      Get
          Return _FIVoided
      End Get
      Set(ByVal value As Integer?)
          _FIVoided = value
      End Set
  End Property
  Private _FIVoided As Integer?

  ''' <summary>
  ''' FICancelled
  ''' </summary>
  <DataMember()>
  Public Property FICancelled() As Integer?
      Get
          Return _FICancelled
      End Get
      Set(ByVal value As Integer?)
          _FICancelled = value
      End Set
  End Property
  Private _FICancelled As Integer?

  ''' <summary>
  ''' FIUnmatched
  ''' </summary>
  <DataMember()>
  Public Property FIUnmatched() As Integer?
      Get
          Return _FIUnmatched
      End Get
      Set(ByVal value As Integer?)
          _FIUnmatched = value
      End Set
  End Property
  Private _FIUnmatched As Integer?

  ''' <summary>
  ''' FIRedemptionAmountPaid
  ''' </summary>
  <DataMember()>
  Public Property FIRedemptionAmountPaid() As Decimal?
      Get
          Return _FIRedemptionAmountPaid
      End Get
      Set(ByVal value As Decimal?)
          _FIRedemptionAmountPaid = value
      End Set
  End Property
  Private _FIRedemptionAmountPaid As Decimal?

  ''' <summary>
  ''' FMVouchersIssued
  ''' </summary>
  <DataMember()>
  Public Property FMVouchersIssued() As Integer?
      Get
          Return _FMVouchersIssued
      End Get
      Set(ByVal value As Integer?)
          _FMVouchersIssued = value
      End Set
  End Property
  Private _FMVouchersIssued As Integer?

  ''' <summary>
  ''' FMVouchersRedeemed
  ''' </summary>
  <DataMember()>
  Public Property FMVouchersRedeemed() As Integer?
      Get
          Return _FMVouchersRedeemed
      End Get
      Set(ByVal value As Integer?)
          _FMVouchersRedeemed = value
      End Set
  End Property
  Private _FMVouchersRedeemed As Integer?

  ''' <summary>
  ''' FMVouchersVoided
  ''' </summary>
  <DataMember()>
  Public Property FMVouchersVoided() As Integer?
      Get
          Return _FMVouchersVoided
      End Get
      Set(ByVal value As Integer?)
          _FMVouchersVoided = value
      End Set
  End Property
  Private _FMVouchersVoided As Integer?

  ''' <summary>
  ''' FMVouchersExpired
  ''' </summary>
  <DataMember()>
  Public Property FMVouchersExpired() As Integer?
      Get
          Return _FMVouchersExpired
      End Get
      Set(ByVal value As Integer?)
          _FMVouchersExpired = value
      End Set
  End Property
  Private _FMVouchersExpired As Integer?

  ''' <summary>
  ''' FMRedemptionAmount
  ''' </summary>
  <DataMember()>
  Public Property FMRedemptionAmount() As Decimal?
      Get
          Return _FMRedemptionAmount
      End Get
      Set(ByVal value As Decimal?)
          _FMRedemptionAmount = value
      End Set
  End Property
  Private _FMRedemptionAmount As Decimal?

  ''' <summary>
  ''' TotalFIProcessed
  ''' </summary>
  <DataMember()>
  Public Property TotalFIProcessed() As Integer?
      Get
          Return _TotalFIProcessed
      End Get
      Set(ByVal value As Integer?)
          _TotalFIProcessed = value
      End Set
  End Property
  ''' <summary>
  ''' The totals are stored independently and are not summed from the individual FI or FM counts in
  ''' this class, so they can disagree with them.
  ''' </summary>
  Private _TotalFIProcessed As Integer?

  ''' <summary>
  ''' TotalFISettlementAmountRequested
  ''' </summary>
  <DataMember()>
  Public Property TotalFISettlementAmountRequested() As Decimal?
      Get
          Return _TotalFISettlementAmountRequested
      End Get
      Set(ByVal value As Decimal?)
          _TotalFISettlementAmountRequested = value
      End Set
  End Property
  Private _TotalFISettlementAmountRequested As Decimal?

  ''' <summary>
  ''' TotalFMVouchersProcessed
  ''' </summary>
  <DataMember()>
  Public Property TotalFMVouchersProcessed() As Integer?
      Get
          Return _TotalFMVouchersProcessed
      End Get
      Set(ByVal value As Integer?)
          _TotalFMVouchersProcessed = value
      End Set
  End Property
  Private _TotalFMVouchersProcessed As Integer?

  ''' <summary>
  ''' TotalFMVouchersAmountRequested
  ''' </summary>
  <DataMember()>
  Public Property TotalFMVouchersAmountRequested() As Decimal?
      Get
          Return _TotalFMVouchersAmountRequested
      End Get
      Set(ByVal value As Decimal?)
          _TotalFMVouchersAmountRequested = value
      End Set
  End Property
  Private _TotalFMVouchersAmountRequested As Decimal?


#End Region

#Region " Parent Properties and Methods "

  ''' <summary>
  ''' ParticipationMonthID property (foreign key; not null)
  ''' </summary>
  <DataMember()> _
  Public Property ParticipationMonthID() As Integer
    Get
      Return m_ParticipationMonthID
    End Get
    Set(ByVal value As Integer)
      ' Set value and detect changes.
      If Not Equals(m_ParticipationMonthID, value) Then
        ' Only a real change reaches this point, so assigning the same ID again keeps the cached
        ' ParticipationMonth and avoids another fetch.
        m_ParticipationMonthID = value

        ' Clear lazy-load value for this foreign key change.
        m_ParticipationMonth = Nothing
      End If
    End Set
  End Property
  ''' <summary>
  ''' A value of zero, the default, counts as "no month". The ParticipationMonth getter only fetches
  ''' when this ID is greater than zero.
  ''' </summary>
  Private m_ParticipationMonthID As Integer

  ''' <summary>
  ''' Related ParticipationMonth (based on ParticipationMonthID foreign key)
  ''' </summary>
  Public ReadOnly Property ParticipationMonth() As ParticipationMonth
    Get
      ' Lazy-load if the foreign key is set and the value is not currently
      '    available.
      If (m_ParticipationMonth Is Nothing) And (Me.ParticipationMonthID > 0) Then
        ' Worked example: with ParticipationMonthID = 7, the first read fetches month 7 and caches
        ' it, and later reads return the cached object. After the ID is set to 8, the cache is
        ' cleared and the next read fetches month 8. If the fetch itself returns Nothing, the
        ' cache stays empty and every read tries again.
        m_ParticipationMonth = Tormevo.Model.ParticipationMonth.GetParticipationMonth(Me.ParticipationMonthID)
      End If
      ' For an ID of zero or below, no fetch happens and this returns Nothing.
      Return m_ParticipationMonth
    End Get
  End Property
  ''' <summary>
  ''' This cache is not a DataMember, so a deserialized instance starts with it empty and loads it
  ''' on first access.
  ''' </summary>
  Private m_ParticipationMonth As ParticipationMonth

#End Region

#Region " Custom Methods "
  ''' <summary>
  ''' Reopens the participation month for all clinics of the state agency.
  ''' </summary>
  Public Shared Sub ReOpenMonthForAllClinics(ParticipationMonthID As Int32, StateAgencyID As Int32, AppUserID As Int32)

    ' The reopen is done entirely by the data service. Instances of this class already in memory
    ' are not touched, so their IsMonthReopen and reopen fields keep their old values until
    ' fetched again.
    DataServicesFactory.GetFinanceDataService().ReOpenMonthForAllClinics(ParticipationMonthID, StateAgencyID, AppUserID)

  End Sub


  ''' <summary>
  ''' Returns the records for one clinic across a span of participation month IDs. The bounds are
  ''' passed through unchanged with no check that the start ID is not above the end ID, and how the
  ''' range is applied is decided by the data service.
  ''' </summary>
  Public Shared Function GetInRange(ByVal ClinicID As Int32, ByVal StartParticipationMonthID As Int32, ByVal EndParticipationMonthID As Int32) As IList(Of MonthEndCloseClinic)

    ' Fetch the corresponding range of month end close records from the server and 
    '     returns it to the consumer.
    Return DataServicesFactory.GetFinanceDataService().GetMonthEndCloseClinicListInRangeByParticipationMonth(ClinicID, StartParticipationMonthID, EndParticipationMonthID)

  End Function

  ''' <summary>
  ''' Same shape as GetInRange, but the records are selected by LocalAgencyID rather than by a
  ''' single clinic. Callers tell the returned items apart by each record's own ClinicID.
  ''' </summary>
  Public Shared Function GetInRangeByLocalAgency(ByVal LocalAgencyID As Int32, ByVal StartParticipationMonthID As Int32, ByVal EndParticipationMonthID As Int32) As IList(Of MonthEndCloseClinic)

    ' Fetch the corresponding range of month end close records from the server and 
    '     returns it to the consumer.
    Return DataServicesFactory.GetFinanceDataService().GetMonthEndCloseClinicListInRangeByParticipationMonthAndLocalAgency(LocalAgencyID, StartParticipationMonthID, EndParticipationMonthID)

  End Function

#End Region

End Class
