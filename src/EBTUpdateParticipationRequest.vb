''' <summary>
''' Lists the food instruments and individuals whose participation is to be updated, with a
''' delayed-participation flag. The constructor normalizes its input: Nothing sequences become empty
''' lists and a Nothing flag becomes False. IsEmpty reports whether the request has anything on both
''' lists to act on.
''' </summary>
<Serializable> _
<Runtime.Serialization.DataContract()> _
Public Class EBTUpdateParticipationRequest

    <Runtime.Serialization.DataMember()> _
    Public Property FoodInstrumentIDs As List(Of Integer)

    <Runtime.Serialization.DataMember()> _
    Public Property IndividualIDs As List(Of Integer)

    <Runtime.Serialization.DataMember()> _
    Public Property IsDelayedParticipation As Boolean

    Public Sub New()
        ' The parameterless path produces two empty lists and IsDelayedParticipation = False.
        Me.New(Nothing, Nothing, Nothing)
    End Sub

    Public Sub New(ByVal FoodInstrumentIDs As IEnumerable(Of Integer),
                   ByVal IndividualIDs As IEnumerable(Of Integer),
                   ByVal IsDelayedParticipation As Boolean?)
        SetFoodInstrumentIDs(FoodInstrumentIDs)
        SetIndividualIDs(IndividualIDs)
        SetIsDelayedParticipation(IsDelayedParticipation)
    End Sub

    Private Sub SetFoodInstrumentIDs(ByVal IDs As IEnumerable(Of Integer))
        ' ToList copies the sequence into a new list, so a lazy query is evaluated once, at
        ' construction.
        Me.FoodInstrumentIDs = If(IDs Is Nothing, New List(Of Integer), IDs.ToList())
    End Sub

    Private Sub SetIndividualIDs(ByVal IDs As IEnumerable(Of Integer))
        Me.IndividualIDs = If(IDs Is Nothing, New List(Of Integer), IDs.ToList())
    End Sub

    Private Sub SetIsDelayedParticipation(ByVal Value As Boolean?)
        ' GetValueOrDefault turns Nothing into False, so the flag equals the supplied value or
        ' False.
        Me.IsDelayedParticipation = If(Value.GetValueOrDefault(), True, False)
    End Sub

    Public Shared Function IsEmpty(ByVal request As EBTUpdateParticipationRequest) As Boolean
        ' The lists are publicly settable, so each one may be Nothing and is checked. A request
        ' with three food instruments but no individuals still counts as empty.
        Return (request Is Nothing) OrElse _
               (request.FoodInstrumentIDs Is Nothing) OrElse (request.FoodInstrumentIDs.Count = 0) OrElse _
               (request.IndividualIDs Is Nothing) OrElse (request.IndividualIDs.Count = 0)
    End Function
End Class
