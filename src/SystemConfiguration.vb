Imports Tormevo.Logging
Imports Tormevo.Model.Codes.Enums
Imports System.Reflection

''' <summary>
''' This attribute serves runtime binary serialization. The XML load and save in this class rely
''' on XmlSerializer, which ignores shared fields such as m_SystemConfiguration.
''' </summary>
<Serializable()> _
Public Class SystemConfiguration
    ''' <summary>
    ''' This instance is shared by the whole application domain and replaced whole on each
    ''' reload. It is never updated in place.
    ''' </summary>
    Private Shared m_SystemConfiguration As SystemConfiguration
    Private Shared m_LastRefresh As Date
    ''' <summary>
    ''' The value is in minutes and is compared with DateDiff(DateInterval.Minute, ...) in
    ''' Current.
    ''' </summary>
    Private Const m_WaitTime As Integer = 5
    ''' <summary>
    ''' This one lock guards both the refresh in Current and the load in Initialize.
    ''' </summary>
    Private Shared m_SyncLockObject As New Object

    ''' <summary>
    ''' Shared field initializers run in the order they are written. The factory must be
    ''' declared before m_Logger, or Resolve would be called on Nothing.
    ''' </summary>
    Private Shared m_LoggerFactory As ILoggerFactory = New LoggerFactory
    Private Shared m_Logger As ILogger = m_LoggerFactory.Resolve(GetType(SystemConfiguration))

    ''' <summary>
    ''' Every caller gets the same shared instance. The first access loads it. Later accesses
    ''' replace it with a fresh load once more than m_WaitTime minutes have passed since the
    ''' last refresh. Changes made to the returned object are seen by all callers until that
    ''' reload replaces the object. They are lost at that point unless Save was called first.
    ''' </summary>
    Public Shared ReadOnly Property Current() As SystemConfiguration
        Get
            ' This logs on every access, including the two reads of Current inside
            ' GetBooleanValue.
            m_Logger.Log(New LogMessage().WithMethodEntryText("Entry()", "Current"))

            If m_SystemConfiguration Is Nothing Then
                Initialize()

                ' The stamp is only set after Initialize returns. If the first load throws,
                ' the instance stays Nothing and the next access retries at once.
                m_LastRefresh = Now
            Else  ' If m_SystemConfiguration Is Nothing Then 

                ' The difference must be greater than 5 minutes. A difference of exactly 5
                ' keeps the cached instance.
                If DateDiff(DateInterval.Minute, m_LastRefresh, Now) > m_WaitTime Then
                    ' The stamp is moved before the reload starts. Callers arriving while the
                    ' reload runs see a fresh stamp and do not start another reload.
                    m_LastRefresh = Now

                    ' The reset and the reload happen under one lock. Initialize, re-entering
                    ' the same lock, therefore always sees Nothing and fetches new text.
                    SyncLock m_SyncLockObject

                        'reset the system configuration
                        m_SystemConfiguration = Nothing

                        'reload the most current system configuration file
                        Initialize()

                    End SyncLock

                End If ' If DateDiff(DateInterval.Minute, m_LastRefresh, Now) > m_WaitTime Then

            End If ' If m_SystemConfiguration Is Nothing Then 

            ' When a reload throws after the reset, the exception propagates and
            ' m_SystemConfiguration is left as Nothing until a later access loads it.
            ' A caller that finds Nothing here waits on the lock for the running reload.
            Dim currentConfiguration As SystemConfiguration = m_SystemConfiguration
            If currentConfiguration Is Nothing Then
                SyncLock m_SyncLockObject
                    Initialize()
                    currentConfiguration = m_SystemConfiguration
                End SyncLock
            End If
            Return currentConfiguration
        End Get
    End Property

    ''' <summary>
    ''' Initialize the system configuration
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared Sub Initialize()

        ' Current already holds this lock when it calls Initialize during a refresh. VB
        ' SyncLock uses a re-entrant monitor, so the same thread takes it again without
        ' blocking.
        SyncLock m_SyncLockObject

            m_Logger.Log(New LogMessage().WithMethodEntryText("Entry()", "Initialize"))

            ' This second check runs under the lock. A thread that waited here while another
            ' thread finished a load finds the instance already set and does not fetch it
            ' again.
            If m_SystemConfiguration Is Nothing Then

                Dim loginDataservice As ILoginDataService = DataServicesFactory.GetLoginDataservice()
                ' This text comes from the login data service, while Save writes through the
                ' common data service. Both must refer to the same stored configuration for a
                ' save to be read back.
                Dim systemConfiguration As String = loginDataservice.GetSystemConfiguration()

                ' Only Nothing takes this path, and it yields an instance that holds only the
                ' constructor defaults. An empty or malformed string goes to Deserialize
                ' instead, which throws. In that case m_SystemConfiguration stays Nothing and
                ' the next access to Current tries the load again.
                If systemConfiguration Is Nothing Then
                    'this occurs when the system is better deployed and we need to load the configuration again
                    m_SystemConfiguration = New SystemConfiguration
                Else  ' If systemconfiguration Is Nothing Then 
                    ' The serializer type is fixed to SystemConfiguration, so the stored XML
                    ' must have this class as its root.
                    Dim reader As New Xml.Serialization.XmlSerializer(GetType(SystemConfiguration))
                    Dim file As New IO.StringReader(systemConfiguration)

                    'return the current system configuration
                    m_SystemConfiguration = CType(reader.Deserialize(file), SystemConfiguration)
                    file.Close()
                End If 'If systemconfiguration Is Nothing Then 
            End If 'If m_SystemConfiguration Is Nothing Then 

        End SyncLock

    End Sub

    ''' <summary>
    ''' Retrieve the boolean value for a property by name. 'returns nothing for a value that does not exist
    ''' </summary>
    ''' <param name="name"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function GetBooleanValue(name As String) As Boolean?
        ' Nothing is the "unknown" result. GetEnabledValue and GetDisabledValue treat it as
        ' enabled.
        GetBooleanValue = Nothing

        'get the current configuration
        If SystemConfiguration.Current IsNot Nothing Then

            'find the property with the name
            Dim bindingFlags As BindingFlags = BindingFlags.IgnoreCase Or BindingFlags.Static Or BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.SetProperty
            ' The lookup ignores case and matches public shared or instance properties, so
            ' "isebtenabled" finds IsEBTEnabled. Public fields such as IsYearInterval are not
            ' properties, so they are never found here.
            Dim sysConfigProp As PropertyInfo = GetType(SystemConfiguration).GetProperty(name, bindingFlags)

            If sysConfigProp Is Nothing = False Then

                ' Only Boolean and Boolean? properties produce a value. Any other property
                ' type, or a name with no match, leaves the result as Nothing.
                If sysConfigProp.PropertyType.Equals(GetType(Boolean)) Then

                    'return the boolean value
                    GetBooleanValue = CBool(sysConfigProp.GetValue(SystemConfiguration.Current, Nothing))

                ElseIf sysConfigProp.PropertyType.Equals(GetType(Boolean?)) = True Then

                    'return the boolean value
                    GetBooleanValue = CType(sysConfigProp.GetValue(SystemConfiguration.Current, Nothing), Boolean?)

                End If

            End If

        End If ' If SystemConfiguration.Current IsNot Nothing Then

    End Function

    ''' <summary>
    ''' Retrieve the enabled value for a property by name.
    ''' </summary>
    ''' <param name="Name"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetEnabledValue(Name As String) As Boolean

        'get the current configuration
        Dim result As Boolean? = GetBooleanValue(Name)

        ' A missing name, a non-Boolean property or an unset Boolean? all count as enabled.
        ' Only a stored False gives False.
        If result.IsEmpty() OrElse result = True Then
            GetEnabledValue = True
        Else
            GetEnabledValue = False
        End If

    End Function
    ''' <summary>
    ''' Retrieve the disabled value for a property by name.
    ''' </summary>
    ''' <param name="Name"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetDisabledValue(Name As String) As Boolean

        'get the current configuration
        Dim result As Boolean? = GetBooleanValue(Name)

        ' This is always the negation of GetEnabledValue. A stored False gives True here. A
        ' stored True, an unknown name or an unset value gives False.
        If result.IsEmpty() OrElse result = True Then
            GetDisabledValue = False
        Else
            GetDisabledValue = True
        End If

    End Function

    Public Property ActiveNumberOfDaysPriceSurvey As Integer
    Public Property NumberActiveVendorSurveyForAssessment As Integer
    Public Property ExamineFMFunds As Boolean
    Public Property StatewideAveragePerUPCComparedToCategory As Decimal
    Public Property VendorAnnualTrainingDueDays As Integer
    Public Property VendorMandatoryTrainingDueDays As Integer


    ''' <summary>
    ''' EBT Properties
    ''' </summary>
    ''' <remarks></remarks>
    ''' 
    Public Property TormevoReleaseSourceLocation As String

    ''' <summary>
    ''' Local Ebt State Agency Code from UserDefinedList - should correspond to State or Agency
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property EBTStateFIPSCode As Integer

    Public Property ProrationTypeID As Integer

    Public Property SelectedMonth As String

    Public Property SelectedDay As Integer

    ''' <summary>
    ''' XmlSerializer stores this enum by member name, so the stored text holds a day name
    ''' rather than a number.
    ''' </summary>
    Public Property EnvironmentalHealthLabExecutionDay As DayOfWeek

    Public Property MonitoringPercent As Integer

    Public Property ApplicationExpiryDays As Integer

    Public Property RequireHtWtWhenNotPhysicalyPresent As Boolean

    Public Property RequireBiochemical As Boolean

    Public Property PendingIncomeProof As Boolean

    Public Property PendingIdentityProof As Boolean

    Public Property CollectLeadTest As Boolean

    Public Property PendingPregnancyProof As Boolean

    Public Property PendingResidencyProof As Boolean

    Public Property RequirePregnancyProof As Boolean

    Public Property RequireBioWhenNotPresent As Boolean

    Public Property TechnicalSupportEmail As String

    Public Property DefaultAdjunctProgram As Integer

    Public Property IsChildHCControlRequired As Boolean

    Public Property AnthropometricCutOffDays As Integer

    Public Property BioChemicalCutOffDays As Integer

    ''' <summary>The account number we should use when printing checks.</summary>
    ''' <value>Integer</value>
    ''' <returns>Integer</returns>
    Public Property CheckAccountNumber As Integer

    ''' <summary>The routing number we should use when printing checks.</summary>
    ''' <value>Integer</value>
    ''' <returns>Integer</returns>
    Public Property CheckRoutingNumber As String

    ''' <summary>The first check number we should use when printing checks.</summary>
    ''' <value>Integer</value>
    ''' <returns>Integer</returns>
    Public Property CheckBlockLength As Integer

    ''' <summary>
    ''' The raw field may hold 0 or a negative value. Read it only through the property, which
    ''' applies the default.
    ''' </summary>
    Private m_MaximumNumberofFoodItemsAllowedPerCheck As Integer

    Public Property MaximumNumberofFoodItemsAllowedPerCheck As Integer
        Get
            ' A stored value of 0 or less reads as 18. For example, an unset field, 0 or -1
            ' all give 18. The raw value stays in the field, but Save writes 18.
            Return If(m_MaximumNumberofFoodItemsAllowedPerCheck > 0, m_MaximumNumberofFoodItemsAllowedPerCheck, 18)
        End Get
        Set(value As Integer)
            m_MaximumNumberofFoodItemsAllowedPerCheck = value
        End Set
    End Property

    Private m_MaximumNumberOfLinesAllowedPerCheck As Integer

    Public Property MaximumNumberOfLinesAllowedPerCheck As Integer
        Get
            ' A stored value of 0 or less reads as 20. Save writes that 20 back as a stored
            ' value.
            Return If(m_MaximumNumberOfLinesAllowedPerCheck > 0, m_MaximumNumberOfLinesAllowedPerCheck, 20)
        End Get
        Set(value As Integer)
            m_MaximumNumberOfLinesAllowedPerCheck = value
        End Set
    End Property


    Public Property NoOfDaysBeforeRecertificationStarts As Integer
    Public Property IssuanceFrequency As Integer


    Public Property IsSuggestDefaultFormulaAmount As Boolean

    Public Property IsMonthBasedIssuanceCycle As Boolean

    ''' <summary>
    ''' Indicates whether Increase in Formula Amounts Mid-Month is possible or not
    ''' </summary>
    ''' <value>Boolean</value>
    ''' <returns>Boolean</returns>
    Public Property CanIncreaseFormulaMidMonth As Boolean

    Public Property IsFMEBT As Boolean

    Public Property IsFMBooklets As Boolean

    Public Property IsFMChecks As Boolean

    Public Property IsPeerGroupEvaluationPartialTimeFrame As Boolean

    Public Property MaximumNumberOfForcePayments As Integer

    Public Property IsVoidFIAfterForcePay As Boolean

    Public Property ForcePayVoidReasonID As Integer

    Public Property IsPeerGroupEvaluationCompleteTimeFrame As Boolean

    Public Property IsStandardPackageSelected As Boolean

    Public Property IsManualTemplateSelected As Boolean

    ''' <summary>
    ''' determines if proof of multiple gestation will be collected
    ''' </summary>
    ''' <value>Boolean</value>
    ''' <returns>Boolean</returns>
    Public Property RequireProofofMultipleGestation As Boolean

    Public Property IsDedicatedAbove50PctPeerGroup As Boolean

    Public Property DedicatedAbove50PctPeerGroupID As Integer

    ''' <summary>
    ''' This is only one Peer Group ID for all Regions/Vendors AVG MAR
    ''' </summary>
    ''' <value>Integer</value>
    ''' <returns>Integer</returns>
    Public Property HiddenMARPeerGroupID As Integer


    Public Property OverPayDaysDue As Integer

    Public Property VendorSlotUsage As Boolean


    ''' <summary>
    ''' Label to describe the upload area of Vendor Forms in the Vendor Portal Application
    ''' </summary>
    ''' <value>String</value>
    ''' <returns>String</returns>
    Public Property VendorPortalAppInstructionUploadVendorForms As String

    Public Property VendorPortalAppUploadVendorForms As Boolean

    Public Property UtilizeAttestation As Boolean

    Public Property IsPriceSurveyNTEVisible As Boolean

    Public Property ContractExpiresInDays As Integer

    Public Property PriceSurveyEffectiveDateMaxDaysInFuture As Integer

    Public Property RoutineMonitoringVisitReviewPeriods As Integer

    Public Property RoutineMonitoringVisitReviewLength As Integer

    Public Property RoutineMonitoringVisitReviewCycleDueDate As DateTime

    Public Property MinimumWaitDaysToResubmitPriceSurvey As Integer

    Public Property MaximumDaysGracePriceSurveyResubmissionAllowed As Integer

    Public Property PriceSurveyResubmissionsAllowed As Integer

    Public Property ApplyPeerGroupDelay As Integer

    Public Property MinimumPeerGroupDays As Integer

    Public Property DefaultSenderEmailAddress As String


    ' Enumeration Range = 1-9 and BK (Bank of the West).
    '   9 = BK (Bank of the West)
    Public Property BankingProvider As Integer

    ''' <summary>Year interval for user role to expire setting</summary>
    ''' <value>Integer</value>
    ''' <returns>Integer</returns>
    Public Property VendorExpirationYearInterval As Integer?
    ''' <summary>
    ''' This is a public field, not a property. XmlSerializer still stores it, but
    ''' GetEnabledValue("IsYearInterval") cannot see it and returns True.
    ''' </summary>
    Public IsYearInterval As Boolean

    ''' <summary>Tracking Vendor End Date when Year Interval is not used in Security Permissions</summary>
    ''' <value>Date</value>
    ''' <returns>Date</returns>
    Public VendorContractEndDate As Date?

    Public Property RequiredUpperCase As Boolean

    Public Property IsImmunizationConsentRequired As Boolean

    ''' <summary>5.	Price overly close to or at Maximum Allowable Price difference</summary>
    ''' <value>Decimal</value>
    ''' <returns>Decimal</returns>
    Public Property LowVarianceInPrice As Decimal

    ''' <summary>6.	Overly high average price for category compared to Maximum Allowable Price</summary>
    ''' <value>Decimal</value>
    ''' <returns>Decimal</returns>
    Public Property LowVarianceComparedToMaximum As Decimal

    ''' <summary>7.	Large percent of redemptions at peer group average price</summary>
    ''' <value>Decimal</value>
    ''' <returns>Decimal</returns>
    Public Property LargePercentAtSamePrice As Decimal

    ''' <summary>8.	Overly low variance in formula price among vendors in same peer group</summary>
    ''' <value>Decimal</value>
    ''' <returns>Decimal</returns>
    Public Property HighVarianceInFormulaPrice As Decimal

    ''' <summary>9.	High average price for category compared to peer group</summary>
    ''' <value>Decimal</value>
    ''' <returns>Decimal</returns>
    Public Property HighAveragePriceInPeerGroup As Decimal

    ''' <summary>10.	High average price for category compared to MAR</summary>
    ''' <value>Decimal</value>
    ''' <returns>Decimal</returns>
    Public Property HighAveragePriceComparedToMAR As Decimal

    ''' <summary>11.	Large difference between average redemption price and average list price</summary>
    ''' <value>Decimal</value>
    ''' <returns>Decimal</returns>
    Public Property RedeemedPriceHigherThanListPrice As Decimal

    ''' <summary>12.	Large percent of high-priced checks</summary>
    ''' <value>Decimal</value>
    ''' <returns>Decimal</returns>
    Public Property LargePercentOfHighPricedChecks As Decimal

    ''' <summary>13.	High volume of WIC=$ business</summary>
    ''' <value>Decimal</value>
    ''' <returns>Decimal</returns>
    Public Property HighVolumeOfWICBusiness As Decimal

    ''' <summary>14.	Low dollar amount of WIC business</summary>
    ''' <value>Decimal</value>
    ''' <returns>Decimal</returns>
    Public Property LowVolumeOfWICBusiness As Decimal

    ''' <summary>Vendor deemed not likely to produce a large volume of WIC business</summary>
    ''' <value>Decimal</value>
    ''' <returns>Decimal</returns>
    Public Property VolumeOfWICBusiness As Decimal

    ''' <summary>48b.	Inappropriate volume of WIC-related change</summary>
    ''' <value>Decimal</value>
    ''' <returns>Decimal</returns>
    Public Property InappropiateVolumeChange As Decimal

    ''' <summary>15.	Large increase in volume of WIC business over time period</summary>
    ''' <value>Decimal</value>
    ''' <returns>Decimal</returns>
    Public Property LargeIncreaseInVolumeOverTime As Decimal

    ''' <summary>16.	Large percent of geographic area=selected WIC business</summary>
    ''' <value>Decimal</value>
    ''' <returns>Decimal</returns>
    Public Property LargePercentOfGeographicAreaWICBusiness As Decimal

    ''' <summary>17.	Large WIC=$ to total food sales ratio</summary>
    ''' <value>Decimal</value>
    ''' <returns>Decimal</returns>
    Public Property LargeWICToTotalSalesRatio As Decimal

    ''' <summary>18.	High WIC=$ to SNAP=$ ratio</summary>
    ''' <value>Decimal</value>
    ''' <returns>Decimal</returns>
    Public Property HighWICToSNAPRatio As Decimal

    ''' <summary>19.	Large ratio of WIC=$ to total food sales + SNAP=$ ratio</summary>
    ''' <value>Decimal</value>
    ''' <returns>Decimal</returns>
    Public Property LargeWICPlusSNAPToTotalSalesRatio As Decimal

    ''' <summary>Decimal</summary>
    ''' <value>Decimal</value>
    ''' <returns>Decimal</returns>
    Public Property MultipleParticipantComplaints As Decimal

    '21.	Level of sales outside of service are inconsistent with traditional purchases
    ''' <summary>Vendor Count</summary>
    ''' <value>Decimal</value>
    ''' <returns>Decimal</returns>
    Public Property CountOfSalesOutsideServiceArea As Decimal

    '21.	Level of sales outside of service are inconsistent with traditional purchases
    ''' <summary>Total Amout</summary>
    ''' <value>Decimal</value>
    ''' <returns>Decimal</returns>
    Public Property TotalSalesOutsideServiceArea As Decimal

    ''' <summary>Decimal</summary>
    ''' <value>Decimal</value>
    ''' <returns>Decimal</returns>
    Public Property HighHealthRiskRedemption As Decimal

    ''' <summary>Decimal</summary>
    ''' <value>Decimal</value>
    ''' <returns>Decimal</returns>
    Public Property ConsecutiveCheckNumbers As Decimal

    ''' <summary>Decimal</summary>
    ''' <value>Decimal</value>
    ''' <returns>Decimal</returns>
    Public Property ExcessiveNumberOfCheckErrors As Decimal

    ''' <summary>Meaning=each previously recorded investigation on any vendor within the last 24 months of same county/area</summary>
    ''' <value>Decimal</value>
    ''' <returns>Decimal</returns>
    Public Property RecordedInvestigations As Decimal

    '26.	Meaning=complaint received within the past 60 days of area/county with this vendor for WIC-related violation
    ''' <summary>High Risk Weight - New</summary>
    ''' <value>Decimal</value>
    ''' <returns>Decimal</returns>
    Public Property NewVendor As Decimal

    '26.	Meaning=complaint received within the past 60 days of area/county with this vendor for WIC-related violation
    ''' <summary>High Risk Weight - Monitoring Visit Issues</summary>
    ''' <value>Decimal</value>
    ''' <returns>Decimal</returns>
    Public Property MonitoringVisitIssues As Decimal

    ''' <summary>Decimal</summary>
    ''' <value>Decimal</value>
    ''' <returns>Decimal</returns>
    Public Property VendorWithSanctions As Decimal

    ''' <summary>Meaning=too many vendors in competing peer group offer lower prices on like items</summary>
    ''' <value>Decimal</value>
    ''' <returns>Decimal</returns>
    Public Property HighShelfPricesInPeerGroup As Decimal

    ''' <summary>Count of Missed Training</summary>
    ''' <value>Decimal</value>
    ''' <returns>Decimal</returns>
    Public Property MissedTraining As Decimal

    ''' <summary>Total overall sum of the high risk category (currently at 100)</summary>
    ''' <value>Decimal</value>
    ''' <returns>Decimal</returns>
    Public Property TotalHighRiskAssessment As Decimal

    Public Property MaxPercentCMPReduction As Integer

    Public Property MaxPercentCMPIncrease As Integer

    Public Property PercentUsedforPunitiveAmount As Integer

    Public Property PastWICSaleInMonth As Integer

    Public Property MaxAmountPerViolation As Decimal

    Public Property MaxAmountPerInvestigation As Decimal

    Public Property IsLocalAgencyOfCMP As Boolean

    Public Property IsSanctionPoints As Boolean

    Public Property ReviewPeriodMonths As Integer

    Private m_StateFIPSCode As Integer?

    ''' <summary>
    ''' StateFipsCode drives the vendor portal defaults and gates EBTStateAgencyID. Nothing is
    ''' treated as 0 in both places.
    ''' </summary>
    Public Property StateFipsCode As Integer?
        Get
            Return m_StateFIPSCode
        End Get
        Set(value As Integer?)
            m_StateFIPSCode = value
        End Set
    End Property

    Public Property ForcePaymentsMultipleChecks As Boolean

    Public Property OnlineNutritionEducationLink As String

    Public Property WICHealthGUID As String

    Public Property ProgramCharacteristicsStatus As String

    Public Property ProgramCharacteristicsYear As String

    ''' <summary>11b- #/# for Disqualification for Sanction Points</summary>
    ''' <value>Integer</value>
    ''' <returns>Integer</returns>
    Public Property SanctionPointDisqualificationThreshold As Integer

    ''' <summary>11b- Lifetime in days for Sanction Points</summary>
    ''' <value>Integer</value>
    ''' <returns>Integer</returns>
    Public Property SanctionPointLifetimeDays As Integer

    ''' <summary>11c- Number of days to appeal a Vendor Disqualification</summary>
    ''' <value>Integer</value>
    ''' <returns>Integer</returns>
    Public Property NumberOfDaysToAppeal As Integer

    ''' <summary>Sanctions expire when contract expires</summary>
    ''' <value>Boolean</value>
    ''' <returns>Boolean</returns>
    Public Property ContractExpirationExpiresViolations As Boolean

    Public Property NewApplicantPriceAcceptanceMethodId As Integer
    Public Property ViolationReviewPeriodDefinitionId As Integer

    Public Property MultipleDisqualificationsImplementationId As Integer

    ''' <summary>
    '''   Indicates if other appointment types exists rather than WIC
    ''' </summary>
    ''' <value>Boolean</value>
    ''' <returns>Boolean</returns>
    Public Property IsNonWicAppointmentType As Boolean

    ''' <summary>
    ''' Indicates if Enable Pending List feature is active or not
    ''' </summary>
    ''' <value>Boolean</value>
    ''' <returns>Boolean</returns>
    Public Property EnablePendingList As Boolean

    ''' <summary>
    ''' Indicates Duplicate Appointments Restriction number of days
    ''' </summary>
    ''' <value>Integer</value>
    ''' <returns>Integer</returns>
    Public Property DuplicateAppointmentsRestrictionNumberOfDays As Integer

    ''' <summary>
    ''' Indicates Next possible appointment start date Offset
    ''' </summary>
    ''' <value>Integer</value>
    ''' <returns>Integer</returns>
    Public Property NextPossibleAppointmentStartDateOffset As Integer

    ''' <summary>
    ''' Indicates Next possible appointment end date Offset
    ''' </summary>
    ''' <value>Integer</value>
    ''' <returns>Integer</returns>
    Public Property NextPossibleAppointmentEndDateOffset As Integer

    ''' <summary>
    ''' Indicates Maximum Appointment Search Offset
    ''' </summary>
    ''' <value>Integer</value>
    ''' <returns>Integer</returns>
    Public Property MaximumAppointmentSearchInDays As Integer

    Public Property AssignHighRisks As Boolean

    Public Property IsIgnoreJun30 As Boolean

    Public Property DaysInAdvance As Integer

    Public Property EmailDaysInAdvance As Integer

    Public Property SMSDaysInAdvance As Integer
    ''' <summary>
    ''' The getter may write into this field, so the field is not a reliable record of what was
    ''' loaded.
    ''' </summary>
    Private m_EMailFromAddress As String
    Public Property EMailFromAddress As String
        Get
            ' A null or empty value is replaced with a fixed sender address and kept in the
            ' field, so later reads and Save return it. A whitespace-only value is not
            ' replaced.
            If String.IsNullOrEmpty(m_EMailFromAddress) Then m_EMailFromAddress = "no-reply@WIC.com"
            Return m_EMailFromAddress
        End Get
        Set(value As String)
            m_EMailFromAddress = value
        End Set
    End Property

    ''' <summary>
    ''' Indicates Full Certification File Name
    ''' </summary>
    ''' <value>String</value>
    ''' <returns>String</returns>
    ''' <remarks>Used by Dev Express</remarks>
    Public Property InitialCertificationFileName As String

    ''' <summary>
    ''' Indicates New Participant Nutrition Education File Name
    ''' </summary>
    ''' <value>String</value>
    ''' <returns>String</returns>
    ''' <remarks>Used by Dev Express</remarks>
    Public Property NutritionEducationFileName As String

    ''' <summary>
    ''' Indicates Failed/Missed Tests Full Certification File Name
    ''' </summary>
    ''' <value>String</value>
    ''' <returns>String</returns>
    ''' <remarks>Used by Dev Express</remarks>
    Public Property MissedInitialCertificationFileName As String

    ''' <summary>
    ''' Indicates Failed/Missed Test New Participant Nutrition Education File Name
    ''' </summary>
    ''' <value>String</value>
    ''' <returns>String</returns>
    ''' <remarks>Used by Dev Express</remarks>
    Public Property MissedNutritionEducationFileName As String

    ''' <summary>
    ''' Indicates State specific file name
    ''' </summary>
    ''' <value>String</value>
    ''' <returns>String</returns>
    ''' <remarks>Used by other States</remarks>
    Public Property StateFileName As String

    ''' <summary>
    ''' Indicates Results File Name
    ''' </summary>
    ''' <value>String</value>
    ''' <returns>String</returns>
    Public Property ResultsFileName As String

    ''' <summary>
    ''' Indicates the number of times a WIC can cancel appointment with clinic
    ''' </summary>
    ''' <value>int</value>
    ''' <returns>int</returns>
    Public Property MaximmumNoOfAppointmentCancellatationAllowedForParticipants As Integer

    ''' <summary>
    ''' Indicates the number of times a WIC can reschedule appointment with clinic
    ''' </summary>
    ''' <value>int</value>
    ''' <returns>int</returns>
    Public Property MaximmumNoOfAppointmentRescheduleAllowedForParticipants As Integer

    ''' <summary>
    ''' Indicates Privacy Policy Link
    ''' </summary>
    ''' <value>String</value>
    ''' <returns>String</returns>
    ''' <remarks>Used by Dev Express</remarks>
    Public Property PrivacyPolicyLink As String

    Public Property TelehealthNcidRegisterLink As String

    ''' <summary>
    ''' Indicates Term of Use Link
    ''' </summary>
    ''' <value>String</value>
    ''' <returns>String</returns>
    ''' <remarks>Used by Dev Express</remarks>
    Public Property TermOfUseLink As String

    ''' <summary>
    ''' Indicates Non Discrimination Link
    ''' </summary>
    ''' <value>String</value>
    ''' <returns>String</returns>
    ''' <remarks>Used by Dev Express</remarks>
    Public Property NonDiscriminationLink As String

    ''' <summary>
    ''' Indicates EEO Link
    ''' </summary>
    ''' <value>String</value>
    ''' <returns>String</returns>
    ''' <remarks>Used by Dev Express</remarks>
    Public Property EEOLink As String

    ''' <summary>
    ''' Indicates ENE Link
    ''' </summary>
    ''' <value>String</value>
    ''' <returns>String</returns>
    ''' <remarks>Used by Dev Express</remarks>
    Public Property ENELink As String

    ''' <summary>
    ''' Indicates Vendor Guidance Link
    ''' </summary>
    ''' <value>String</value>
    ''' <returns>String</returns>
    ''' <remarks>Used by Dev Express</remarks>
    Public Property VendorGuidanceLink As String

    Public Property IsPerctRecordCount As Boolean
    Public Property PercentHighRisk As String

    Public Property IsExemptSpecialorMedicalFood As Boolean

    Public Property PregnantWoman As String
    Public Property BreastfeedingWoman As String
    Public Property NonBreastfeedingWoman As String
    Public Property Infant As String
    Public Property Child As String

    Public Property View2to20GrowthCharts As Boolean
    Public Property StandardPercentage As Decimal
    Public Property ExceptionPercentage As Decimal
    Public Property NSA2NSA As Decimal
    Public Property NSA2MIS As Decimal
    Public Property FinancialDayOfMonth As Integer
    Public Property TargetFoodExpensePercent As Decimal
    Public Property TargetNsaAdminPercent As Decimal
    Public Property TargetNsaNutEdPercent As Decimal
    Public Property TargetNsaBreastfeedingPercent As Decimal
    Public Property TargetStateToFederalParticipantCostPercent As Decimal
    Public Property NsaBreakout As Boolean
    Public Property UseRegionalArea As Boolean
    Public Property RegionalAreaName As String
    Public Property CaseloadAllocateDirectToClinic As Boolean
    Public Property NCCaseloadCalculationLowThreshold As Decimal
    Public Property NCCaseloadCalculationHighThreshold As Decimal
    Public Property NCCaseloadCalculationLowMultiplier As Decimal
    Public Property NCCaseloadCalculationHighMultiplier As Decimal
    Public Property FIExpiresafterDays As Integer

    Public Property NumberOfDaysPriorToFDTS As Integer

    Public Property HighRiskExpirationDays As Integer

    Public Property RequireSourceOfDrinkingWater As Boolean

    Public Property RequireVendorConflictOfInterest As Boolean

    Public Property RequireEmployeeConflictOfInterest As Boolean

    Public Property RequireSourceOfInformationForWIC As Boolean

    Public Property MaxTrainingEventParticipantsPerVendor As Integer

    Public Property DetectDoranScales As Boolean

    Public Property DetectSecaFlash101 As Boolean

    Public Property DetectHealthOMeter As Boolean

    'only allow a vendor to repeat a unique food basket analysis based on this number of days, also used for reminders
    Public Property FoodBasketAnalysisMinimumDaysRequired As Integer?

    'only allow a vendor to track analysis or 1 year based on this
    Public Property FoodBasketAnalysisMaximumDaysToAnalyze As Integer?

    'Vendor Price Review
    Public Property FoodThreshold As Decimal
    Public Property NSAThreshold As Decimal

    ''' <summary>
    ''' Indicates if At mid-month invoice needed to exist
    ''' </summary>
    ''' <value>Boolean</value>
    ''' <returns>Boolean</returns>
    Public Property IsMidmonthInvoice As Boolean

    ''' <summary>
    ''' This is the maximum number of days that a vendor investigation can remain open.  This value should be indicated here as a number (30 days typically by regulations).
    ''' </summary>
    ''' <value>Integer</value>
    ''' <returns>Integer</returns>
    Public Property VendorOpenInvestigationMaximumDays() As Integer

    ''' <summary>
    ''' number of weeks gestation for submitted pregnancy income form in portal
    ''' </summary>
    ''' <value>Integer</value>
    ''' <returns>Integer</returns>
    Public Property WeeksGestationFullTerm As Integer
    Public Property WeeksGestationPreTermCutoff As Integer

    ''' <summary>
    ''' Account For the BloodWork Alert (Due) Date
    ''' </summary>
    Public Property AlertBloodworkDueDate As Integer

    Public Property SelectedSigPadType As String
    Public Property IsSSNVisible As Boolean
    Public Property IsMilitaryStatusVisible As Boolean

    Public Property AllowBreastPumpIssuanceForPregnantWomen As Boolean
    Public Property AllowPeerCounselingPregnantWomen As Boolean

    Public Property MinAgeInMonthsForIFVtoCVVInfantSubstitution As Integer
    Public Property IFVToCVVInfantSubstitutionValue As Decimal

    Public Property MaxMilkSubstitutionC1 As Decimal
    Public Property MaxMilkSubstitutionC25 As Decimal
    Public Property MaxMilkSubstitutionWomen As Decimal
    Public Property MaxMilkSubstitutionFP7 As Decimal

    Public Property CanIssueFromFormulaWarehouse As Boolean


    ''' <summary>
    ''' Indicates Medical Documentation Duration In Months
    ''' </summary>
    ''' <value>Integer</value>
    ''' <returns>Integer</returns>
    Public Property MedicalDocumentationDurationInMonths As Integer

    ''' <summary>
    ''' Indicates Max Medical Documentation Duration In Months
    ''' </summary>
    ''' <value>Integer</value>
    ''' <returns>Integer</returns>
    Public Property MaxMedicalDocumentationDurationInMonths As Integer

    ''' <summary>
    ''' Indicates number of days floor staff can place food order in advance
    ''' </summary>
    ''' <value>Integer</value>
    ''' <returns>Integer</returns>
    Public Property PlaceCAPOrderInAdvanceDays As Integer


    ''' <summary>Whether to disable Security Permissions update unless Authorized User approves changes</summary>
    ''' <value>Boolean</value>
    ''' <returns>Boolean</returns>
    Public Property RequireApprovalForUserRoleAssignmentProcess As Boolean

    ''' <summary>Whether to disable updates for users that have been updated by the Financial WIC Staff Role FTE Dataload</summary>
    ''' <value>Boolean</value>
    ''' <returns>Boolean</returns>
    Public Property AutomatedWICStaffRoleFTEDataload As Boolean

    ''' <summary>Whether to display the Tormevo authentication option</summary>
    ''' <value>Boolean</value>
    ''' <returns>Boolean</returns>
    Public Property AllowInternalAuthentication As Boolean

    ''' <summary>
    ''' Number of minutes before asking the user if they want to save permission changes
    ''' </summary>
    ''' <value>Integer</value>
    ''' <returns>Integer</returns>
    Public Property SecurityPermissionsGracePeriodMinutes As Integer

    ''' <summary>
    ''' Number of seconds to show data on the clinic dashboard before it refreshes
    ''' </summary>
    Public Property ClinicDashboardRefreshSeconds As Integer

    ''' <summary>
    ''' Every EBT system test in this class requires this flag. With it off, EBTSystemIsSolutran
    ''' and EBTSystemIsCDP are False.
    ''' </summary>
    Public Property IsEBTEnabled As Boolean

    ''' <summary>
    ''' IsFullyEBT is True only when fully transitioned to EBT - no paper check transactions are allowed.
    ''' </summary>
    ''' <remarks></remarks>
    Public Property IsFullyEBT As Boolean

    ''' <summary>
    ''' Property specifies if NTE limit need to be calculated for the input Food instrument type
    ''' </summary>
    ''' <value>Boolean</value>
    ''' <returns>Boolean</returns>
    Public Property IsCalculateNTEforFIType As Boolean


    ' Specifies the number of purchases/sales in the last 6 Months and 12 Months
    Public Property PurchasesCount As Integer

    ' Specifies the number of card Issuances in the Last Year
    Public Property CardIssuancesCount As Integer

    ''' <summary>
    ''' Cards Table has a foreign key to the ebt system. This key points to the system id that identifies the CDP Corporation
    ''' </summary>
    ''' <remarks></remarks>
    Public Property WICEBTSystemID As Short

    ''' <summary>
    ''' Only WICEBTSystemID is compared in the EBT system tests. This ID plays no part in them.
    ''' </summary>
    Public Property WICMISSystemID As Short

    Public Property MessageVersion As String

    ''' <summary>
    ''' Time, in seconds, after which an active and incomplete EBT purchase transaction expires
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property EbtAuthenticationTimeout As Integer

    ''' <summary>
    ''' Number of digits Tormevo EBT Card Numbers contain
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property EbtCardNumberLength As Integer

    ''' <summary>
    ''' A unique identifier assigned to an EBT card’s issuer.  This is the first eight digits or the first 11 digits of the card number of a Tormevo EBT Customer
    ''' </summary>
    ''' <remarks></remarks>
    Public Property EbtCardIssuerIdentificationNumbers As String

    'Specifies the Standard % Used for Food Block
    Public Property FoodStandardPercentage As Decimal

    'Specifies the Exception % Used for Food Block
    Public Property FoodExceptionPercentage As Decimal

    Public Property NSAStandardPercentage As Decimal

    Public Property NSAExceptionPercentage As Decimal

    Public Property FMAdminStandardPercentage As Decimal

    ''' <summary>
    ''' Tormevo.FarmersMarketAdminExceptionPercent
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    Public Property FMAdminExceptionPercentage As Decimal

    Public Property FMFoodStandardPercentage As Decimal

    Public Property FMFoodExceptionPercentage As Decimal


    Public Property AllowLocalHolidays As Boolean

    Public Property IncludeActualInGrossObligationEstimate As Boolean
    Public Property AllocatetoFood As Boolean
    Public Property AllocatetoNSA As Boolean

    ''' <summary>
    ''' These are stored like any other element. Nothing in this class sets them on Save.
    ''' </summary>
    Public Property LastUpdatedByUser As String
    Public Property LastUpdatedDate As DateTime?


    Public Property AllowAlternateFunding As Boolean

    Public Property AllowAdditionalFormula As Boolean

    Public Property CustomSpellCheckDictionaryPaths As String

    Public Property MinStateMatchingFMAdminPercent As Decimal

    Public Property ShowActiveRecords As Boolean

    Public Property PhalconIntegrated As Boolean

    Public Property GeographicAreaStates As String

    Public Property SystemTitle As String
    Public Property ProbationEndDays As Integer?

    Public Property SecondProbationAlertDays As Integer?

    Public Property FirstProbationAlertDays As Integer?

    ''' <summary>
    ''' This gates GetVendorProbationaryDays. The three day counts above are ignored while it is
    ''' False.
    ''' </summary>
    Public Property Probationable As Boolean
    ''' <summary>Price Survey is set at Subcategory Level</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property IsSubcategoryLevelPriceSurvey As Boolean

    ' Specifies the From Email Address configured for sending State Accounting notification for Invoice and CMP
    Public Property StateAccountingFinanceFromEmailAddress As String

    ' Specifies the To Email Address configured for sending State Accounting notification for Invoice and CMP
    Public Property StateAccountingFinanceToEmailAddress As String
    ' Whether to update certification End Date to the end of the month
    Public Property UtilizeEndofTheMonthForCertEndDate As Boolean

    Public Property AllowDuplicateIndividualLinking As Boolean

    ' Specifies the From Email Address configured for sending State Aid to Counties notification for Monthly Obligation Summary Report
    Public Property AidtoCountiesSupportFromEmailAddress As String

    ' Specifies the To Email Address configured for sending State Aid to Counties notification for Monthly Obligation Summary Report
    Public Property AidtoCountiesSupportToEmailAddress As String

    ' Indicates SMTP Server IP Address for Sending Emails through Tormevo
    Public Property SMTPIPaddress As String

    ' Indicates SMTP Server Port Number for Sending Emails through Tormevo
    Public Property PortNumber As Integer

    ' Indicates WebProxy IP Address for Sending Emails through Tormevo
    Public Property WebProxyAddress As String

    ' Indicates Web Proxy Server Port Number for Sending Emails through Tormevo
    Public Property WebProxyPortNumber As Integer?

    ' Indicates whether Immunization exists or not
    Public Property ImmunizationIntegrated As Boolean

    Public Property HideSaveFakeButton As Boolean

    Public Property UtilizeFM As Boolean
    Public Property FMType_Farmer As Boolean
    Public Property FMType_Market As Boolean
    Public Property FMType_RoadsideStand As Boolean

    Public Property FMEndDateTypeSelection_YearInterval As Boolean
    Public Property FMExpirationyearInterval As Integer?
    Public Property FMEndDateTypeSelection_EndDate As Boolean
    Public Property FMContractEndDate As DateTime?

    Public Property FMIssuanceMethod_Booklets As Boolean
    Public Property FMIssuanceMethod_Checks As Boolean
    Public Property FMCheckAccountNumber As String
    Public Property FMCheckRoutingNumber As String
    Public Property FMExpiresafterDays As Integer?

    ''' <summary>
    ''' Number of Minutes before Telehealth Appointment that Video Link will be active for further activity (for example prior to checking in or setting GoLive status etc)
    ''' </summary>
    Public Property NoOfMinutesBeforeApptToActivateVideoLink As Integer

    ''' <summary>
    ''' Minimum threshold N# days offset from the appointment that retains the associated Telehealth Login History data
    ''' </summary>
    Public Property NoOfDaysAfterApptToRemoveTelehealthData As Integer

    ''' <summary>
    ''' Minimum threshold N# days offset from the appointment that retains the associated Telehealth Documents associated
    ''' </summary>
    Public Property NoOfDaysAfterApptToRemoveTelehealthDocuments As Integer
    ''' <summary>
    ''' When unset, this reads as 90. A stored value, including 0, is returned as stored. The
    ''' getter never returns Nothing.
    ''' </summary>
    Public Property VendorReauthorizeDaysThreshold() As Integer?
        Get
            If m_VendorReauthorizeDaysThreshold.HasValue = False Then
                VendorReauthorizeDaysThreshold = 90
            ElseIf m_VendorReauthorizeDaysThreshold.HasValue = False Then
                VendorReauthorizeDaysThreshold = 0
            Else

                VendorReauthorizeDaysThreshold = m_VendorReauthorizeDaysThreshold
            End If
        End Get
        Set
            m_VendorReauthorizeDaysThreshold = value
        End Set
    End Property

    ''' <summary>
    ''' This backing field may be declared after its property. VB resolves members regardless of
    ''' order.
    ''' </summary>
    Private m_VendorReauthorizeDaysThreshold As Integer?

    ''' <summary>
    ''' When unset, this reads as 30. A stored value, including 0, is returned as stored.
    ''' </summary>
    Public Property VendorDisqualificationDaysEndingThreshold() As Integer?
        Get
            If m_VendorDisqualificationDaysEndingThreshold.HasValue = False Then
                VendorDisqualificationDaysEndingThreshold = 30
            ElseIf m_VendorDisqualificationDaysEndingThreshold.HasValue = False Then
                VendorDisqualificationDaysEndingThreshold = 0
            Else

                VendorDisqualificationDaysEndingThreshold = m_VendorDisqualificationDaysEndingThreshold
            End If
        End Get
        Set
            m_VendorDisqualificationDaysEndingThreshold = value
        End Set
    End Property

    Private m_VendorDisqualificationDaysEndingThreshold As Integer?

    ''' <summary>
    ''' Setting for Vendor Name section of Vendor Application
    ''' </summary>
    ''' 
    Private m_VendorPortalAppVendorNameEnabled As Boolean?

    ''' <summary>
    ''' The setter stores the value as given, including Nothing. When IsEmpty() reports the
    ''' field unset, the getter returns False.
    ''' </summary>
    Public Property VendorPortalAppVendorNameEnabled() As Boolean?
        Get
            If m_VendorPortalAppVendorNameEnabled.IsEmpty() Then
                VendorPortalAppVendorNameEnabled = False
            Else
                VendorPortalAppVendorNameEnabled = m_VendorPortalAppVendorNameEnabled
            End If
        End Get
        Set
            m_VendorPortalAppVendorNameEnabled = value
        End Set
    End Property

    Private m_VendorPortalAppPhysicalAddress1Enabled As Boolean?

    ''' <summary>
    ''' This has the same unset-reads-as-False rule as VendorPortalAppVendorNameEnabled.
    ''' </summary>
    Public Property VendorPortalAppPhysicalAddress1Enabled() As Boolean?
        Get
            If m_VendorPortalAppPhysicalAddress1Enabled.IsEmpty() Then
                VendorPortalAppPhysicalAddress1Enabled = False
            Else
                VendorPortalAppPhysicalAddress1Enabled = m_VendorPortalAppPhysicalAddress1Enabled
            End If
        End Get
        Set
            m_VendorPortalAppPhysicalAddress1Enabled = value
        End Set
    End Property

    Private m_VendorPortalAppPhysicalAddress2Enabled As Boolean?

    Public Property VendorPortalAppPhysicalAddress2Enabled() As Boolean?
        Get
            If m_VendorPortalAppPhysicalAddress2Enabled.IsEmpty() Then
                VendorPortalAppPhysicalAddress2Enabled = False
            Else
                VendorPortalAppPhysicalAddress2Enabled = m_VendorPortalAppPhysicalAddress2Enabled
            End If
        End Get
        Set
            m_VendorPortalAppPhysicalAddress2Enabled = value
        End Set
    End Property

    Private m_VendorPortalAppPhysicalCityEnabled As Boolean?

    Public Property VendorPortalAppPhysicalCityEnabled() As Boolean?
        Get
            If m_VendorPortalAppPhysicalCityEnabled.IsEmpty() Then
                VendorPortalAppPhysicalCityEnabled = False
            Else
                VendorPortalAppPhysicalCityEnabled = m_VendorPortalAppPhysicalCityEnabled
            End If
        End Get
        Set
            m_VendorPortalAppPhysicalCityEnabled = value
        End Set
    End Property

    Private m_VendorPortalAppPhysicalStateEnabled As Boolean?

    Public Property VendorPortalAppPhysicalStateEnabled() As Boolean?
        Get
            If m_VendorPortalAppPhysicalStateEnabled.IsEmpty() Then
                VendorPortalAppPhysicalStateEnabled = False
            Else
                VendorPortalAppPhysicalStateEnabled = m_VendorPortalAppPhysicalStateEnabled
            End If
        End Get
        Set
            m_VendorPortalAppPhysicalStateEnabled = value
        End Set
    End Property

    Private m_VendorPortalAppPhysicalZipEnabled As Boolean?

    Public Property VendorPortalAppPhysicalZipEnabled() As Boolean?
        Get
            If m_VendorPortalAppPhysicalZipEnabled.IsEmpty() Then
                VendorPortalAppPhysicalZipEnabled = False
            Else
                VendorPortalAppPhysicalZipEnabled = m_VendorPortalAppPhysicalZipEnabled
            End If
        End Get
        Set
            m_VendorPortalAppPhysicalZipEnabled = value
        End Set
    End Property

    Private m_VendorPortalAppMailingAddress1Enabled As Boolean?

    Public Property VendorPortalAppMailingAddress1Enabled() As Boolean?
        Get
            If m_VendorPortalAppMailingAddress1Enabled.IsEmpty() Then
                VendorPortalAppMailingAddress1Enabled = False
            Else
                VendorPortalAppMailingAddress1Enabled = m_VendorPortalAppMailingAddress1Enabled
            End If
        End Get
        Set
            m_VendorPortalAppMailingAddress1Enabled = value
        End Set
    End Property

    Private m_VendorPortalAppMailingAddress2Enabled As Boolean?

    Public Property VendorPortalAppMailingAddress2Enabled() As Boolean?
        Get
            If m_VendorPortalAppMailingAddress2Enabled.IsEmpty() Then
                VendorPortalAppMailingAddress2Enabled = False
            Else
                VendorPortalAppMailingAddress2Enabled = m_VendorPortalAppMailingAddress2Enabled
            End If
        End Get
        Set
            m_VendorPortalAppMailingAddress2Enabled = value
        End Set
    End Property

    Private m_VendorPortalAppMailingCityEnabled As Boolean?

    Public Property VendorPortalAppMailingCityEnabled() As Boolean?
        Get
            If m_VendorPortalAppMailingCityEnabled.IsEmpty() Then
                VendorPortalAppMailingCityEnabled = False
            Else
                VendorPortalAppMailingCityEnabled = m_VendorPortalAppMailingCityEnabled
            End If
        End Get
        Set
            m_VendorPortalAppMailingCityEnabled = value
        End Set
    End Property

    Private m_VendorPortalAppMailingStateEnabled As Boolean?

    Public Property VendorPortalAppMailingStateEnabled() As Boolean?
        Get
            If m_VendorPortalAppMailingStateEnabled.IsEmpty() Then
                VendorPortalAppMailingStateEnabled = False
            Else
                VendorPortalAppMailingStateEnabled = m_VendorPortalAppMailingStateEnabled
            End If
        End Get
        Set
            m_VendorPortalAppMailingStateEnabled = value
        End Set
    End Property

    Private m_VendorPortalAppMailingZipEnabled As Boolean?

    Public Property VendorPortalAppMailingZipEnabled() As Boolean?
        Get
            If m_VendorPortalAppMailingZipEnabled.IsEmpty() Then
                VendorPortalAppMailingZipEnabled = False
            Else
                VendorPortalAppMailingZipEnabled = m_VendorPortalAppMailingZipEnabled
            End If
        End Get
        Set
            m_VendorPortalAppMailingZipEnabled = value
        End Set
    End Property

    Private m_VendorPortalAppMailingCountyEnabled As Boolean?

    Public Property VendorPortalAppMailingCountyEnabled() As Boolean?
        Get
            If m_VendorPortalAppMailingCountyEnabled.IsEmpty() Then
                VendorPortalAppMailingCountyEnabled = False
            Else
                VendorPortalAppMailingCountyEnabled = m_VendorPortalAppMailingCountyEnabled
            End If
        End Get
        Set
            m_VendorPortalAppMailingCountyEnabled = value
        End Set
    End Property

    Private m_VendorPortalAppTelephoneEnabled As Boolean?

    ''' <summary>
    ''' When unset, the default depends on StateFipsCode, not EBTStateFIPSCode. Alabama and
    ''' WestVirginia give False. Every other value, including an unset StateFipsCode read as 0,
    ''' gives True.
    ''' </summary>
    Public Property VendorPortalAppTelephoneEnabled() As Boolean?
        Get
            If m_VendorPortalAppTelephoneEnabled.IsEmpty() Then
                ' A StateFipsCode of Nothing becomes 0, which matches no listed state and
                ' falls to Case Else.
                Select Case CType(StateFipsCode.GetValueOrDefault(0), StateFIPSCodeEnum)
                    Case StateFIPSCodeEnum.Alabama, StateFIPSCodeEnum.WestVirginia
                        VendorPortalAppTelephoneEnabled = False
                    Case Else
                        VendorPortalAppTelephoneEnabled = True
                End Select
            Else
                VendorPortalAppTelephoneEnabled = m_VendorPortalAppTelephoneEnabled
            End If
        End Get
        Set
            m_VendorPortalAppTelephoneEnabled = value
        End Set
    End Property

    Private m_VendorPortalAppFaxEnabled As Boolean?

    ''' <summary>
    ''' This uses the same state rule as VendorPortalAppTelephoneEnabled: False for Alabama and
    ''' WestVirginia, True otherwise.
    ''' </summary>
    Public Property VendorPortalAppFaxEnabled() As Boolean?
        Get
            If m_VendorPortalAppFaxEnabled.IsEmpty() Then
                Select Case CType(StateFipsCode.GetValueOrDefault(0), StateFIPSCodeEnum)
                    Case StateFIPSCodeEnum.Alabama, StateFIPSCodeEnum.WestVirginia
                        VendorPortalAppFaxEnabled = False
                    Case Else
                        VendorPortalAppFaxEnabled = True
                End Select
            Else
                VendorPortalAppFaxEnabled = m_VendorPortalAppFaxEnabled
            End If
        End Get
        Set
            m_VendorPortalAppFaxEnabled = value
        End Set
    End Property

    Private m_VendorPortalAppContactIsPrimaryEnabled As Boolean?

    ''' <summary>
    ''' When unset, this is False for Alabama and WestVirginia and True for any other
    ''' StateFipsCode.
    ''' </summary>
    Public Property VendorPortalAppContactIsPrimaryEnabled() As Boolean?
        Get
            If m_VendorPortalAppContactIsPrimaryEnabled.IsEmpty() Then
                Select Case CType(StateFipsCode.GetValueOrDefault(0), StateFIPSCodeEnum)
                    Case StateFIPSCodeEnum.Alabama, StateFIPSCodeEnum.WestVirginia
                        VendorPortalAppContactIsPrimaryEnabled = False
                    Case Else
                        VendorPortalAppContactIsPrimaryEnabled = True
                End Select
            Else
                VendorPortalAppContactIsPrimaryEnabled = m_VendorPortalAppContactIsPrimaryEnabled
            End If
        End Get
        Set
            m_VendorPortalAppContactIsPrimaryEnabled = value
        End Set
    End Property

    Private m_VendorPortalAppContactEmailEnabled As Boolean?

    ''' <summary>
    ''' When unset, this is False for Alabama and WestVirginia and True for any other
    ''' StateFipsCode.
    ''' </summary>
    Public Property VendorPortalAppContactEmailEnabled() As Boolean?
        Get
            If m_VendorPortalAppContactEmailEnabled.IsEmpty() Then
                Select Case CType(StateFipsCode.GetValueOrDefault(0), StateFIPSCodeEnum)
                    Case StateFIPSCodeEnum.Alabama, StateFIPSCodeEnum.WestVirginia
                        VendorPortalAppContactEmailEnabled = False
                    Case Else
                        VendorPortalAppContactEmailEnabled = True
                End Select
            Else
                VendorPortalAppContactEmailEnabled = m_VendorPortalAppContactEmailEnabled
            End If
        End Get
        Set
            m_VendorPortalAppContactEmailEnabled = value
        End Set
    End Property

    Private m_VendorPortalAppContactNameEnabled As Boolean?

    ''' <summary>
    ''' When unset, this is False for Alabama and WestVirginia and True for any other
    ''' StateFipsCode.
    ''' </summary>
    Public Property VendorPortalAppContactNameEnabled() As Boolean?
        Get
            If m_VendorPortalAppContactNameEnabled.IsEmpty() Then
                Select Case CType(StateFipsCode.GetValueOrDefault(0), StateFIPSCodeEnum)
                    Case StateFIPSCodeEnum.Alabama, StateFIPSCodeEnum.WestVirginia
                        VendorPortalAppContactNameEnabled = False
                    Case Else
                        VendorPortalAppContactNameEnabled = True
                End Select
            Else
                VendorPortalAppContactNameEnabled = m_VendorPortalAppContactNameEnabled
            End If
        End Get
        Set
            m_VendorPortalAppContactNameEnabled = value
        End Set
    End Property

    Private m_VendorPortalAppContactTitleEnabled As Boolean?

    ''' <summary>
    ''' When unset, this is False for Alabama and WestVirginia and True for any other
    ''' StateFipsCode.
    ''' </summary>
    Public Property VendorPortalAppContactTitleEnabled() As Boolean?
        Get
            If m_VendorPortalAppContactTitleEnabled.IsEmpty() Then
                Select Case CType(StateFipsCode.GetValueOrDefault(0), StateFIPSCodeEnum)
                    Case StateFIPSCodeEnum.Alabama, StateFIPSCodeEnum.WestVirginia
                        VendorPortalAppContactTitleEnabled = False
                    Case Else
                        VendorPortalAppContactTitleEnabled = True
                End Select
            Else
                VendorPortalAppContactTitleEnabled = m_VendorPortalAppContactTitleEnabled
            End If
        End Get
        Set
            m_VendorPortalAppContactTitleEnabled = value
        End Set
    End Property

    Private m_VendorPortalAppContactTelephoneEnabled As Boolean?

    ''' <summary>
    ''' When unset, this is False for Alabama and WestVirginia and True for any other
    ''' StateFipsCode.
    ''' </summary>
    Public Property VendorPortalAppContactTelephoneEnabled() As Boolean?
        Get
            If m_VendorPortalAppContactTelephoneEnabled.IsEmpty() Then
                Select Case CType(StateFipsCode.GetValueOrDefault(0), StateFIPSCodeEnum)
                    Case StateFIPSCodeEnum.Alabama, StateFIPSCodeEnum.WestVirginia
                        VendorPortalAppContactTelephoneEnabled = False
                    Case Else
                        VendorPortalAppContactTelephoneEnabled = True
                End Select
            Else
                VendorPortalAppContactTelephoneEnabled = m_VendorPortalAppContactTelephoneEnabled
            End If
        End Get
        Set
            m_VendorPortalAppContactTelephoneEnabled = value
        End Set
    End Property

    Private m_VendorPortalAppPhysicalCountyEnabled As Boolean?

    ''' <summary>
    ''' Unlike the mailing county flag, this has no state rule. When unset, it reads as False.
    ''' </summary>
    Public Property VendorPortalAppPhysicalCountyEnabled() As Boolean?
        Get
            If m_VendorPortalAppPhysicalCountyEnabled.IsEmpty() Then
                VendorPortalAppPhysicalCountyEnabled = False
            Else
                VendorPortalAppPhysicalCountyEnabled = m_VendorPortalAppPhysicalCountyEnabled
            End If
        End Get
        Set
            m_VendorPortalAppPhysicalCountyEnabled = value
        End Set
    End Property

    Private m_VendorPortalAppStoreTypeEnabled As Boolean?

    Public Property VendorPortalAppStoreTypeEnabled() As Boolean?
        Get
            If m_VendorPortalAppStoreTypeEnabled.IsEmpty() Then
                VendorPortalAppStoreTypeEnabled = False
            Else
                VendorPortalAppStoreTypeEnabled = m_VendorPortalAppStoreTypeEnabled
            End If
        End Get
        Set
            m_VendorPortalAppStoreTypeEnabled = value
        End Set
    End Property

    Private m_VendorPortalAppOwnerTypeEnabled As Boolean?

    Public Property VendorPortalAppOwnerTypeEnabled() As Boolean?
        Get
            If m_VendorPortalAppOwnerTypeEnabled.IsEmpty() Then
                VendorPortalAppOwnerTypeEnabled = False
            Else
                VendorPortalAppOwnerTypeEnabled = m_VendorPortalAppOwnerTypeEnabled
            End If
        End Get
        Set
            m_VendorPortalAppOwnerTypeEnabled = value
        End Set
    End Property

    Private m_VendorPortalAppStateSpecificElementsEnabled As Boolean?

    Public Property VendorPortalAppStateSpecificElementsEnabled() As Boolean?
        Get
            If m_VendorPortalAppStateSpecificElementsEnabled.IsEmpty() Then
                VendorPortalAppStateSpecificElementsEnabled = False
            Else
                VendorPortalAppStateSpecificElementsEnabled = m_VendorPortalAppStateSpecificElementsEnabled
            End If
        End Get
        Set
            m_VendorPortalAppStateSpecificElementsEnabled = value
        End Set
    End Property

    Private m_VendorPortalAppOwnerNameEnabled As Boolean?

    Public Property VendorPortalAppOwnerNameEnabled() As Boolean?
        Get
            If m_VendorPortalAppOwnerNameEnabled.IsEmpty() Then
                VendorPortalAppOwnerNameEnabled = False
            Else
                VendorPortalAppOwnerNameEnabled = m_VendorPortalAppOwnerNameEnabled
            End If
        End Get
        Set
            m_VendorPortalAppOwnerNameEnabled = value
        End Set
    End Property

    Private m_VendorPortalAppOwnerResidentialAddressEnabled As Boolean?

    ''' <summary>
    ''' When unset, this is False for Alabama and WestVirginia and True for any other
    ''' StateFipsCode.
    ''' </summary>
    Public Property VendorPortalAppOwnerResidentialAddressEnabled() As Boolean?
        Get
            If m_VendorPortalAppOwnerResidentialAddressEnabled.IsEmpty() Then
                Select Case CType(StateFipsCode.GetValueOrDefault(0), StateFIPSCodeEnum)
                    Case StateFIPSCodeEnum.Alabama, StateFIPSCodeEnum.WestVirginia
                        VendorPortalAppOwnerResidentialAddressEnabled = False
                    Case Else
                        VendorPortalAppOwnerResidentialAddressEnabled = True
                End Select
            Else
                VendorPortalAppOwnerResidentialAddressEnabled = m_VendorPortalAppOwnerResidentialAddressEnabled
            End If
        End Get
        Set
            m_VendorPortalAppOwnerResidentialAddressEnabled = value
        End Set
    End Property

    Private m_VendorPortalAppOwnerPercentageOfOwnershipEnabled As Boolean?

    ''' <summary>
    ''' NorthCarolina also defaults to False here, in addition to Alabama and WestVirginia.
    ''' </summary>
    Public Property VendorPortalAppOwnerPercentageOfOwnershipEnabled() As Boolean?
        Get
            If m_VendorPortalAppOwnerPercentageOfOwnershipEnabled.IsEmpty() Then
                Select Case CType(StateFipsCode.GetValueOrDefault(0), StateFIPSCodeEnum)
                    Case StateFIPSCodeEnum.Alabama, StateFIPSCodeEnum.NorthCarolina, StateFIPSCodeEnum.WestVirginia
                        VendorPortalAppOwnerPercentageOfOwnershipEnabled = False
                    Case Else
                        VendorPortalAppOwnerPercentageOfOwnershipEnabled = True
                End Select
            Else
                VendorPortalAppOwnerPercentageOfOwnershipEnabled = m_VendorPortalAppOwnerPercentageOfOwnershipEnabled
            End If
        End Get
        Set
            m_VendorPortalAppOwnerPercentageOfOwnershipEnabled = value
        End Set
    End Property

    Private m_VendorPortalAppOwnerEmailEnabled As Boolean?

    ''' <summary>
    ''' When unset, this is False for Alabama, NorthCarolina and WestVirginia, and True
    ''' otherwise.
    ''' </summary>
    Public Property VendorPortalAppOwnerEmailEnabled() As Boolean?
        Get
            If m_VendorPortalAppOwnerEmailEnabled.IsEmpty() Then
                Select Case CType(StateFipsCode.GetValueOrDefault(0), StateFIPSCodeEnum)
                    Case StateFIPSCodeEnum.Alabama, StateFIPSCodeEnum.NorthCarolina, StateFIPSCodeEnum.WestVirginia
                        VendorPortalAppOwnerEmailEnabled = False
                    Case Else
                        VendorPortalAppOwnerEmailEnabled = True
                End Select
            Else
                VendorPortalAppOwnerEmailEnabled = m_VendorPortalAppOwnerEmailEnabled
            End If
        End Get
        Set
            m_VendorPortalAppOwnerEmailEnabled = value
        End Set
    End Property

    Private m_VendorPortalAppOwnerTelephoneEnabled As Boolean?

    ''' <summary>
    ''' When unset, this is False for Alabama, NorthCarolina and WestVirginia, and True
    ''' otherwise.
    ''' </summary>
    Public Property VendorPortalAppOwnerTelephoneEnabled() As Boolean?
        Get
            If m_VendorPortalAppOwnerTelephoneEnabled.IsEmpty() Then
                Select Case CType(StateFipsCode.GetValueOrDefault(0), StateFIPSCodeEnum)
                    Case StateFIPSCodeEnum.Alabama, StateFIPSCodeEnum.NorthCarolina, StateFIPSCodeEnum.WestVirginia
                        VendorPortalAppOwnerTelephoneEnabled = False
                    Case Else
                        VendorPortalAppOwnerTelephoneEnabled = True
                End Select
            Else
                VendorPortalAppOwnerTelephoneEnabled = m_VendorPortalAppOwnerTelephoneEnabled
            End If
        End Get
        Set
            m_VendorPortalAppOwnerTelephoneEnabled = value
        End Set
    End Property

    Private m_VendorPortalAppOwnerOtherStoreOwnedEnabled As Boolean?

    ''' <summary>
    ''' NorthCarolina is not in this list, so it defaults to True here, unlike the three owner
    ''' flags above.
    ''' </summary>
    Public Property VendorPortalAppOwnerOtherStoreOwnedEnabled() As Boolean?
        Get
            If m_VendorPortalAppOwnerOtherStoreOwnedEnabled.IsEmpty() Then
                Select Case CType(StateFipsCode.GetValueOrDefault(0), StateFIPSCodeEnum)
                    Case StateFIPSCodeEnum.Alabama, StateFIPSCodeEnum.WestVirginia
                        VendorPortalAppOwnerOtherStoreOwnedEnabled = False
                    Case Else
                        VendorPortalAppOwnerOtherStoreOwnedEnabled = True
                End Select
            Else
                VendorPortalAppOwnerOtherStoreOwnedEnabled = m_VendorPortalAppOwnerOtherStoreOwnedEnabled
            End If
        End Get
        Set
            m_VendorPortalAppOwnerOtherStoreOwnedEnabled = value
        End Set
    End Property

    Private m_VendorPortalAppFederalTaxIDEnabled As Boolean?

    Public Property VendorPortalAppFederalTaxIDEnabled() As Boolean?
        Get
            If m_VendorPortalAppFederalTaxIDEnabled.IsEmpty() Then
                VendorPortalAppFederalTaxIDEnabled = False
            Else
                VendorPortalAppFederalTaxIDEnabled = m_VendorPortalAppFederalTaxIDEnabled
            End If
        End Get
        Set
            m_VendorPortalAppFederalTaxIDEnabled = value
        End Set
    End Property

    Private m_VendorPortalAppStateTaxIDEnabled As Boolean?

    Public Property VendorPortalAppStateTaxIDEnabled() As Boolean?
        Get
            If m_VendorPortalAppStateTaxIDEnabled.IsEmpty() Then
                VendorPortalAppStateTaxIDEnabled = False
            Else
                VendorPortalAppStateTaxIDEnabled = m_VendorPortalAppStateTaxIDEnabled
            End If
        End Get
        Set
            m_VendorPortalAppStateTaxIDEnabled = value
        End Set
    End Property

    Private m_VendorPortalAppCorporateParentEnabled As Boolean?

    ''' <summary>
    ''' This defaults to True when unset, unlike most portal flags.
    ''' </summary>
    Public Property VendorPortalAppCorporateParentEnabled() As Boolean?
        Get
            If m_VendorPortalAppCorporateParentEnabled.IsEmpty() Then
                VendorPortalAppCorporateParentEnabled = True
            Else
                VendorPortalAppCorporateParentEnabled = m_VendorPortalAppCorporateParentEnabled
            End If
        End Get
        Set
            m_VendorPortalAppCorporateParentEnabled = value
        End Set
    End Property

    Private m_VendorPortalAppDaysOfOperationEnabled As Boolean?

    ''' <summary>
    ''' This defaults to True when unset.
    ''' </summary>
    Public Property VendorPortalAppDaysOfOperationEnabled() As Boolean?
        Get
            If m_VendorPortalAppDaysOfOperationEnabled.IsEmpty() Then
                VendorPortalAppDaysOfOperationEnabled = True
            Else
                VendorPortalAppDaysOfOperationEnabled = m_VendorPortalAppDaysOfOperationEnabled
            End If
        End Get
        Set
            m_VendorPortalAppDaysOfOperationEnabled = value
        End Set
    End Property

    Private m_VendorPortalAppHoursOfOperationEnabled As Boolean?

    ''' <summary>
    ''' This defaults to True when unset.
    ''' </summary>
    Public Property VendorPortalAppHoursOfOperationEnabled() As Boolean?
        Get
            If m_VendorPortalAppHoursOfOperationEnabled.IsEmpty() Then
                VendorPortalAppHoursOfOperationEnabled = True
            Else
                VendorPortalAppHoursOfOperationEnabled = m_VendorPortalAppHoursOfOperationEnabled
            End If
        End Get
        Set
            m_VendorPortalAppHoursOfOperationEnabled = value
        End Set
    End Property

    Private m_VendorPortalAppNumberOfRegistersEnabled As Boolean?

    ''' <summary>
    ''' When unset, only Virginia defaults to False. Every other state, including an unset
    ''' StateFipsCode, defaults to True.
    ''' </summary>
    Public Property VendorPortalAppNumberOfRegistersEnabled() As Boolean?
        Get
            If m_VendorPortalAppNumberOfRegistersEnabled.IsEmpty() Then
                Select Case CType(StateFipsCode.GetValueOrDefault(0), StateFIPSCodeEnum)
                    Case StateFIPSCodeEnum.Virginia
                        VendorPortalAppNumberOfRegistersEnabled = False
                    Case Else
                        VendorPortalAppNumberOfRegistersEnabled = True
                End Select
            Else
                VendorPortalAppNumberOfRegistersEnabled = m_VendorPortalAppNumberOfRegistersEnabled
            End If
        End Get
        Set
            m_VendorPortalAppNumberOfRegistersEnabled = value
        End Set
    End Property

    Private m_VendorPortalAppSnapIDEnabled As Boolean?

    Public Property VendorPortalAppSnapIDEnabled() As Boolean?
        Get
            If m_VendorPortalAppSnapIDEnabled.IsEmpty() Then
                VendorPortalAppSnapIDEnabled = False
            Else
                VendorPortalAppSnapIDEnabled = m_VendorPortalAppSnapIDEnabled
            End If
        End Get
        Set
            m_VendorPortalAppSnapIDEnabled = value
        End Set
    End Property

    Private m_VendorPortalAppSnapActualSalesEnabled As Boolean?

    Public Property VendorPortalAppSnapActualSalesEnabled() As Boolean?
        Get
            If m_VendorPortalAppSnapActualSalesEnabled.IsEmpty() Then
                VendorPortalAppSnapActualSalesEnabled = False
            Else
                VendorPortalAppSnapActualSalesEnabled = m_VendorPortalAppSnapActualSalesEnabled
            End If
        End Get
        Set
            m_VendorPortalAppSnapActualSalesEnabled = value
        End Set
    End Property

    Private m_VendorPortalAppSnapProjectedSalesEnabled As Boolean?

    ''' <summary>
    ''' This inverts the usual pattern. When unset, only NorthCarolina defaults to True, and all
    ''' others default to False.
    ''' </summary>
    Public Property VendorPortalAppSnapProjectedSalesEnabled() As Boolean?
        Get
            If m_VendorPortalAppSnapProjectedSalesEnabled.IsEmpty() Then
                Select Case CType(StateFipsCode.GetValueOrDefault(0), StateFIPSCodeEnum)
                    Case StateFIPSCodeEnum.NorthCarolina
                        VendorPortalAppSnapProjectedSalesEnabled = True
                    Case Else
                        VendorPortalAppSnapProjectedSalesEnabled = False
                End Select
            Else
                VendorPortalAppSnapProjectedSalesEnabled = m_VendorPortalAppSnapProjectedSalesEnabled
            End If
        End Get
        Set
            m_VendorPortalAppSnapProjectedSalesEnabled = value
        End Set
    End Property

    Private m_VendorPortalAppTotalActualSalesEnabled As Boolean?

    ''' <summary>
    ''' When unset, only NorthCarolina defaults to True.
    ''' </summary>
    Public Property VendorPortalAppTotalActualSalesEnabled() As Boolean?
        Get
            If m_VendorPortalAppTotalActualSalesEnabled.IsEmpty() Then
                Select Case CType(StateFipsCode.GetValueOrDefault(0), StateFIPSCodeEnum)
                    Case StateFIPSCodeEnum.NorthCarolina
                        VendorPortalAppTotalActualSalesEnabled = True
                    Case Else
                        VendorPortalAppTotalActualSalesEnabled = False
                End Select
            Else
                VendorPortalAppTotalActualSalesEnabled = m_VendorPortalAppTotalActualSalesEnabled
            End If
        End Get
        Set
            m_VendorPortalAppTotalActualSalesEnabled = value
        End Set
    End Property

    Private m_VendorPortalAppTotalProjectedSalesEnabled As Boolean?

    ''' <summary>
    ''' When unset, only NorthCarolina defaults to True.
    ''' </summary>
    Public Property VendorPortalAppTotalProjectedSalesEnabled() As Boolean?
        Get
            If m_VendorPortalAppTotalProjectedSalesEnabled.IsEmpty() Then
                Select Case CType(StateFipsCode.GetValueOrDefault(0), StateFIPSCodeEnum)
                    Case StateFIPSCodeEnum.NorthCarolina
                        VendorPortalAppTotalProjectedSalesEnabled = True
                    Case Else
                        VendorPortalAppTotalProjectedSalesEnabled = False
                End Select
            Else
                VendorPortalAppTotalProjectedSalesEnabled = m_VendorPortalAppTotalProjectedSalesEnabled
            End If
        End Get
        Set
            m_VendorPortalAppTotalProjectedSalesEnabled = value
        End Set
    End Property

    Private m_VendorPortalAppPrimarySourceOfFormulaEnabled As Boolean?

    ''' <summary>
    ''' When unset, this is False for Alabama and WestVirginia and True otherwise.
    ''' </summary>
    Public Property VendorPortalAppPrimarySourceOfFormulaEnabled() As Boolean?
        Get
            If m_VendorPortalAppPrimarySourceOfFormulaEnabled.IsEmpty() Then
                Select Case CType(StateFipsCode.GetValueOrDefault(0), StateFIPSCodeEnum)
                    Case StateFIPSCodeEnum.Alabama, StateFIPSCodeEnum.WestVirginia
                        VendorPortalAppPrimarySourceOfFormulaEnabled = False
                    Case Else
                        VendorPortalAppPrimarySourceOfFormulaEnabled = True
                End Select
            Else
                VendorPortalAppPrimarySourceOfFormulaEnabled = m_VendorPortalAppPrimarySourceOfFormulaEnabled
            End If
        End Get
        Set
            m_VendorPortalAppPrimarySourceOfFormulaEnabled = value
        End Set
    End Property

    Private m_VendorPortalAppSecondarySourceOfFormulaEnabled As Boolean?

    ''' <summary>
    ''' When unset, this is False for Alabama and WestVirginia and True otherwise.
    ''' </summary>
    Public Property VendorPortalAppSecondarySourceOfFormulaEnabled() As Boolean?
        Get
            If m_VendorPortalAppSecondarySourceOfFormulaEnabled.IsEmpty() Then
                Select Case CType(StateFipsCode.GetValueOrDefault(0), StateFIPSCodeEnum)
                    Case StateFIPSCodeEnum.Alabama, StateFIPSCodeEnum.WestVirginia
                        VendorPortalAppSecondarySourceOfFormulaEnabled = False
                    Case Else
                        VendorPortalAppSecondarySourceOfFormulaEnabled = True
                End Select
            Else
                VendorPortalAppSecondarySourceOfFormulaEnabled = m_VendorPortalAppSecondarySourceOfFormulaEnabled
            End If
        End Get
        Set
            m_VendorPortalAppSecondarySourceOfFormulaEnabled = value
        End Set
    End Property

    Private m_VendorPortalAppPrimarySourceOfGroceriesEnabled As Boolean?

    ''' <summary>
    ''' When unset, this is False for Alabama and WestVirginia and True otherwise.
    ''' </summary>
    Public Property VendorPortalAppPrimarySourceOfGroceriesEnabled() As Boolean?
        Get
            If m_VendorPortalAppPrimarySourceOfGroceriesEnabled.IsEmpty() Then
                Select Case CType(StateFipsCode.GetValueOrDefault(0), StateFIPSCodeEnum)
                    Case StateFIPSCodeEnum.Alabama, StateFIPSCodeEnum.WestVirginia
                        VendorPortalAppPrimarySourceOfGroceriesEnabled = False
                    Case Else
                        VendorPortalAppPrimarySourceOfGroceriesEnabled = True
                End Select
            Else
                VendorPortalAppPrimarySourceOfGroceriesEnabled = m_VendorPortalAppPrimarySourceOfGroceriesEnabled
            End If
        End Get
        Set
            m_VendorPortalAppPrimarySourceOfGroceriesEnabled = value
        End Set
    End Property

    Private m_VendorPortalAppSecondarySourceOfGroceriesEnabled As Boolean?

    ''' <summary>
    ''' When unset, this is False for Alabama and WestVirginia and True otherwise.
    ''' </summary>
    Public Property VendorPortalAppSecondarySourceOfGroceriesEnabled() As Boolean?
        Get
            If m_VendorPortalAppSecondarySourceOfGroceriesEnabled.IsEmpty() Then
                Select Case CType(StateFipsCode.GetValueOrDefault(0), StateFIPSCodeEnum)
                    Case StateFIPSCodeEnum.Alabama, StateFIPSCodeEnum.WestVirginia
                        VendorPortalAppSecondarySourceOfGroceriesEnabled = False
                    Case Else
                        VendorPortalAppSecondarySourceOfGroceriesEnabled = True
                End Select
            Else
                VendorPortalAppSecondarySourceOfGroceriesEnabled = m_VendorPortalAppSecondarySourceOfGroceriesEnabled
            End If
        End Get
        Set
            m_VendorPortalAppSecondarySourceOfGroceriesEnabled = value
        End Set
    End Property

    Private m_VendorPortalAppScanningSystemIndicatorEnabled As Boolean?

    ''' <summary>
    ''' This defaults to True when unset.
    ''' </summary>
    Public Property VendorPortalAppScanningSystemIndicatorEnabled() As Boolean?
        Get
            If m_VendorPortalAppScanningSystemIndicatorEnabled.IsEmpty() Then
                VendorPortalAppScanningSystemIndicatorEnabled = True
            Else
                VendorPortalAppScanningSystemIndicatorEnabled = m_VendorPortalAppScanningSystemIndicatorEnabled
            End If
        End Get
        Set
            m_VendorPortalAppScanningSystemIndicatorEnabled = value
        End Set
    End Property

    Private m_VendorPortalAppEWICScannerEnabled As Boolean?

    ''' <summary>
    ''' This defaults to True when unset.
    ''' </summary>
    Public Property VendorPortalAppEWICScannerEnabled() As Boolean?
        Get
            If m_VendorPortalAppEWICScannerEnabled.IsEmpty() Then
                VendorPortalAppEWICScannerEnabled = True
            Else
                VendorPortalAppEWICScannerEnabled = m_VendorPortalAppEWICScannerEnabled
            End If
        End Get
        Set
            m_VendorPortalAppEWICScannerEnabled = value
        End Set
    End Property

    Private m_VendorPortalAppAuthorizedByAnotherStateEnabled As Boolean?

    ''' <summary>
    ''' When unset, this is False for Alabama and WestVirginia and True otherwise.
    ''' </summary>
    Public Property VendorPortalAppAuthorizedByAnotherStateEnabled() As Boolean?
        Get
            If m_VendorPortalAppAuthorizedByAnotherStateEnabled.IsEmpty() Then
                Select Case CType(StateFipsCode.GetValueOrDefault(0), StateFIPSCodeEnum)
                    Case StateFIPSCodeEnum.Alabama, StateFIPSCodeEnum.WestVirginia
                        VendorPortalAppAuthorizedByAnotherStateEnabled = False
                    Case Else
                        VendorPortalAppAuthorizedByAnotherStateEnabled = True
                End Select
            Else
                VendorPortalAppAuthorizedByAnotherStateEnabled = m_VendorPortalAppAuthorizedByAnotherStateEnabled
            End If
        End Get
        Set
            m_VendorPortalAppAuthorizedByAnotherStateEnabled = value
        End Set
    End Property

    Private m_VendorPortalAppSquareFootageEnabled As Boolean?

    ''' <summary>
    ''' When unset, this is False for Alabama and WestVirginia and True otherwise.
    ''' </summary>
    Public Property VendorPortalAppSquareFootageEnabled() As Boolean?
        Get
            If m_VendorPortalAppSquareFootageEnabled.IsEmpty() Then
                Select Case CType(StateFipsCode.GetValueOrDefault(0), StateFIPSCodeEnum)
                    Case StateFIPSCodeEnum.Alabama, StateFIPSCodeEnum.WestVirginia
                        VendorPortalAppSquareFootageEnabled = False
                    Case Else
                        VendorPortalAppSquareFootageEnabled = True
                End Select
            Else
                VendorPortalAppSquareFootageEnabled = m_VendorPortalAppSquareFootageEnabled
            End If
        End Get
        Set
            m_VendorPortalAppSquareFootageEnabled = value
        End Set
    End Property

    Private m_VendorPortalAppUnemploymentAndCompensationComplianceEnabled As Boolean?

    ''' <summary>
    ''' When unset, only WestVirginia defaults to False. Alabama defaults to True here.
    ''' </summary>
    Public Property VendorPortalAppUnemploymentAndCompensationComplianceEnabled() As Boolean?
        Get
            If m_VendorPortalAppUnemploymentAndCompensationComplianceEnabled.IsEmpty() Then
                Select Case CType(StateFipsCode.GetValueOrDefault(0), StateFIPSCodeEnum)
                    Case StateFIPSCodeEnum.WestVirginia
                        VendorPortalAppUnemploymentAndCompensationComplianceEnabled = False
                    Case Else
                        VendorPortalAppUnemploymentAndCompensationComplianceEnabled = True
                End Select
            Else
                VendorPortalAppUnemploymentAndCompensationComplianceEnabled = m_VendorPortalAppUnemploymentAndCompensationComplianceEnabled
            End If
        End Get
        Set
            m_VendorPortalAppUnemploymentAndCompensationComplianceEnabled = value
        End Set
    End Property

    Private m_VendorPortalAppStateSpecificElements2Enabled As Boolean?

    Public Property VendorPortalAppStateSpecificElements2Enabled() As Boolean?
        Get
            If m_VendorPortalAppStateSpecificElements2Enabled.IsEmpty() Then
                VendorPortalAppStateSpecificElements2Enabled = False
            Else
                VendorPortalAppStateSpecificElements2Enabled = m_VendorPortalAppStateSpecificElements2Enabled
            End If
        End Get
        Set
            m_VendorPortalAppStateSpecificElements2Enabled = value
        End Set
    End Property

    Public Function GetVendorProbationaryDays() As Integer
        ' When Probationable is False, the result is 0 whatever the three day counts hold.
        If Probationable Then
            ' Unset counts add as 0. For example, 30 + Nothing + 60 gives 90.
            Return FirstProbationAlertDays.GetValueOrDefault(0) + SecondProbationAlertDays.GetValueOrDefault(0) + ProbationEndDays.GetValueOrDefault(0)
        End If

        Return 0
    End Function

    ''' <summary>
    ''' Specifies if the Vendor Management is restricted to only connected LAs of the Local Service Area
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property RestrictVendorManagementToLocalAgencies As Boolean

    ''' <summary>
    ''' Specifies number of months that vendor selection and purchase information will be shown on the Price Survey Resubmission Dashboard for LAs.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property PriceSurveyResubmissionMonths As Integer?

    ''' <summary>
    ''' Specifies the LA email addresses that will receive notifications when a batch process (Food Basket Analysis) runs but fails.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property BatchProcessFailureRecipient As String

    ''' <summary>
    ''' Specifies the number of months LAs and CAs will look back from the current date to return redeemed checks on the Check Reconciliation custom search.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ComplianceBuyRedeemedSearchMonths As Integer?

    ''' <summary>
    ''' Specifies if the Master Calendar slot purging feature is enabled or disabled
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property IsMasterCalendarSlotPurgeEnabled As Boolean

    ''' <summary>
    ''' Specifies number of past days that vendors can purge prior master calendar slots
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property MasterCalendarSlotPurgeDays As Integer?

    ''' <summary>
    ''' Specifies if the Price Survey module is disabled in the Vendor Portal
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property VendorPortalPriceSurveyDisabled As Boolean

    ''' <summary>
    ''' Message that displays after submitting an application
    ''' </summary>
    Public Property VendorPortalApplicationSubmittedMessage As String

    ''' <summary>
    '''  Specifies the number of days before a monitoring visit cannot be re-opened/closed during the selected expiration period
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property NumberOfDaysToReopenAMonitoringVisit As Integer?

    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' <summary>  Specifies the number of days before an inventory survey cannot be re-opened/closed during the selected expiration period and days after submission </summary>
    Public Property NumberOfDaysToReopenAnInventorySurvey As Integer?

    ''' <summary>
    ''' Specifies the time zone difference between the EBT system and the Tormevo.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>Used to compare EBT System transmitted transaction time to Tormevo client reported transaction time</remarks>
    Public Property EBTDateTimeOffset As Integer?

    ''' <summary>
    ''' Specifies what maximum allowed amount per ACH transaction the State Bank Account will allow
    ''' </summary>
    Public Property EBTMaximumACHAmount As Decimal?

    ''' <summary>
    ''' Specifies the maximum allowed size for a uploaded file
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property MaxPDFFileSizeKB As Integer?

    Private m_FMEBTIssuerID As String

    Public Property FMEBTIssuerID As String

        Get
            ' This is plain storage with no default. Nothing stays Nothing.
            Return m_FMEBTIssuerID
        End Get
        Set(value As String)
            m_FMEBTIssuerID = value
        End Set
    End Property

    Private m_FMEBTNumLength As Integer

    Public Property FMEBTNumLength As Integer
        Get
            ' This has no fallback. An unset value reads as 0, unlike the per-check limits
            ' that substitute a default.
            Return m_FMEBTNumLength
        End Get
        Set(value As Integer)
            m_FMEBTNumLength = value
        End Set
    End Property


    ''' <summary>
    ''' These shared arrays are returned directly to every caller. Changing an element changes
    ''' the result of EBTOnHoldDeactivationReasonIDs for all instances.
    ''' </summary>
    Private Shared _SolutranOnHoldDeactivationReasonIDs As Integer() = {EBTSuspensionSourceEnum.CardBlocked_Review}
    Private Shared _DefaultOnHoldDeactivationReasonIDs As Integer() = {EBTSuspensionSourceEnum.CardBlocked}
    ''' <summary>
    ''' Both default reason IDs are 3, so EBTDefaultDeactivationReasonID gives the same value
    ''' for every EBT system until one of these fields changes.
    ''' </summary>
    Private Shared _SolutranDefaultDeactivationReasonID As Int16 = 3
    Private Shared _DefaultDeactivationReasonID As Int16 = 3
    ''' <summary>
    ''' IsEBTEnabled is part of the test. When EBT is off, this and EBTSystemIsCDP both return
    ''' False, and every rule below that depends only on them returns False.
    ''' </summary>
    Public Function EBTSystemIsSolutran() As Boolean
        Return IsEBTEnabled AndAlso WICEBTSystemID = CType(Lookup.WICEBTSystemEnum.Solutran, Int16)
    End Function
    ''' <summary>
    ''' IsEBTEnabled gates this the same way.
    ''' </summary>
    Public Function EBTSystemIsCDP() As Boolean
        Return IsEBTEnabled AndAlso WICEBTSystemID = CType(Lookup.WICEBTSystemEnum.CDPFIS, Int16)
    End Function
    ''' <summary>
    ''' This is a narrower case of EBTSystemIsCDP. Any configuration that passes here also
    ''' passes EBTSystemIsCDP.
    ''' </summary>
    Public Function EBTSystemIsWashingtonCDP() As Boolean
        Return EBTSystemIsCDP() AndAlso EBTStateFIPSCode = 85
    End Function

    ''' <summary>
    ''' The sign-off rule applies only under EBTSystemIsSolutran or the 85 CDP case. Other CDP
    ''' configurations still sign off.
    ''' </summary>
    Public Function SuppressEBTSignOff() As Boolean
        Return EBTSystemIsSolutran() OrElse EBTSystemIsWashingtonCDP()
    End Function
    ''' <summary>
    ''' Any CDP configuration qualifies here, not just the 85 case.
    ''' </summary>
    Public Function SuppressEBTUnlockPIN() As Boolean
        Return EBTSystemIsSolutran() OrElse EBTSystemIsCDP()
    End Function

    ''' <summary>
    ''' This uses the same condition as SuppressEBTSignOff. Keep the two in step if the set of
    ''' systems changes.
    ''' </summary>
    Public Function TransmitLoggedInUserNameToEBTSystem() As Boolean
        Return EBTSystemIsSolutran() OrElse EBTSystemIsWashingtonCDP()
    End Function
    ''' <summary>
    ''' When EBT is disabled, this returns False and banking information is sent.
    ''' </summary>
    Public Function SuppressEBTTransmissionOfBankingInformation() As Boolean
        Return EBTSystemIsSolutran() OrElse EBTSystemIsCDP()
    End Function
    Public Function SuppressEBTProcessingOfVendorOperationalBatchFile() As Boolean
        Return EBTSystemIsSolutran() OrElse EBTSystemIsCDP()
    End Function
    Public Function SuppressEBTTransmissionOfFoodCategoryCode99() As Boolean
        Return EBTSystemIsSolutran() OrElse EBTSystemIsCDP()
    End Function
    Public Function SuppressEBTTransmissionOfInternalUpcCodes() As Boolean
        Return EBTSystemIsSolutran() OrElse EBTSystemIsCDP()
    End Function
    Public Function TransmitEBTUnitOfMeasureAbbreviation() As Boolean
        Return EBTSystemIsSolutran() OrElse EBTSystemIsCDP()
    End Function
    ''' <summary>
    ''' When EBT is disabled, this returns False.
    ''' </summary>
    Public Function SuppressEBTTransmissionOfACHDebits() As Boolean
        Return EBTSystemIsSolutran() OrElse EBTSystemIsCDP()
    End Function

    ''' <summary>
    ''' Only EBTSystemIsSolutran selects the shorter string limits below. Every other case,
    ''' including EBT disabled, gets the longer ones.
    ''' </summary>
    Private Function EBTSystemStringLengthsConformToWUMEI() As Boolean
        Return EBTSystemIsSolutran()
    End Function
    ''' <summary>
    ''' The limit is 30 characters under EBTSystemIsSolutran and 255 otherwise.
    ''' </summary>
    Public Function EBTSystemStreetAddress1MaxLength() As Integer
        Return If(EBTSystemStringLengthsConformToWUMEI(), 30, 255)
    End Function
    Public Function EBTSystemStreetAddress2MaxLength() As Integer
        Return If(EBTSystemStringLengthsConformToWUMEI(), 30, 255)
    End Function
    ''' <summary>
    ''' The limit is 25 characters under EBTSystemIsSolutran and 50 otherwise.
    ''' </summary>
    Public Function EBTSystemCityMaxLength() As Integer
        Return If(EBTSystemStringLengthsConformToWUMEI(), 25, 50)
    End Function
    ''' <summary>
    ''' This decides whether EBTStateAgencyID is zero-padded to three digits.
    ''' </summary>
    Private Function EBTStateAgencyIDConformsToTIG() As Boolean
        Return EBTSystemIsSolutran() OrElse EBTSystemIsWashingtonCDP()
    End Function
    ''' <summary>
    ''' The agency ID is built from EBTStateFIPSCode, but whether it is built depends on
    ''' StateFipsCode. If StateFipsCode is Nothing or not above 0, the digits are empty.
    ''' </summary>
    Public Function EBTStateAgencyID() As String
        EBTStateAgencyID = String.Empty
        ' GetValueOrDefault treats Nothing as 0, which fails the "> 0" test.
        If StateFipsCode.GetValueOrDefault > 0 Then EBTStateAgencyID = EBTStateFIPSCode.ToString
        ' Only in the padded form, the value is left-padded with zeros to exactly three
        ' characters and cut to the last three. For example, 85 becomes "085", 5 becomes
        ' "005", 1234 becomes "234", and empty digits become "000".
        If EBTStateAgencyIDConformsToTIG() Then EBTStateAgencyID = Right("000" & EBTStateAgencyID, 3)
    End Function
    ''' <summary>
    ''' Only EBTSystemIsSolutran uses the full year in batch file names.
    ''' </summary>
    Public Function TransmitFullYearInEBTBatchFileNames() As Boolean
        Return EBTSystemIsSolutran()
    End Function
    Public Function TransmitEBTStateAgencyIDInBatchFileHeaders() As Boolean
        ' The 85 case is already covered by EBTSystemIsCDP. The result equals
        ' EBTSystemIsSolutran() OrElse EBTSystemIsCDP().
        Return EBTSystemIsSolutran() OrElse EBTSystemIsWashingtonCDP() OrElse EBTSystemIsCDP()
    End Function
    Public Function EBTTransmitTormevoAsWorkstationID() As Boolean
        Return EBTSystemIsSolutran() OrElse EBTSystemIsWashingtonCDP()
    End Function
    ''' <summary>
    ''' This returns False whatever the configuration, so the corporation ID is always sent.
    ''' </summary>
    Public Function SuppressEBTTransmissionOfCorporationID() As Boolean
        Return False
    End Function
    ''' <summary>
    ''' This is the one rule that is True when EBT is disabled, because it negates the CDP test.
    ''' Only a CDP configuration sends the local agency ID.
    ''' </summary>
    Public Function SuppressEBTTransmissionOfLocalAgencyID() As Boolean
        ' CDP here covers all CDP configurations, including the 85 case.
        Return Not EBTSystemIsCDP()
    End Function
    Public Function EBTOnHoldDeactivationReasonIDs() As Integer()
        ' The caller receives the shared array, not a copy.
        Return If(EBTSystemIsSolutran(), _SolutranOnHoldDeactivationReasonIDs, _DefaultOnHoldDeactivationReasonIDs)
    End Function
    ''' <summary>
    ''' This returns 3 either way, since both fields hold 3.
    ''' </summary>
    Public Function EBTDefaultDeactivationReasonID() As Int16
        Return If(EBTSystemIsSolutran(), _SolutranDefaultDeactivationReasonID, _DefaultDeactivationReasonID)
    End Function
    ''' <summary>
    ''' When EBT is disabled, this is False and new card numbers are not accepted from the EBT
    ''' system.
    ''' </summary>
    Public Function AllowEBTSystemToAddNewCardNumbersToTormevo() As Boolean
        Return EBTSystemIsSolutran() OrElse EBTSystemIsCDP()
    End Function
    Public Function SuppressEBTTransmissionOfCorporateACHPayments() As Boolean
        ' The key is read from the security data service on every call, not from the cached
        ' configuration. A change takes effect without waiting for the reload in Current.
        Dim suppress As String = DataServicesFactory.GetSecurityDataservice().GetConfigurationValue("SuppressEBTTransmissionOfCorporateACHPayments")
        ' A missing or whitespace-only value means no suppression.
        If Not String.IsNullOrWhiteSpace(suppress) Then
            Try
                Return Convert.ToBoolean(suppress)    ' throws if value is "Yes"
            Catch
                ' Values that Convert.ToBoolean rejects fall back to their first letter. "yes"
                ' or "Y" gives True, while "no" or "1" gives False.
                Return suppress.ToUpperInvariant.StartsWith("Y")
            End Try
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' This is True only for the CDP configuration with EBTStateFIPSCode 85. Other CDP
    ''' configurations and EBTSystemIsSolutran give False.
    ''' </summary>
    Public Function EBTBatchSystemIsSSH() As Boolean
        ' NOTE that there are two batch route systems - CDP and SSH, and that CDP does not support batches at all
        Return EBTSystemIsWashingtonCDP()
    End Function
    Public Sub Save()
        ' XmlSerializer writes public read/write properties through their getters and includes
        ' public fields. Computed defaults, such as 18 food items per check or a state-based
        ' portal flag, are therefore written out as if they were stored. Once saved, they stop
        ' tracking their default rule, for example a later change of StateFipsCode.
        Dim writer As New Xml.Serialization.XmlSerializer(Me.GetType())
        Dim file As New IO.StringWriter

        writer.Serialize(file, Me)
        ' The text is read after Close. StringWriter keeps its buffer after it is closed, so
        ' ToString still returns the full document.
        file.Close()

        'persist this file
        Dim commonDataservice As ICommonDataService = DataServicesFactory.GetCommonDataservice()
        ' Saving does not replace the shared instance in m_SystemConfiguration. Other cached
        ' copies only see the saved text after their next reload.
        commonDataservice.SaveSystemConfiguration(file.ToString)

    End Sub
    ''' <summary>
    ''' XmlSerializer calls this parameterless constructor before it applies the stored
    ''' elements. The values set here are therefore the defaults for any element missing from
    ''' the stored XML. An element that is present overwrites them.
    ''' </summary>
    Public Sub New()
        ' Set default values before configuration is loaded.
        IsSSNVisible = True
        ' These defaults hold when the stored XML has no matching element or when no stored
        ' text exists.
        IsMilitaryStatusVisible = True
        CanIssueFromFormulaWarehouse = True
        ' A False set here equals the Boolean default. It is kept only to state the intended
        ' starting value.
        RequireApprovalForUserRoleAssignmentProcess = False
        AutomatedWICStaffRoleFTEDataload = False
        AllowInternalAuthentication = True
        HideSaveFakeButton = False

        ' This runs on every construction. That includes every XML load in Initialize and the
        ' bare instance made when no stored text exists, so each load contacts the login data
        ' service here as well as in Initialize.
        Dim loginDataservice As ILoginDataService = DataServicesFactory.GetLoginDataservice()
        ' If the stored XML contains a ForcePaymentsMultipleChecks element, it overrides this
        ' value, because the serializer sets properties after the constructor returns.
        ForcePaymentsMultipleChecks = loginDataservice.IsForcePaymentsMultipleChecks()
    End Sub
End Class
