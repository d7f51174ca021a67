' Defines serializable data contracts for growth reference tables, individual header and
' duplicate-search details, a Length value that holds centimeters and renders metric or
' inch-and-eighths text, and a set of validation exception types. GrowthStatistics reads most
' tables from Cache on every property read, and loads weight-to-gestation once through the
' certification data service when constructed. Length converts every constructor input into one
' centimeter field. Its inch properties all derive from TotalLengthInInches, which snaps to the
' nearest eighth. InchFractions maps that eighth to a shared label table through
' FindClosestFraction, and reading it can change the stored length, so the order in which its
' members are read matters.
Imports Tormevo.Framework

''' <summary>
''' DataContractSerializer does not run constructors, so a deserialized instance gets
''' WeightToGestationStatistics only from the serialized data, while a newly created one calls the
''' certification data service.
''' </summary>
<System.Runtime.Serialization.DataContract()>
Public Class GrowthStatistics
    Public Sub New()

        Dim CertificationDataService As ICertificationDataService
        ' Resolves the service from the factory at construction and keeps the returned list in the
        ' backing field; later reads return that same list reference until the setter replaces it.
        CertificationDataService = DataServicesFactory.GetCertificationDataService
        m_WeightToGestationStatistics = CertificationDataService.GetWeightToGestationStatistics

    End Sub

    <System.Runtime.Serialization.DataMember()>
    Public ReadOnly Property WHOWeightToAgeStatistics As IList(Of WHOWeightToAge)
        Get
            ' Each read goes back to Cache.RetrieveList with argument 0 instead of storing the
            ' list on the instance, so the result reflects whatever Cache holds at that moment;
            ' every Cache-backed table property below works the same way.
            Return Cache.RetrieveList(Of WHOWeightToAge)(0)
        End Get
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public ReadOnly Property WHOLengthToAgeStatistics As IList(Of WHOLengthToAge)
        Get
            Return Cache.RetrieveList(Of WHOLengthToAge)(0)
        End Get
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public ReadOnly Property WHOWeightToLengthStatistics As IList(Of WHOWeightToLength)
        Get
            Return Cache.RetrieveList(Of WHOWeightToLength)(0)
        End Get
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public ReadOnly Property WHOHCToAgeStatistics As IList(Of WHOHCToAge)
        Get
            Return Cache.RetrieveList(Of WHOHCToAge)(0)
        End Get
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public ReadOnly Property WeightToAgeStatistics As IList(Of WeightToAge)
        Get
            Return Cache.RetrieveList(Of WeightToAge)(0)
        End Get
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public ReadOnly Property LengthToAgeStatistics As IList(Of LengthToAge)
        Get
            Return Cache.RetrieveList(Of LengthToAge)(0)
        End Get
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public ReadOnly Property StatureToAgeStatistics As IList(Of StatureToAge)
        Get
            Return Cache.RetrieveList(Of StatureToAge)(0)
        End Get
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public ReadOnly Property WeightToLengthStatistics As IList(Of WeightToLength)
        Get
            Return Cache.RetrieveList(Of WeightToLength)(0)
        End Get
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public ReadOnly Property WeightToStatureStatistics As IList(Of WeightToStature)
        Get
            Return Cache.RetrieveList(Of WeightToStature)(0)
        End Get
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public ReadOnly Property HCToAgeStatistics As IList(Of HCToAge)
        Get
            Return Cache.RetrieveList(Of HCToAge)(0)
        End Get
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public ReadOnly Property BMIToAgeStatistics As IList(Of BMIToAge)
        Get
            Return Cache.RetrieveList(Of BMIToAge)(0)
        End Get
    End Property

    ''' <summary>
    ''' This is the only table held per instance; the constructor fills it and the setter can
    ''' replace it, unlike the read-only Cache-backed tables.
    ''' </summary>
    Private m_WeightToGestationStatistics As IList(Of WeightToGestation)
    <System.Runtime.Serialization.DataMember()>
    Public Property WeightToGestationStatistics As IList(Of WeightToGestation)
        Get
            Return m_WeightToGestationStatistics
        End Get
        Set
            m_WeightToGestationStatistics = Value
        End Set
    End Property

End Class


#Region "Application Data Classes"

''' <summary>
''' Besides the empty constructor, the two-argument constructor fills an instance by copying from a
''' second instance returned by Individual.GetIndividualHeaderDetails.
''' </summary>
<System.Runtime.Serialization.DataContract()>
Public Class IndividualHeaderDetails

    'states
    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Property Status As WicStatus
    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Property IsHighRisk As Boolean
    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Property IsCertified As Boolean
    ''' <summary>
    ''' Starts as String.Empty, so readers get an empty string rather than Nothing until a period is
    ''' assigned.
    ''' </summary>
    Private m_CertificationPeriod As String = String.Empty
    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Property CertificationPeriod As String
        Get
            Return m_CertificationPeriod
        End Get
        Set
            m_CertificationPeriod = Value
        End Set
    End Property

    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Property CertificationStartDate As Nullable(Of Date)
    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Property CertificationEndDate As Nullable(Of Date)
    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Property FoodIssuanceStatus As List(Of IndividualFutureIssuanceStatus)
    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Property NextFoodIssuanceDate As Nullable(Of Date)


    ''' <summary>
    ''' Has no DataMember attribute, so the data contract serializer omits it and it is recomputed
    ''' from NextAppointment wherever it is read; returns String.Empty when no appointment is set.
    ''' </summary>
    Public ReadOnly Property NextScheduledAppointment As String
        Get
            If m_NextAppointment Is Nothing Then Return String.Empty
            ' Reads AppointmentType.Name and both scheduled times with no null checks, so any
            ' appointment assigned here needs all three populated.
            Dim Value As String = String.Concat(m_NextAppointment.AppointmentType.Name, " (", m_NextAppointment.ScheduledDate.ToShortDateString, " - ", m_NextAppointment.ScheduledStartTime.StringValue, " To ", m_NextAppointment.ScheduledEndTime.StringValue, ")")
            Return Value
        End Get
    End Property

    Private m_NextAppointment As Appointment
    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Property NextAppointment As Appointment
        Get
            Return m_NextAppointment
        End Get
        Set
            m_NextAppointment = Value
        End Set
    End Property

    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Property LinkedIndividuals As List(Of DuplicateIndividualLink)

    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Property LastModifiedDate As DateTime

    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Property IndividualID As Integer


    ''' <summary>
    ''' Leaves every property at its default, with CertificationPeriod as an empty string.
    ''' </summary>
    Public Sub New()
    End Sub
    Public Sub New(ByVal IndividualID As Integer, ByVal FamilyID As Integer)

        ' Loads a populated instance and copies selected properties from it; the list properties
        ' are reference assignments, so this object shares the same List instances with the loaded
        ' one.
        Dim IndividualPropertyData As IndividualHeaderDetails = Individual.GetIndividualHeaderDetails(IndividualID, FamilyID)
        Status = IndividualPropertyData.Status
        IsHighRisk = IndividualPropertyData.IsHighRisk
        IsCertified = IndividualPropertyData.IsCertified
        CertificationPeriod = IndividualPropertyData.CertificationPeriod
        CertificationStartDate = IndividualPropertyData.CertificationStartDate
        CertificationEndDate = IndividualPropertyData.CertificationEndDate
        NextFoodIssuanceDate = IndividualPropertyData.NextFoodIssuanceDate
        NextAppointment = IndividualPropertyData.m_NextAppointment
        FoodIssuanceStatus = IndividualPropertyData.FoodIssuanceStatus
        LinkedIndividuals = IndividualPropertyData.LinkedIndividuals

    End Sub

