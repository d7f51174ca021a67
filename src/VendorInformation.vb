' Gathers a vendor and its related records into one serializable data contract, so the whole
' picture can be passed as a single object. These records include its authorization and status,
' phones, addresses, parent organization, contacts, owners, operations, suppliers, assessment
' questions and answers, and signature. Two helper methods read the populated properties without
' changing them. GetAddresses collects every address that is present, both directly and through
' owner records, and GetAssessmentQuestionIDs collects the question IDs that the answers refer to.
' Both build a new list on each call, so the properties must be filled before either is called.
Imports System.Runtime.Serialization

''' <summary>
''' Provides a conglomerate entity that contains all information about a vendor.
''' </summary>
<Serializable>
<DataContract>
Public Class VendorInformation

    <DataMember()>
    Public Property Vendor As Vendor

    <DataMember()>
    Public Property VendorStoreType As Lookup.VendorStoreType

    <DataMember()>
    Public Property VendorOwnershipType As Lookup.VendorOwnershipType

    <DataMember()>
    Public Property VendorAuthorization As VendorAuthorization

    <DataMember()>
    Public Property VendorAuthorizationStatus As Lookup.VendorAuthorizationStatus

    <DataMember()>
    Public Property VendorAuthorizationSubmittedStep As VendorAuthorizationStep

    <DataMember()>
    Public Property VendorWicID As VendorWICIdHistory

    <DataMember()>
    Public Property VendorPhone As Phone

    <DataMember()>
    Public Property VendorFax As Phone

    <DataMember()>
    Public Property VendorLocalAgency As LocalAgency

    <DataMember()>
    Public Property VendorParent As VendorParent

    <DataMember()>
    Public Property VendorParentCommuncationPreference As Lookup.CommunicationPreference

    <DataMember()>
    Public Property VendorParentPhone As Phone

    <DataMember()>
    Public Property VendorParentFax As Phone

    <DataMember()>
    Public Property VendorParentPhysicalAddress As Address

    <DataMember()>
    Public Property VendorParentMailingAddress As Address

    <DataMember()>
    Public Property VendorParentContacts As IEnumerable(Of VendorContactPerson)

    <DataMember()>
    Public Property VendorParentOwners As IEnumerable(Of VendorParentOwner)

    <DataMember()>
    Public Property VendorPhysicalAddress As Address

    <DataMember()>
    Public Property VendorMailingAddress As Address

    <DataMember()>
    Public Property VendorContacts As IEnumerable(Of VendorContactPerson)

    ''' <summary>
    ''' These are link records; each owner's details hang off the link's VendorOwner, which may be
    ''' Nothing.
    ''' </summary>
    <DataMember()>
    Public Property VendorOwners As IEnumerable(Of VendorToVendorOwner)

    <DataMember()>
    Public Property VendorOperation As VendorOperation

    <DataMember()>
    Public Property VendorHoursOfOperations As IEnumerable(Of HoursOfOperation)

    <DataMember()>
    Public Property PrimaryFormulaSupplier As FormulaSupplier

    <DataMember()>
    Public Property PrimaryGrocerySupplier As GrocerySupplier

    <DataMember()>
    Public Property StateDefinedQuestions As IEnumerable(Of AssessmentQuestion)

    <DataMember()>
    Public Property VendorAuthorizationQuestionAnswers As IEnumerable(Of AssessmentAnswer)

    <DataMember()>
    Public Property VendorSignature As VendorSignature

    <DataMember()>
    Public Property IsVendorApplicationUpdated As Boolean

    ''' <summary>
    ''' Returns a list that is never Nothing, and it is empty when no address is set. The order is
    ''' parent physical, parent mailing, vendor physical, vendor mailing, then parent owners'
    ''' residential addresses, then vendor owners' addresses.
    ''' </summary>
    Public Function GetAddresses() As IEnumerable(Of Address)
        Dim returnEntities As New List(Of Address)

        ' Each single address is added only when present, so a Nothing never enters the list.
        If VendorParentPhysicalAddress IsNot Nothing Then returnEntities.Add(VendorParentPhysicalAddress)
        If VendorParentMailingAddress IsNot Nothing Then returnEntities.Add(VendorParentMailingAddress)
        If VendorPhysicalAddress IsNot Nothing Then returnEntities.Add(VendorPhysicalAddress)
        If VendorMailingAddress IsNot Nothing Then returnEntities.Add(VendorMailingAddress)

        If VendorParentOwners IsNot Nothing Then
            ' Parent owners contribute their ResidentialAddress, and any owner without one is
            ' skipped.
            returnEntities.MergeRange(VendorParentOwners.Where(Function(vo) vo.ResidentialAddress IsNot Nothing).
                                                         Select(Function(vo) vo.ResidentialAddress).
                                                         ToList)
        End If

        If VendorOwners IsNot Nothing Then
            ' AndAlso short-circuits, so vo.VendorOwner.Address is read only when the link
            ' actually has a VendorOwner; without that first test a link lacking an owner would
            ' throw.
            returnEntities.MergeRange(VendorOwners.Where(Function(vo) vo.VendorOwner IsNot Nothing AndAlso vo.VendorOwner.Address IsNot Nothing).
                                                   Select(Function(vo) vo.VendorOwner.Address).
                                                   ToList)
        End If

        Return returnEntities.AsEnumerable
    End Function ' GetAddresses() As IEnumerable(Of Address)

    ''' <summary>
    ''' Yields the AssessmentQuestionID of each answer, in answer order. StateDefinedQuestions is
    ''' not consulted, so questions with no answer are not included.
    ''' </summary>
    Public Function GetAssessmentQuestionIDs() As IEnumerable(Of Integer)
        Dim returnEntities As New List(Of Integer)

        ' When no answers are set, the result is an empty sequence rather than Nothing.
        If VendorAuthorizationQuestionAnswers IsNot Nothing Then
            returnEntities.MergeRange(VendorAuthorizationQuestionAnswers.Select(Function(m) m.AssessmentQuestionID).AsEnumerable)
        End If

        Return returnEntities.AsEnumerable
    End Function ' GetAssessmentQuestionIDs() As IEnumerable(Of Integer)

End Class ' VendorInformation
