Imports System.Runtime.Serialization
Imports Tormevo.Framework.Model


<DataContract()> Partial Public Class FoodInstrumentParticipation
    Inherits ModelBase

#Region "Properties"
    ''' <summary>
    ''' These ID properties are what the data contract carries; the object properties below only
    ''' fill them in.
    ''' </summary>
    <DataMember()> Public Overridable Property ParticipationID As Integer
    <DataMember()> Public Overridable Property FoodInstrumentID As Integer

    Private m_Participation As Participation
    <DataMember()> Public Overridable Property Participation As Participation
        Get
            Return m_Participation
        End Get
        Set(value As Participation)
            m_Participation = value
            ' Assigning Nothing clears the object but leaves the last ParticipationID in place.
            If m_Participation IsNot Nothing Then
                Me.ParticipationID = m_Participation.ID
            End If
        End Set
    End Property

    Private m_FoodInstrument As FoodInstrument
    ''' <summary>
    ''' Unlike Participation, this property has no DataMember attribute, so only FoodInstrumentID is
    ''' serialized.
    ''' </summary>
    Public Overridable Property FoodInstrument As FoodInstrument
        Get
            Return m_FoodInstrument
        End Get
        Set(value As FoodInstrument)
            m_FoodInstrument = value
            ' As with Participation, assigning Nothing keeps the earlier FoodInstrumentID.
            If m_FoodInstrument IsNot Nothing Then
                Me.FoodInstrumentID = m_FoodInstrument.ID
            End If
        End Set
    End Property
#End Region

#Region "Public Functions"
    Public Shared Function SaveorUpdateFoodInstrumenttoParticipations(foodInstrumenttoParticipations As List(Of FoodInstrumentParticipation)) As Boolean
        Dim foodService = DataServicesFactory.GetFoodDataService()
        Return foodService.SaveorUpdateFoodInstrumentParticipations(foodInstrumenttoParticipations)
    End Function

    Public Shared Function GetFoodInstrumentParticipationsByFoodInstrumentID(ByVal FoodInstrumentID As Integer) As List(Of FoodInstrumentParticipation)
        Dim DataService = DataServicesFactory.GetFoodDataService()
        Return DataService.GetFoodInstrumentParticipationsByFoodInstrumentID(FoodInstrumentID)
    End Function

    ''' <summary>
    ''' Builds unsaved link objects, one per ID and in list order, with only the two IDs set;
    ''' duplicate IDs produce duplicate links, and an empty list gives an empty result. The links
    ''' can then be passed to SaveorUpdateFoodInstrumenttoParticipations.
    ''' </summary>
    Public Shared Function CreateFoodInstrumentParticipations(ByVal FoodInstrumentID As Integer, ByVal ParticipationIDList As List(Of Integer)) As List(Of FoodInstrumentParticipation)
        Dim FoodInstrumentParticipationList As New List(Of FoodInstrumentParticipation)

        For Each ParticipationID As Integer In ParticipationIDList
            FoodInstrumentParticipationList.Add(New FoodInstrumentParticipation With {.FoodInstrumentID = FoodInstrumentID, .ParticipationID = ParticipationID})

        Next

        Return FoodInstrumentParticipationList

    End Function

    Public Shared Function GetIssuedFoodInstrumentParticipations(ByVal FamilyID As Integer) As List(Of FoodInstrumentParticipation)
        Dim DataService = DataServicesFactory.GetFoodDataService()
        Return DataService.GetIssuedFoodInstrumentParticipationsByFamilyID(FamilyID)
    End Function
#End Region

End Class
