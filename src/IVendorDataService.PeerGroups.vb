Imports System.ServiceModel
Partial Public Interface IVendorDataService

    ''' <summary>
    ''' Get Peer Group Criteria for the purposes of creating services, rules, messages, etc.
    ''' </summary>
    ''' <param name="VendorID">VendorID to be used to search for PeerGroupCriteriaIDs established by current peer group evaluation</param>
    ''' <returns>PeerGroupCriteria severvice/rule/message tokens for use in sending applyresult to user decision</returns>
    <OperationContract()>
    Function GetPeerGroupEvalList(ByVal VendorID As Integer) As Tuple(Of MassPeerGroupEvalItem, Dictionary(Of Integer, Integer))

    ''' <summary>
    ''' Gets a list of store-producttype pairs eligible for evaluating into peer groups based on sales
    ''' </summary>
    ''' <returns>List of store-producttype paired criteria to be evaulated</returns>
    <OperationContract()>
    Function GetMassPeerGroupEvalList(Filter As MassPeerGroupEvalFilter) As List(Of MassPeerGroupEvalItem)

    ''' <summary>
    ''' Saves peer group results for a mass evaluation of peer group eligiblity criteria.
    ''' Staging table to PeerGroup.PeerGroupCriteria table, followed by running the peer groupification process on PeerGroupCriteria
    ''' </summary>
    ''' <returns>Boolean of success result</returns>
    <OperationContract()>
    Function MassPeerGroupUpdate(_List As List(Of MassPeerGroupEvalItem)) As Boolean

    <OperationContract()>
    Function AssignPeerGroup(ByVal PeerGroupAssignment As PeerGroupAssignment) As Integer

    <OperationContract()>
    <TransactionFlow(TransactionFlowOption.Allowed)>
    Function DeletePeerGroup(ByVal PeerGroup As PeerGroup) As Boolean

    <OperationContract()>
    Function GetActivePeerGroupCriteriaSettings() As PeerGroupCriteriaSetting

    <OperationContract()>
    Function GetAllPeerGroups() As List(Of PeerGroup)

    <OperationContract()>
    Function GetAllPeerGroupsIncludingInactive() As List(Of PeerGroup)

    <OperationContract()>
    Function GetAssignedPeerGroupCriteriaSettings(ByVal PeerGroupCriteriaSettingID As Integer) As PeerGroupCriteriaSetting

    <OperationContract()>
    Function GetCriteria(ByVal PeerGroupID As Integer) As PeerGroupCriteria

    <OperationContract()>
    Function GetCriteriaForAllPeerGroups() As List(Of PeerGroupCriteria)

    <OperationContract()>
    Function GetCurrentPeerGroupAssignment(ByVal VendorID As Integer) As PeerGroupAssignment

    <OperationContract()>
    Function GetPeerGroup(ByVal PeerGroupID As Integer) As PeerGroup

    <OperationContract()>
    Function GetVendorPeerGroupAssignment(ByVal VendorID As Integer, ByVal AsOfDate As Date) As PeerGroupAssignment

    <OperationContract()>
    Function InsertOrUpdatePeerGroup(ByVal PeerGroup As PeerGroup, ByVal PeerGroupCriteria As PeerGroupCriteria) As Integer

    <OperationContract()>
    Function InsertPeerGroupCriteriaSetting(ByVal PeerGroupCriteriaSetting As PeerGroupCriteriaSetting) As PeerGroupCriteriaSetting

End Interface
