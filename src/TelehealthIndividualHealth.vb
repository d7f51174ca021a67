''' <summary>
''' Holds one individual's health answers for an appointment. Almost every field is nullable, so an
''' unanswered question stays Nothing rather than becoming zero or False. Measurements are split
''' into separate whole-number parts, such as pounds plus ounces, and the class neither combines nor
''' range-checks them.
''' </summary>
Public Class TelehealthIndividualHealth
    Inherits ModelBase

    ''' <summary>
    ''' Unlike the rest, these two IDs are plain Integer, so they read 0 until set.
    ''' </summary>
    Public Property IndividualID As Integer
    Public Property AppointmentID As Integer

    ''' <summary>
    ''' A weight spans two fields. For example, 7 lb 8 oz is stored as BirthWeightLB 7 and
    ''' BirthWeightOZ 8.
    ''' </summary>
    Public Property BirthWeightLB As Integer?
    Public Property BirthWeightOZ As Integer?
    Public Property BirthLengthInches As Integer?
    ''' <summary>
    ''' Length is counted in eighths of an inch, so 19 3/8 inches is BirthLengthInches 19 with
    ''' BirthLengthEighthInches 3.
    ''' </summary>
    Public Property BirthLengthEighthInches As Integer?
    Public Property HospitalDischargeDate As Date?
    Public Property HospitalDischargeWeightLB As Integer?
    Public Property HospitalDischargeWeightOZ As Integer?
    Public Property WeeksGestation As Integer?
    Public Property DateLastSeenByPhysician As Date?
    Public Property PrePregnancyWeightLB As Integer?
    Public Property PrePregnancyWeightOZ As Integer?
    Public Property NicotineTobaccoUseDuringPregnancy As Boolean?
    Public Property NicotineTobaccoUsePostPartum As Boolean?
    Public Property NicotineTobaccoUseDaysPrePreg As Integer?
    Public Property NicotineTobaccoUseDaysCurrently As Integer?
    Public Property NicotineTobaccoUseDaysLastTrimester As Integer?
    Public Property DrinksWeekPrePreg As Integer?
    Public Property DrinksWeekLastTrimester As Integer?
    Public Property FirstDayLastMentrualCycle As Date?
    Public Property ExpectedDeliveryDate As Date?
    Public Property SeenDoctorSincePregnant As Boolean?
    Public Property DateFirstPrenatalAppt As Date?
    Public Property DateMostRecentPrenatalAppt As Date?
    Public Property DietarySupplementPrePregnancy As Boolean?
    Public Property NumberFetuses As Integer?
    Public Property CurrentlyBreastfeeding As Boolean?

    ''' <summary>
    ''' This is a separate answer from CurrentlyBreastfeeding, and the class does not keep the two
    ''' consistent.
    ''' </summary>
    Public Property CurrentlyBreastfeedingOrPump As Boolean?


    Public Property DeliveryDate As Date?
    Public Property WeightAtDeliveryLB As Integer?
    Public Property WeightAtDeliveryOZ As Integer?
    Public Property NumberOfPregnancies As Integer?
    Public Property NumberOfDeliveries As Integer?
    Public Property lkMedicalHome As Integer?
    ''' <summary>
    ''' Three fixed groups of Infant1, Infant2 and Infant3 fields hold per-infant results. Any group
    ''' that is not filled in stays Nothing.
    ''' </summary>
    Public Property Infant1ctPregnancyBirthResult As Integer?
    Public Property Infant1lkDeliveryType As Integer?
    Public Property Infant1WeeksGestation As Integer?
    Public Property Infant1BirthLengthInches As Integer?
    Public Property Infant1BirthLengthEighthInches As Integer?
    Public Property Infant1BirthWeightLB As Integer?
    Public Property Infant1BirthWeightOZ As Integer?
    Public Property Infant2ctPregnancyBirthResult As Integer?
    Public Property Infant2lkDeliveryType As Integer?
    Public Property Infant2WeeksGestation As Integer?
    Public Property Infant2BirthLengthInches As Integer?
    Public Property Infant2BirthLengthEighthInches As Integer?
    Public Property Infant2BirthWeightLB As Integer?
    Public Property Infant2BirthWeightOZ As Integer?
    Public Property Infant3ctPregnancyBirthResult As Integer?
    Public Property Infant3lkDeliveryType As Integer?
    Public Property Infant3WeeksGestation As Integer?
    Public Property Infant3BirthLengthInches As Integer?
    Public Property Infant3BirthLengthEighthInches As Integer?
    Public Property Infant3BirthWeightLB As Integer?
    Public Property Infant3BirthWeightOZ As Integer?
    Public Property SeenDoctorSinceDelivery As Boolean?
    Public Property BreastFeedingPumpingFrequency As Integer?
    Public Property EverBreastFedorPump As Boolean?
    ''' <summary>
    ''' Two duration fields sit side by side here, and neither is derived from the other.
    ''' </summary>
    Public Property HowLongBreastFedPmp As Integer?
    Public Property lkBreastFeedingStoppedReason As Integer?
    Public Property HowLongBreastFedPumpMonths As Integer?
    Public Property Ethnicity As Integer?
    ''' <summary>
    ''' Each race flag is an independent nullable Boolean, so several can be True at once, apart
    ''' from the Ethnicity code.
    ''' </summary>
    Public Property AmericanIndianOrAlaskanNative As Boolean?
    Public Property Asian As Boolean?
    Public Property BlackOrAfricanAmerican As Boolean?
    Public Property White As Boolean?
    Public Property NativeHawaiianOrPacificIslander As Boolean?

End Class