End Class

#Region "New Particiant Response"

''' <summary>
''' Carries the identifiers of a newly created applicant: the numeric ID, the ApplicationID, and
''' ParticipantID as a string.
''' </summary>
<System.Runtime.Serialization.DataContractAttribute()>
Public Class NewApplicantResponse

    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Property ID As Integer

    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Property ApplicationID As Integer

    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Property ParticipantID As String

End Class

#End Region

#End Region

#Region "Duplicate Seach Classes"

''' <summary>
''' Small status snapshot of an individual, limited to status, high-risk flag and a nullable
''' certification end date.
''' </summary>
<System.Runtime.Serialization.DataContractAttribute()>
Public Class IndividualDetail

    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Property WICStatus As WicStatus

    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Property IsHighRisk As Boolean

    ''' <summary>
    ''' Nothing here means no end date value is present.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Property CurrentOrRecentCertificationEndDate As Nullable(Of Date)

End Class

#End Region

#Region "Measurement Classes"

''' <summary>
''' Under DataContract serialization only Value is written; under the Serializable formatter both
''' private fields are written, including the adjustment flag.
''' </summary>
<System.Serializable()>
<System.Runtime.Serialization.DataContractAttribute()>
Public Class Length

    ''' <summary>
    ''' Length in centimeters; every constructor converts into this unit, and every display property
    ''' derives from it.
    ''' </summary>
    Private m_Length As Decimal
    ''' <summary>
    ''' Set to True only by the InchFractions getter when it rounds the length up; no shown code
    ''' clears it.
    ''' </summary>
    Private m_IsSmallValueAdjusted As Boolean

