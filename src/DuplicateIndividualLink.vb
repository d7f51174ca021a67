' Records a link between a primary individual and a possible duplicate, plus an unlinked flag.
' Each method hands its work to the family data service obtained from DataServicesFactory. Add
' stores the link, and UnLink passes the two individual IDs. Shared functions look up links and
' counts, check whether a pair may be linked, and load an individual by ID.
Imports System.Runtime.Serialization
Imports Tormevo.Framework.ExtensionMethods

Public Class DuplicateIndividualLink
    Inherits ModelBase

    Sub New()
        MyBase.New()
    End Sub


    <DataMember()>
    Public Overridable Property IndividualID As Integer

    <DataMember()>
    Public Property Individual As Individual

    <DataMember()>
    Public Overridable Property DuplicateIndividualID As Integer

    <DataMember()>
    Public Property DuplicateIndividual As Individual

    <DataMember()>
    Public Overridable Property IsUnlinked As Boolean

#Region "Public Methods"

    Public Sub Add()
        ' The whole object goes to the service, and the service's return value overwrites ID. Call
        ' Add once, on a link that has not been stored.
        ID = DataServicesFactory.GetFamilyDataservice().AddDuplicateIndividualLink(Me)
    End Sub

    Public Sub UnLink()
        ' Only the two individual IDs are passed, not ID. This object's IsUnlinked is not changed
        ' here.
        DataServicesFactory.GetFamilyDataservice().UnLink(Me.IndividualID, Me.DuplicateIndividualID)
    End Sub

    ''' <summary>
    ''' IsFetchingPrimaryLinks is passed through unchanged, and the service decides which side of
    ''' the link it selects.
    ''' </summary>
    Public Shared Function GetDuplicateIndividualLinksByIndividualID(IndividualID As Integer, IsFetchingPrimaryLinks As Boolean) As List(Of DuplicateIndividualLink)

        Return DataServicesFactory.GetFamilyDataservice().GetDuplicateIndividualLinksByIndividualID(IndividualID, IsFetchingPrimaryLinks)

    End Function

    Public Shared Function GetDuplicateIndividualLinksWithCndsIdCountByIndividualID(IndividualID As Integer, IsFetchingPrimaryLinks As Boolean) As Integer

        Return DataServicesFactory.GetFamilyDataservice().GetDuplicateIndividualLinksWithCndsIdCountByIndividualID(IndividualID, IsFetchingPrimaryLinks)

    End Function

    ''' <summary>
    ''' Returns the service's DuplicateIndividualValidation rather than a Boolean, for the primary
    ''' and duplicate IDs in that order.
    ''' </summary>
    Public Shared Function CanAddDuplicateIndividualLink(PrimaryIndividualID As Integer, DuplicateIndividualID As Integer) As DuplicateIndividualValidation

        Return DataServicesFactory.GetFamilyDataservice().CanAddDuplicateIndividualLink(PrimaryIndividualID, DuplicateIndividualID)

    End Function

    Public Shared Function GetIndividualByID(IndividualID As Integer) As Individual
        Return DataServicesFactory.GetFamilyDataservice().GetIndividual(IndividualID)
    End Function
#End Region

End Class
