''' <summary>
''' Household health screening answers for one individual at one appointment; nullable fields keep
''' an unanswered question distinct from No or zero.
''' </summary>
Public Class TelehealthFamilyHealth
    Inherits ModelBase
    Public Property IndividualID As Integer
    Public Property AppointmentID As Integer
    Public Property SmokeOrVape As Boolean?
    Public Property RefrigeratorWork As Boolean?
    Public Property StoveWork As Boolean?
    Public Property HouseholdFoodInsecurity As Integer?
    Public Property HowHeardAboutWic As Integer?
End Class