#Region "Constructors"

    ''' <summary>
    ''' smallValue is centimeters for Metric or inches for Standard, converted at 2.54 cm per inch,
    ''' so 10 in gives 25.4. A negative value throws InvalidDimensionException. A measureType that
    ''' is neither Metric nor Standard leaves the length at 0, which IsValid rejects.
    ''' </summary>
    Public Sub New(ByVal measureType As Tormevo.Framework.MeasurementType, ByVal smallValue As Decimal)
        If smallValue < 0 Then Throw New Tormevo.Framework.Exceptions.InvalidDimensionException
        If measureType = MeasurementType.Metric Then
            SmallValueMetricInputValidation(smallValue)
            'Set Length
            m_Length = smallValue
        ElseIf measureType = MeasurementType.Standard Then
            SmallValueStandardInputValidation(smallValue)
            'Set Length
            m_Length = smallValue * 2.54D
        End If
        FormatFinalInputValue(smallValue)
    End Sub

    ''' <summary>
    ''' Metric reads largeValue as meters and smallValue as centimeters, so 1 m 70 cm gives 170.
    ''' Standard reads them as feet and inches at 30.48 and 2.54, so 5 ft 6 in gives 152.4 + 15.24 =
    ''' 167.64. smallValue has no upper cap here, so 0 ft 18 in becomes 45.72.
    ''' </summary>
    Public Sub New(ByVal measureType As Tormevo.Framework.MeasurementType, ByVal largeValue As Integer, ByVal smallValue As Decimal)
        If smallValue < 0 OrElse largeValue < 0 Then Throw New Tormevo.Framework.Exceptions.InvalidDimensionException
        If measureType = MeasurementType.Metric Then
            SmallValueMetricInputValidation(smallValue)
            'Set Length
            m_Length = largeValue * 100D
            m_Length += smallValue
        ElseIf measureType = MeasurementType.Standard Then
            SmallValueStandardInputValidation(smallValue)
            'Set Length
            m_Length = largeValue * 30.48D
            m_Length += (smallValue * 2.54D)
        End If
        FormatFinalInputValue(smallValue)
    End Sub

    ''' <summary>
    ''' FractionValue is added only on the Standard branch, so 5 ft 6 in plus 0.5 gives 167.64 +
    ''' 1.27 = 168.91; the Metric branch ignores it.
    ''' </summary>
    Public Sub New(ByVal measureType As Tormevo.Framework.MeasurementType, ByVal largeValue As Integer, ByVal smallValue As Decimal, ByVal FractionValue As Decimal)
        If smallValue < 0 OrElse largeValue < 0 Then Throw New Tormevo.Framework.Exceptions.InvalidDimensionException
        If measureType = MeasurementType.Metric Then
            SmallValueMetricInputValidation(smallValue)
            'Set Length
            m_Length = largeValue * 100D
            m_Length += smallValue
        ElseIf measureType = MeasurementType.Standard Then
            SmallValueStandardInputValidation(smallValue)
            'Set Length
            m_Length = largeValue * 30.48D
            m_Length += (smallValue * 2.54D + FractionValue * 2.54D)
        End If
    End Sub

#End Region

