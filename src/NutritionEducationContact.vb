' Models one nutrition education contact for one individual, with its detail lines and refusals,
' and serializes as a data contract. The individual is loaded lazily from its ID. The two child
' lists start empty, so callers can add to them directly. Saving and every query forward to the
' care plan data service, which is fetched from the factory on each call; the instance save writes
' the returned integer into the inherited ID.
Imports Tormevo.Common.Logging
Imports System.Runtime.Serialization

<DataContract()>
Public Class NutritionEducationContact
    Inherits Contact

#Region "Private Variables"
    Private m_Individual As Individual
    Private m_WasNutritionalEducationOffered As Boolean

#End Region

#Region "Contract Properties"
    <DataMember()>
    Property IndividualID As Integer

    <DataMember()>
    Property IsHighRisk As Boolean

    <DataMember()>
    Public Property Individual As Individual
        Get
            ' IndividualID is an Integer, so comparing it with Nothing tests against 0; an ID of 0
            ' skips loading and returns whatever was assigned through the setter.
            If IndividualID <> Nothing Then
                ' The first read fetches the individual from the family data service. Later reads
                ' replace it with the cached Woman or Child of the same ID, chosen by the type of
                ' the instance already held, so the cache's copy replaces an assigned one.
                If m_Individual Is Nothing Then
                    m_Individual = DataServicesFactory.GetFamilyDataservice().GetIndividual(IndividualID)
                Else
                    If m_Individual.IsWoman() Then
                        m_Individual = Cache.Retrieve(Of Woman)(IndividualID)
                    Else
                        m_Individual = Cache.Retrieve(Of Child)(IndividualID)
                    End If
                End If
            End If

            Return m_Individual
        End Get
        Set(value As Individual)
            m_Individual = value
        End Set
    End Property

    <DataMember()>
    Public Property WasNutritionEducationOffered As Boolean
        Get
            Return m_WasNutritionalEducationOffered
        End Get
        Set(value As Boolean)
            m_WasNutritionalEducationOffered = value
        End Set
    End Property

    <DataMember()>
    Public Property NutritionEducationContactDetails As List(Of NutritionEducationContactDetail)
        Get
            Return m_NutritionEducationContactDetails
        End Get
        Set(value As List(Of NutritionEducationContactDetail))
            m_NutritionEducationContactDetails = value
        End Set
    End Property
    ''' <summary>
    ''' Starts as an empty list, so reading the property yields Nothing only if a caller assigns
    ''' Nothing.
    ''' </summary>
    Private m_NutritionEducationContactDetails As NEW List(Of NutritionEducationContactDetail)

    <DataMember()>
    Public Property NutritionEducationContactRefusals As List(Of NutritionEducationContactRefusal)
        Get
            Return m_NutritionEducationContactRefusals
        End Get
        Set(value As List(Of NutritionEducationContactRefusal))
            m_NutritionEducationContactRefusals = value
        End Set
    End Property
    Private m_NutritionEducationContactRefusals As NEW List(Of NutritionEducationContactRefusal)

#End Region

#Region "Constructors"
#End Region

#Region "Methods"
    ''' <summary>
    ''' The passed list, not this instance, is what gets saved; the returned integer becomes this
    ''' contact's ID, so call it on the contact whose ID should be updated.
    ''' </summary>
    Public Function SaveNutrionEducationContact(NutritionEducationContacts As List(Of NutritionEducationContact)) As Integer
        ID = DataServicesFactory.GetCarePlanDataService().SaveNutrionEducationContact(NutritionEducationContacts)
        Return ID
    End Function

    Public Shared Function GetNutritionEducationContacts(IndividualID As Integer) As IList(Of NutritionEducationContact)
        Return DataServicesFactory.GetCarePlanDataService().GetNutritionEducationContacts(IndividualID)
    End Function

    Public Shared Function GetNutritionEducationContactsByIndividualAndCertID(IndividualID As Integer, CertificationID As Integer) As List(Of NutritionEducationContact)
        Return DataServicesFactory.GetCarePlanDataService().GetNutritionEducationContactsByIndividualAndCertID(IndividualID, CertificationID)
    End Function

    Public Shared Function GetNutritionEducationContact(ID As Integer) As NutritionEducationContact
        Return DataServicesFactory.GetCarePlanDataService().GetNutritionEducationContact(ID)
    End Function

    ''' <summary>
    ''' Mode is passed through untouched; its accepted values are decided by the data service.
    ''' </summary>
    Public Shared Function GetNutritionEducationContactByIndividualAndDate(IndividualIDs As List(Of Integer), ContactDate As DateTime, Mode As String) As List(Of NutritionEducationContact)
        Return DataServicesFactory.GetCarePlanDataService().GetNutritionEducationContactByIndividualAndDate(IndividualIDs, ContactDate, Mode)
    End Function

    Public Shared Function GetNutritionEducationContactByIndividual(IndividualIDs As List(Of Integer)) As List(Of NutritionEducationContact)
        Return DataServicesFactory.GetCarePlanDataService().GetNutritionEducationContactByIndividual(IndividualIDs)
    End Function

    Public Shared Function NutritionEducationEODProcess() As Boolean
        Return DataServicesFactory.GetCarePlanDataService().NutritionEducationEODProcess()
    End Function

#End Region

End Class
