''' <summary>
''' Carries a food instrument together with the family and the person whose benefit balance is
''' reduced. A foster child is identified by its own participant ID and FosterIndividualID. Anyone
''' else is identified by the family's WIC ID, with IndividualID filled in only when an individual
''' is supplied.
''' </summary>
<Serializable> _
<Runtime.Serialization.DataContract()> _
Public Class EBTReduceBenefitBalanceRequest

    Public Sub New()
    End Sub

    Public Sub New(ByVal family As Family,
                   ByVal individual As Individual,
                   ByVal FoodInstrument As FoodInstrument)
        Me.New()

        ' family must not be Nothing, because both its ID and its WicId are read unconditionally.
        Me.FamilyID = family.ID
        Me.FoodInstrument = FoodInstrument

        ' For example, a foster child with ID 42 gives FosterIndividualID = 42 and
        ' FamilyIdentifier = its ParticipantID, and IndividualID stays Nothing.
        If (individual IsNot Nothing) AndAlso (individual.IsFosterChild) Then
            Me.FosterIndividualID = individual.ID
            Me.FamilyIdentifier = individual.ParticipantID
        Else
            If individual IsNot Nothing Then Me.IndividualID = individual.ID
            Me.FamilyIdentifier = family.WicId
        End If
    End Sub

    <Runtime.Serialization.DataMember()> _
    Public Property FamilyID As Integer

    <Runtime.Serialization.DataMember()> _
    Public Property IndividualID As Int32?

    <Runtime.Serialization.DataMember()> _
    Public Property FosterIndividualID As Int32?

    <Runtime.Serialization.DataMember()> _
    Public Property FamilyIdentifier As String

    <Runtime.Serialization.DataMember()> _
    Property FoodInstrument As FoodInstrument

End Class