#Region "Properties"

    ''' <summary>
    ''' Raw centimeters; setting it does not pass through the constructors' negative check.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Property Value As Decimal
        Get
            Return m_Length
        End Get
        Set(ByVal newValue As Decimal)
            m_Length = newValue
        End Set
    End Property

    ''' <summary>
    ''' Whole feet from the eighth-rounded inch total, so 39.375 in gives Int(3.28125) = 3.
    ''' </summary>
    Public ReadOnly Property Feet As Integer
        Get

            Return Int(TotalLengthInInches / 12)
        End Get
    End Property

    ''' <summary>
    ''' Truncates after removing feet, so the eighths are dropped here and shown by InchFractions
    ''' instead: 39.375 Mod 12 = 3.375, returned as 3.
    ''' </summary>
    Public ReadOnly Property Inches As Decimal
        Get
            Dim Values As Decimal
            Values = TotalLengthInInches Mod 12
            Return Int(Values)
        End Get
    End Property

    ''' <summary>
    ''' Whole meters truncated from centimeters, so 167.64 gives 1.
    ''' </summary>
    Public ReadOnly Property Meters As Integer
        Get
            Return Int(m_Length / 100)
        End Get
    End Property

    ''' <summary>
    ''' Centimeters left after whole meters, rounded to one decimal: 167.64 Mod 100 = 67.64,
    ''' returned as 67.6.
    ''' </summary>
    Public ReadOnly Property Centimeters As Decimal
        Get
            Dim Remainder As Decimal = m_Length Mod 100
            Return Math.Round(Remainder, 1)
        End Get
    End Property

    ''' <summary>
    ''' Full length rounded to three decimals; both DisplayString and IsValid use it.
    ''' </summary>
    Public ReadOnly Property TotalCentimeters As Decimal
        Get
            Return Math.Round(m_Length, 3)
        End Get
    End Property

    ''' <summary>
    ''' Whole inches as Feet*12 + Inches, with the eighth part excluded: 39.375 in gives 3*12 + 3 =
    ''' 39.
    ''' </summary>
    Public ReadOnly Property TotalInches As Integer
        Get
            Dim IntInches As Integer = Feet * 12 + Inches
            Return IntInches
        End Get
    End Property

    ''' <summary>
    ''' The range is open at both ends, so exactly 0 cm, or 310 cm and above, is invalid, and
    ''' DisplayString then returns an empty string.
    ''' </summary>
    Public ReadOnly Property IsValid As Boolean
        Get
            Return (TotalCentimeters > 0 AndAlso TotalCentimeters < 310)
        End Get
    End Property

    ''' <summary>
    ''' Standard output joins whole inches with the eighth label, so 100 cm gives 39 3/8 in. A zero
    ''' fraction makes InchFractions return an empty entry whose Value is Nothing, leaving a
    ''' trailing space that Trim removes, which gives 39 in. Metric output is TotalCentimeters
    ''' followed by cm.
    ''' </summary>
    Public Function DisplayString(ByVal IsMeasurementStandard As Boolean) As String
        If Me.IsValid Then
            If IsMeasurementStandard Then
                ' TotalInches is evaluated before InchFractions, so any change InchFractions makes
                ' to m_Length is not reflected in this string's whole-inch number.
                Dim fraction As String = Trim(TotalInches & " " & InchFractions.Value)
                Return String.Format("{0} in.", fraction)
            Else
                Return String.Format("{0} cm.", TotalCentimeters)
            End If
        Else
            Return String.Empty
        End If
    End Function

#End Region

#Region "Methods"

    Private Sub SmallValueStandardInputValidation(ByVal smallValue As Decimal)
        'Validation performed on UI Layer
    End Sub

    Private Sub SmallValueMetricInputValidation(ByVal smallValue As Decimal)
        'Validation performed on UI Layer
    End Sub

    Private Sub FormatFinalInputValue(ByVal smallValue As Decimal)
    End Sub


#End Region

#Region "Calculator Values"

    'Get total length in inches
    Public ReadOnly Property TotalLengthInInches As Decimal
        Get
            Dim lengthInInches As New Decimal()
            ' Converts to inches and rounds to the nearest eighth. Multiplying by 1000/125 is the
            ' same as multiplying by 8, CInt rounds with ties to even, and *125/1000 divides by 8
            ' again. For 100 cm: 39.370 in, times 8 is 314.96, CInt gives 315, and the result is
            ' 39.375.
            lengthInInches = CInt((m_Length / 2.54D) * 1000 / 125) * 125 / 1000
            Return lengthInInches
        End Get
    End Property

#End Region

#Region "Fraction Calculator"

    ''' <summary>
    ''' True once an InchFractions read has moved the stored length up to the next whole inch.
    ''' </summary>
    Public ReadOnly Property IsSmallValueAdjusted As Boolean
        Get
            Return m_IsSmallValueAdjusted
        End Get
    End Property

    ''' <summary>
    ''' Reading this can raise m_Length. When FindClosestFraction reports 1/1, the fractional inches
    ''' are removed and a full 2.54 cm is added, and the flag is set. Every later read of Value and
    ''' the inch properties then sees the changed length.
    ''' </summary>
    Public ReadOnly Property InchFractions() As DictionaryEntry
        Get
            'Calculate and return fraction value:
            Dim fraction As DictionaryEntry
            Dim AdjustSmallValue As Boolean
            ' Because TotalLengthInInches is a multiple of 0.125, this is always an eighth between
            ' 0 and 0.875; for example, 39.375 gives 0.375.
            Dim FractionValue = Math.Round((TotalLengthInInches - Int(TotalLengthInInches)), 3)
            fraction = FindClosestFraction(FractionValue, 8, AdjustSmallValue)
            If AdjustSmallValue Then 'Adjust Small Value
                ' m_Length is in centimeters and FractionValue in inches, so the fraction is
                ' converted with 2.54 before it is subtracted.
                m_Length -= (FractionValue * 2.54D)
                m_Length += 2.54D
                m_IsSmallValueAdjusted = True
            End If
            ' A zero fraction matches no table key and comes back as a default entry with Key
            ' Nothing; Nothing for this structure is again an empty entry, so callers see a
            ' Nothing Value.
            If fraction.Key IsNot Nothing Then
                Return fraction
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Builds the shared eighths table on first access inside the lock, so concurrent first reads
    ''' create it once; after that every caller receives the same list instance.
    ''' </summary>
    Public Shared ReadOnly Property AvailableFractionLengthStdValues() As List(Of DictionaryEntry)
        Get
            SyncLock m_FractionLengthStdValuesLock
                If m_FractionLengthStdValues Is Nothing Then
                    InitializeStandardValues()
                End If
                Return m_FractionLengthStdValues
            End SyncLock
        End Get
    End Property

    Private Shared Sub InitializeStandardValues()
        ' Keys are Decimal eighths from 0.125 to 0.875. Labels are kept over 8 without reducing,
        ' so 0.5 is labelled 4/8. There is no entry for 0 or 1.
        m_FractionLengthStdValues = New List(Of DictionaryEntry)
        m_FractionLengthStdValues.Add(New DictionaryEntry(0.125D, "1/8"))
        m_FractionLengthStdValues.Add(New DictionaryEntry(0.25D, "2/8"))
        m_FractionLengthStdValues.Add(New DictionaryEntry(0.375D, "3/8"))
        m_FractionLengthStdValues.Add(New DictionaryEntry(0.5D, "4/8"))
        m_FractionLengthStdValues.Add(New DictionaryEntry(0.625D, "5/8"))
        m_FractionLengthStdValues.Add(New DictionaryEntry(0.75D, "6/8"))
        m_FractionLengthStdValues.Add(New DictionaryEntry(0.875D, "7/8"))
    End Sub

    ''' <summary>
    ''' Runs a Stern-Brocot mediant search. num/den is the lower bound starting at 0/1, and the
    ''' NextLargerFraction pair is the upper bound starting at 1/1. Each step compares their mediant
    ''' with DecimalExtract, and numer/denom records the fraction chosen on that step.
    ''' </summary>
    Private Function FindClosestFraction(ByVal DecimalExtract As Decimal, ByVal MaxDenominator As Integer, ByRef AdjustSmallValue As Boolean) As DictionaryEntry

        Dim num As Integer = 0
        Dim den As Integer = 1
        Dim numOfNextLargerFraction As Integer = 1

        Dim denOfNextLargerFraction As Integer = 1
        Dim newNum As Integer
        Dim newDen As Integer

        Dim numer As Integer
        Dim denom As Integer

        ' Trace for 0.375 with MaxDenominator 8: 1/2 is not below, so the upper bound becomes 1/2;
        ' 1/3 is below, so the lower bound becomes 1/3; 2/5 and then 3/8 are not below, so the
        ' upper bound becomes 3/8. Next, 4/11 is below, which sets numer/denom to 3/8. Denominator
        ' 11 then ends the loop, yet that last step still updated numer/denom.
        Do Until newDen > MaxDenominator
            newNum = num + numOfNextLargerFraction

            newDen = den + denOfNextLargerFraction

            ' The comparison is strict, so a mediant exactly equal to DecimalExtract moves the
            ' upper bound, as 3/8 does for 0.375.
            If newNum < DecimalExtract * newDen Then
                num = newNum
                den = newDen

                numer = numOfNextLargerFraction
                denom = denOfNextLargerFraction
            Else
                numOfNextLargerFraction = newNum
                denOfNextLargerFraction = newDen

                numer = num
                denom = den
            End If
        Loop

        ' 1/1 can only be recorded while the upper bound is still its starting 1/1, since the
        ' lower bound stays below 1; the caller treats it as a signal to round up a whole inch.
        If numer = 1 And denom = 1 Then AdjustSmallValue = True
        ' Rounded to three decimals so it can equal the table's Decimal keys, as 3/8 gives 0.375.
        ' A DecimalExtract of 0 ends at 0/1, which gives 0 and matches no key.
        Dim SimpleFraction As Decimal = Math.Round(numer / denom, 3)

        ' Scans the seven entries in order; when nothing matches, FirstOrDefault returns an empty
        ' DictionaryEntry.
        Return AvailableFractionLengthStdValues.Where(Function(_Item) CDec(_Item.Key) = SimpleFraction).FirstOrDefault
    End Function

