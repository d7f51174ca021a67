''' <summary>
''' Records eco-social screening answers for one individual at one appointment. Nullable Booleans
''' and lookup IDs hold Nothing for an unanswered question rather than False or zero.
''' </summary>
Public Class TelehealthEcoSocial
    Inherits ModelBase
    Public Property IndividualID As Integer
    Public Property AppointmentID As Integer

    Public Property DietarySupplementDuringPregnancy As Boolean?
    Public Property DayCareStatus As String
    Public Property lkPhysicalActivity As Integer?
    Public Property lkTVVideoViewing As Integer?

    Public Property MomParticipateInWICDuringPregnancy As Boolean?
    Public Property MomEligibleForWICButNotParticipate As Boolean?
    Public Property MomAbuseAlcoholDrugsDuringPregnancy As Boolean?
End Class
