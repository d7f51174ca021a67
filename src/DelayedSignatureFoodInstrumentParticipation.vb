' Links a food instrument to a delayed-signature participation and, optionally, to a regular
' participation, and travels as a data contract. Each navigation property's setter copies the
' assigned object's ID into the matching ID property, so records built from objects carry the keys
' the data service needs. The FoodInstrument getter loads the instrument by its ID on first
' access. The CopyTo overloads copy those IDs onto another record, and the shared methods pass
' lookups, saves and deletes straight to the food data service.
Imports System.Runtime.Serialization

<DataContract()>
Public Class DelayedSignatureFoodInstrumentParticipation
    Inherits ModelBase

    ''' <summary>
    ''' Backing fields for the navigation properties. Assigning Nothing clears a field but leaves
    ''' its ID property unchanged.
    ''' </summary>
    Private m_DelayedSignatureParticipation As DelayedSignatureParticipation
    Private m_Participation As Participation
    Private m_FoodInstrument As FoodInstrument

    <DataMember()>
    Public Overridable Property ParticipationID As Integer?
    <DataMember()>
    Public Overridable Property DelayedSignatureParticipationID As Integer?
    <DataMember()>
    Public Overridable Property FoodInstrumentID As Integer
    <DataMember()>
    Public Overridable Property DelayedSignatureParticipation As DelayedSignatureParticipation
        Get
            Return m_DelayedSignatureParticipation
        End Get
        Set(value As DelayedSignatureParticipation)
            m_DelayedSignatureParticipation = value

            ' Because of this guard, clearing the object keeps DelayedSignatureParticipationID, so
            ' the record still refers to its delayed-signature participation by ID.
            If m_DelayedSignatureParticipation IsNot Nothing Then
                DelayedSignatureParticipationID = m_DelayedSignatureParticipation.ID
            End If
        End Set
    End Property
    <DataMember>
    Public Overridable Property Participation As Participation
        Get
            Return m_Participation
        End Get
        Set(value As Participation)
            m_Participation = value
            If (m_Participation IsNot Nothing) Then
                ParticipationID = m_Participation.ID
            End If
        End Set
    End Property

    ''' <summary>
    ''' Not marked as a DataMember, so only FoodInstrumentID is serialized, and the receiving side
    ''' loads the object again through this getter.
    ''' </summary>
    Public Overridable Property FoodInstrument As FoodInstrument
        Get
            ' Loads only when nothing is cached and the ID is positive, so the default ID of 0
            ' returns Nothing without a lookup. Once an instrument is cached, changing
            ' FoodInstrumentID does not reload it.
            If m_FoodInstrument Is Nothing AndAlso FoodInstrumentID > 0 Then
                m_FoodInstrument = Tormevo.Model.FoodInstrument.GetFoodInstrument(FoodInstrumentID)
            End If
            Return m_FoodInstrument
        End Get
        Set(value As FoodInstrument)
            m_FoodInstrument = value
            If m_FoodInstrument IsNot Nothing Then
                FoodInstrumentID = m_FoodInstrument.ID
            End If
        End Set
    End Property

    ''' <summary>
    ''' Copies this record's DelayedSignatureParticipationID into the target's ParticipationID; this
    ''' record's own ParticipationID is not used. When the delayed ID has no value, the target's
    ''' ParticipationID is left as it was. Only fields on the target are set; the passed reference
    ''' is never replaced.
    ''' </summary>
    Public Sub CopyTo(ByRef foodInstrumentParticipation As FoodInstrumentParticipation)
        With foodInstrumentParticipation
            If DelayedSignatureParticipationID.HasValue = True Then
                .ParticipationID = DelayedSignatureParticipationID.Value
            End If
            .FoodInstrumentID = FoodInstrumentID
        End With
    End Sub
    ''' <summary>
    ''' Each nullable ID overwrites the target only when it has a value. For example, with
    ''' ParticipationID Nothing and DelayedSignatureParticipationID 5, the target keeps its own
    ''' ParticipationID and gets 5. FoodInstrumentID is always copied.
    ''' </summary>
    Public Sub CopyTo(ByRef DelayedfoodInstrumentParticipation As DelayedSignatureFoodInstrumentParticipation)
        With DelayedfoodInstrumentParticipation
            If DelayedSignatureParticipationID.HasValue = True Then
                .DelayedSignatureParticipationID = DelayedSignatureParticipationID.Value
            End If
            If ParticipationID.HasValue = True Then
                .ParticipationID = ParticipationID.Value
            End If
            .FoodInstrumentID = FoodInstrumentID
        End With
    End Sub
    Public Shared Function GetDelayedSignatureFoodInstrumentParticipationsByFICreationStatusID(FamilyID As Integer, FICreationStatusID As Integer, ClinicID As Integer) As IList(Of DelayedSignatureFoodInstrumentParticipation)
        Return DataServicesFactory.GetFoodDataService.GetDelayedSignatureFoodInstrumentParticipationsByFICreationStatusID(FamilyID, FICreationStatusID, ClinicID)
    End Function

    ''' <summary>
    ''' Clears each DelayedSignatureParticipation object before saving, so the service gets the
    ''' records without that object attached. The ID property survives because the setter keeps it
    ''' on Nothing. The caller's list objects are changed in place.
    ''' </summary>
    Public Shared Function SaveorUpdatedelayedSignatureParticipationtoFoodinstruments(delayedSignatureParticipationtoFoodInstruments As List(Of DelayedSignatureFoodInstrumentParticipation)) As Boolean
        For Each delayedSig In delayedSignatureParticipationtoFoodInstruments
            delayedSig.DelayedSignatureParticipation = Nothing
        Next
        Return DataServicesFactory.GetFoodDataService().SaveorUpdateDelayedSignatureParticipationToFoodInstruments(delayedSignatureParticipationtoFoodInstruments)
    End Function
    Public Shared Function DeleteDelayedSignatureParticipationtoFoodInstruments(delayedSignatureParticipationtoFoodInstrumentIds As List(Of Integer)) As Boolean
        Return DataServicesFactory.GetFoodDataService().DeleteDelayedSignatureParticipationstoFoodInstruments(delayedSignatureParticipationtoFoodInstrumentIds)
    End Function

    Public Shared Function GetDelayedSignatureFoodInstrumenttoParticipationsbyFoodInstrumentId(foodinstrumentId As Integer) As List(Of DelayedSignatureFoodInstrumentParticipation)
        Return DataServicesFactory.GetFoodDataService().GetDelayedSignatureFoodInstrumenttoParticipationsbyFoodInstrumentId(foodinstrumentId)
    End Function

    Public Shared Function GetDelayedSignatureFoodInstrumentParticipations(FoodInstrumentIDList As List(Of Integer)) As List(Of DelayedSignatureFoodInstrumentParticipation)
        Return DataServicesFactory.GetFoodDataService().GetDelayedSignatureFoodInstrumentParticipationsByFIIDList(FoodInstrumentIDList)
    End Function

    Public Shared Function GetDelayedSignatureFoodInstrumentParticipations(FamilyID As Integer) As List(Of DelayedSignatureFoodInstrumentParticipation)
        Return DataServicesFactory.GetFoodDataService.GetDelayedSignatureFoodInstrumentParticipationsByFamilyID(FamilyID)
    End Function

    Public Shared Function GetDelayedSignatureFoodInstrumentParticipationsByIndividualID(IndividualID As Integer) As List(Of DelayedSignatureFoodInstrumentParticipation)
        Return DataServicesFactory.GetFoodDataService.GetDelayedSignatureFoodInstrumentParticipationsByIndividualID(IndividualID)
    End Function

    Public Shared Function GetDelayedSignatureFoodInstrumentParticipationsByClinicID(ClinicID As Integer) As List(Of DelayedSignatureFoodInstrumentParticipation)
        Return DataServicesFactory.GetFoodDataService.GetDelayedSignatureFoodInstrumentParticipationsByClinicID(ClinicID)
    End Function

End Class