#End Region

#Region "Declarations"
    ''' <summary>
    ''' Shared by all Length instances, and created only through AvailableFractionLengthStdValues
    ''' while m_FractionLengthStdValuesLock is held.
    ''' </summary>
    Private Shared m_FractionLengthStdValues As List(Of DictionaryEntry)
    Private Shared ReadOnly m_FractionLengthStdValuesLock As New Object()
#End Region

End Class

#End Region

Namespace ValidationExceptions

    ''' <summary>
    ''' Every class in this namespace is a plain Exception subclass offering the empty, message and
    ''' message-plus-inner constructors, with no extra data except PriceSurveyValidationException.
    ''' </summary>
    Public Class DateGreaterThanCurrentDateException
        Inherits System.Exception
        Public Sub New()
        End Sub
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub
    End Class

    Public Class DataElementRequired
        Inherits System.Exception
        Public Sub New()
        End Sub
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub
    End Class

    Public Class EDDDateLessThanCurrentDateException
        Inherits System.Exception
        Public Sub New()
        End Sub
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub
    End Class

    Public Class DateLessThanChildDateOfBirthException
        Inherits System.Exception
        Public Sub New()
        End Sub
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub
    End Class

    Public Class WeeksGestationOutOfRangeException
        Inherits System.Exception
        Public Sub New()
        End Sub
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub
    End Class

    Public Class WeeksSupplementOutOfRangeException
        Inherits System.Exception
        Public Sub New()
        End Sub
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub
    End Class

    Public Class FirstPrenatalHealthcareVisitOutOfRangeException
        Inherits System.Exception
        Public Sub New()
        End Sub
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub
    End Class

    Public Class FirstPrenatalHealthcareVisitFutureDate
        Inherits System.Exception
        Public Sub New()
        End Sub
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub
    End Class

    Public Class LastMenstrualPeriodOutOfRangeException
        Inherits System.Exception
        Public Sub New()
        End Sub
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub
    End Class

    Public Class InfantFetusCountOutOfRangeException
        Inherits System.Exception
        Public Sub New()
        End Sub
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub
    End Class

    Public Class ParaOutOfRangeException
        Inherits System.Exception
        Public Sub New()
        End Sub
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub
    End Class

    Public Class GravidaOutOfRangeException
        Inherits System.Exception
        Public Sub New()
        End Sub
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub
    End Class


    ''' <summary>
    ''' Adds a PriceSurvey.PriceSurveySubmissionRule property so handlers can branch on the rule
    ''' object rather than on message text.
    ''' </summary>
    Public Class PriceSurveyValidationException
        Inherits System.Exception

        Public Property PriceSurveySubmissionRule As PriceSurvey.PriceSurveySubmissionRule
        Public Sub New()
        End Sub
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub
        ''' <summary>
        ''' Sets only the rule, so Message stays the base Exception default text.
        ''' </summary>
        Public Sub New(ByVal priceSurveySubmissionRule As PriceSurvey.PriceSurveySubmissionRule)
            Me.PriceSurveySubmissionRule = priceSurveySubmissionRule
        End Sub
        Public Sub New(ByVal priceSurveySubmissionRule As PriceSurvey.PriceSurveySubmissionRule, ByVal Message As String)
            MyBase.New(Message)
            Me.PriceSurveySubmissionRule = priceSurveySubmissionRule
        End Sub
    End Class

    Public Class UsernameAlreadyExistsException
        Inherits System.Exception
        Public Sub New()
        End Sub
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub
    End Class

End Namespace
