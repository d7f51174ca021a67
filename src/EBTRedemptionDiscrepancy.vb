Imports System.Runtime.Serialization

<DataContract()>
Partial Public Class EBTRedemptionDiscrepancy
    Inherits ModelBase

    ''' <summary>
    ''' Every property in this class is a bare pass-through to its backing field: the setters do no
    ''' range check, so 0, negative or repeated values are stored exactly as given.
    ''' </summary>
    Private _RedemptionDiscrepancyId As Integer
    ''' <summary>
    ''' Holds the discrepancy type code. EBTRedemptionDiscrepancySearchObject.Description picks its
    ''' message by matching this value against EBTRedemptionDiscrepancyType.
    ''' </summary>
    <DataMember()>
    Public Property RedemptionDiscrepancyId() As Integer
        Get
            Return _RedemptionDiscrepancyId
        End Get
        Set(ByVal value As Integer)
            _RedemptionDiscrepancyId = value
        End Set
    End Property
    Private _EBTRedemptionTransactionID As Integer
    ''' <summary>
    ''' Because the class carries DataContract, serialization is opt-in: only members marked
    ''' DataMember are read and written by DataContractSerializer, and here that means the
    ''' properties rather than the private fields.
    ''' </summary>
    <DataMember()>
    Public Property EBTRedemptionTransactionID() As Integer
        Get
            Return _EBTRedemptionTransactionID
        End Get
        Set(ByVal value As Integer)
            _EBTRedemptionTransactionID = value
        End Set
    End Property
    ''' <summary>
    ''' Integer? keeps Nothing apart from 0; when it has no value, the serializer writes a nil
    ''' element, and reading that element back restores Nothing.
    ''' </summary>
    Private _FamilyID As Integer?
    ''' <summary>
    ''' These links may each be Nothing. EBTRedemptionTransactionID is a plain Integer and always
    ''' has a value, 0 when unset.
    ''' </summary>
    <DataMember()>
    Public Property FamilyID() As Integer?
        Get
            Return _FamilyID
        End Get
        Set(ByVal value As Integer?)
            _FamilyID = value
        End Set
    End Property
    Private _IndividualID As Integer?
    <DataMember()>
    Public Property IndividualID() As Integer?
        Get
            Return _IndividualID
        End Get
        Set(ByVal value As Integer?)
            _IndividualID = value
        End Set
    End Property
    ''' <summary>
    ''' This follows the same nullable pattern as FamilyID, so a missing link stays Nothing rather
    ''' than collapsing to 0.
    ''' </summary>
    Private _MockParticipantID As Integer?
    <DataMember()>
    Public Property MockParticipantID() As Integer?
        Get
            Return _MockParticipantID
        End Get
        Set(ByVal value As Integer?)
            _MockParticipantID = value
        End Set
    End Property
    Private _NTEUPCID As Integer?
    <DataMember()>
    Public Property NTEUPCID() As Integer?
        Get
            Return _NTEUPCID
        End Get
        Set(ByVal value As Integer?)
            _NTEUPCID = value
        End Set
    End Property
    Private _FoodSubcategoryID As Integer?
    <DataMember()>
    Public Property FoodSubcategoryID() As Integer?
        Get
            Return _FoodSubcategoryID
        End Get
        Set(ByVal value As Integer?)
            _FoodSubcategoryID = value
        End Set
    End Property
    ''' <summary>
    ''' Each nullable link is set independently: the class enforces no rule that one or more of them
    ''' be filled, so all may be Nothing at once.
    ''' </summary>
    Private _CardDeactivationID As Integer?
    <DataMember()>
    Public Property CardDeactivationID() As Integer?
        Get
            Return _CardDeactivationID
        End Get
        Set(ByVal value As Integer?)
            _CardDeactivationID = value
        End Set
    End Property
    ''' <summary>
    ''' A Boolean defaults to False, so a new instance, or a deserialized one whose payload omits
    ''' this element, counts as not dismissed.
    ''' </summary>
    Private _IsDismissed As Boolean
    ''' <summary>
    ''' A member added to this class also needs a line in
    ''' EBTRedemptionDiscrepancySearchObject.GetRedemptionDiscrepancy, or copies made there drop it.
    ''' </summary>
    <DataMember()>
    Public Property IsDismissed() As Boolean
        Get
            Return _IsDismissed
        End Get
        Set(ByVal value As Boolean)
            _IsDismissed = value
        End Set
    End Property
End Class
