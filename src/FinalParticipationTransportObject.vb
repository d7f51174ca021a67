''' <summary>
''' Turns delayed-signature participations into serializable transport records that hold only the
''' participation ID and its food-instrument participation list. ConvertToTransportObjects walks the
''' input in order and emits one record per participation, so output order and count match the
''' input.
''' </summary>
Public Class FinalParticipationTransportObject
    <Runtime.Serialization.DataMember>
    Public Property ParticipationID As Integer

    <Runtime.Serialization.DataMember>
    Public Property FIParticipations As List(Of DelayedSignatureFoodInstrumentParticipation)


    ''' <summary>
    ''' Utility function to convert fully populated vendor classes to generic data transport classes
    ''' </summary>
    ''' <param name="Participations"></param>
    ''' <returns></returns>
    Public Shared Function ConvertToTransportObjects(ByVal Participations As List(Of DelayedSignatureParticipation)) As List(Of FinalParticipationTransportObject)
        ' A Nothing Participations argument makes the For Each throw, and an empty list yields an
        ' empty result.
        Dim TransportObjects As New List(Of FinalParticipationTransportObject)

        For Each Participation In Participations
            Dim T As New FinalParticipationTransportObject()
            T.ParticipationID = Participation.ID
            T.FIParticipations = Participation.ParticipationToFoodInstruments
            TransportObjects.Add(T)
        Next

        Return TransportObjects
    End Function
End Class
