Imports System.ServiceModel
Imports Tormevo.Common.WebServices

''' <summary>
''' Uses the same namespace string as IAppointmentDataService. It is part of the contract's
''' identity on the wire, so changing it breaks clients and configuration built against the
''' current value.
''' </summary>
<ServiceContract([Namespace]:="www.fns.usda.gov/WIC/Tormevo")>
Public Interface ICarePlanDataService
    Inherits IServiceContract

    ''' <summary>
    ''' Get latest updated date of Nutrition education topics from Interim table
    ''' </summary>
    ''' <returns>latest updated date of Nutrition Education Topic</returns>
    <OperationContract()>
    Function GetNutritionEducationTopicsLatestUpdate() As Date

    ''' <summary>
    ''' DeleteNutritionEducationContactDetail
    ''' </summary>
    ''' <param name="NtritionalEducationContactDetailID">NutritionEducationContactDetailID to be deleted</param>
    ''' <returns>true/false</returns>
    <OperationContract()>
    Function DeleteNutritionEducationContactDetail(ByVal NtritionalEducationContactDetailID As Integer) As Boolean

    ''' <summary>
    ''' Takes no parameters and returns only a Boolean. The caller cannot choose which records
    ''' the end-of-day run processes; that is decided entirely on the service side. A False
    ''' result gives no further detail, so failures have to be traced in the service itself.
    ''' </summary>
    <OperationContract()>
    Function NutritionEducationEODProcess() As Boolean

    ''' <summary>
    ''' Deletes the record from BreastPumpIssuanceAnswers for specified answer ID(s)
    ''' </summary>
    ''' <returns>True/False</returns>
    <OperationContract()>
    Function DeleteBreastPumpIssuanceAnswers(ByVal BreastPumpIssuanceContactID As Integer, ByVal BreastPumpIssuanceAnswerIDs As IList(Of Integer)) As Boolean

    ''' <summary>
    ''' Remove BreastPumpIssuanceQuestion record and related answers
    ''' </summary>
    ''' <param name="BreastPumpIssuanceQuestionID">BreastPumpIssuanceQuestionID to remove</param>
    <OperationContract()>
    Sub RemoveBreastPumpIssuanceQuestion(ByVal BreastPumpIssuanceQuestionID As Integer)

    ''' <summary>
    ''' Remove BreastPumpIssuanceQuestionAnswer record
    ''' </summary>
    ''' <param name="BreastPumpIssuanceQuestionAnswerID">BreastPumpIssuanceQuestionAnswerID to remove</param>
    <OperationContract()>
    Sub RemoveBreastPumpIssuanceQuestionAnswer(ByVal BreastPumpIssuanceQuestionAnswerID As Integer)

    ''' <summary>
    ''' Remove all BreastPumpIssuanceAnswer record in case of user has changed "Yes" to "No" or "No" to Null, removing all BreastPumpIssuanceAnswers for question prior to save
    ''' </summary>
    ''' <param name="BreastPumpIssuanceQuestionID">BreastPumpIssuanceQuestionID to remove</param>
    <OperationContract()>
    Sub RemoveBreastPumpIssuanceAnswersForQuestion(ByVal BreastPumpIssuanceQuestionID As Integer)

    ''' <summary>
    ''' Deletes the record from PeerCounseling table
    ''' </summary>
    <OperationContract()>
    Function DeletePeerCounseling(PeerCounselingID As Integer) As Boolean

    ''' <summary>
    ''' Deletes the record from FreeFormCarePlanGoal table
    ''' </summary>
    <OperationContract()>
    Function DeleteFreeFormGoal(CarePlanGoalID As Integer) As Boolean

    ''' <summary>
    ''' Deletes the record from CarePlanGoalAssigned table
    ''' </summary>
    <OperationContract()>
    Function DeleteCarePlanGoalAssigned(CarePlanGoalAssignedID As Integer) As Boolean

    ''' <summary>
    ''' Deletes the record from Referral table
    ''' </summary>
    ''' <param name="ReferralContactDetailID">ReferralContactDetailID</param>
    <OperationContract()>
    Function DeleteReferralContactDetail(ReferralContactDetailID As Integer) As Boolean

    ''' <summary>Gets Individual's previous cert end date if prevcertenddate is with in 30 days of current cert start date.</summary>
    ''' <returns>Result</returns>
    <OperationContract()>
    Function PrevCertEndDateWithIn30DaysOfCertStartdate(CertId As Integer, IndId As Integer) As Date

End Interface
