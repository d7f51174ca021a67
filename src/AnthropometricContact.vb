Imports System.Runtime.Serialization
Imports Tormevo.Framework

<DataContract()>
Partial Public MustInherit Class AnthropometricContact
    Inherits Contact

#Region " Fields "
    ''' <summary>
    ''' Height and weight start as zero metric values, never Nothing, so BMI can be called before
    ''' either is set.
    ''' </summary>
    Private m_Height As New Length(MeasurementType.Metric, 0)
    Private m_Weight As New Weight(MeasurementType.Metric, 0)
    Private m_MeasurementDate As DateTime = TormevoDate.Today

    Private m_ReferralSource As Model.Lookup.LengthWeightReferralSource
    Private m_DeferredHeightWeightReason As Model.Lookup.HeightWeightDeferredReason
    Private m_MeasurementCollectedByAppUser As AppUser

    Private m_CommentThreadID As Integer?
    Private m_HeightInCentimeters As Decimal
    Private m_WeightInGrams As Decimal
    Private m_Age As Age

#End Region

#Region "Abstract properties"
    <DataMember()>
    Public Property LengthWeightReferralSourceID As Integer? = Nothing
    <DataMember()>
    Public Property IsMeasurementStandard As Boolean = False
    <DataMember()>
    Public Property MeasurementDate As DateTime
        Get
            Return m_MeasurementDate
        End Get
        Set(value As DateTime)
            m_MeasurementDate = value
        End Set
    End Property
    <DataMember()>
    Public Property HeightInCentimeters As Decimal
        Get
            Return m_HeightInCentimeters
        End Get
        Set(value As Decimal)
            If value < 0 Then
                Throw New Exceptions.InvalidDimensionException
            Else
                m_HeightInCentimeters = value
                ' Both height setters update both fields, so Height and HeightInCentimeters never
                ' disagree.
                m_Height = New Length(MeasurementType.Metric, value)
            End If
        End Set
    End Property
    <DataMember()>
    Public Property Height As Length
        Get
            Return m_Height
        End Get
        Set(value As Length)
            If value Is Nothing Then
                ' Nothing is not stored. Height becomes a zero metric Length, which GetBMI treats
                ' as unset.
                Me.HeightInCentimeters = 0
            ElseIf value.TotalCentimeters < 0 Then
                Throw New Exceptions.InvalidDimensionException
            Else
                m_Height = value
                m_HeightInCentimeters = value.TotalCentimeters
            End If
        End Set
    End Property
    <DataMember()>
    Public Property WeightInGrams As Decimal
        Get
            Return m_WeightInGrams
        End Get
        Set(value As Decimal)
            If value < 0 Then
                Throw New Exceptions.InvalidDimensionException
            Else
                m_WeightInGrams = value
                m_Weight = New Weight(MeasurementType.Metric, value)
            End If
        End Set
    End Property
    <DataMember()>
    Public Property Weight As Weight
        Get
            Return m_Weight
        End Get
        Set(value As Weight)
            If value Is Nothing Then
                ' Nothing becomes a zero metric Weight, so GetBMI returns 0 rather than failing on
                ' a null.
                Me.WeightInGrams = 0
            ElseIf value.TotalWeightInGrams < 0 Then
                Throw New Exceptions.InvalidDimensionException
            Else
                m_Weight = value
                m_WeightInGrams = m_Weight.TotalWeightInGrams
            End If
        End Set
    End Property

    Public Property ReferralSource As Model.Lookup.LengthWeightReferralSource
        Get
            'Lazy loading
            If m_ReferralSource Is Nothing AndAlso LengthWeightReferralSourceID Then
                ' Single throws when the configured referral sources hold no entry, or several
                ' entries, with this ID.
                m_ReferralSource = (From _Item In Configuration.Current.LengthWeightReferralSources Where _Item.ID = LengthWeightReferralSourceID).Single
            End If
            Return m_ReferralSource
        End Get
        Set(value As Model.Lookup.LengthWeightReferralSource)
            m_ReferralSource = value
            If value Is Nothing Then
                Me.LengthWeightReferralSourceID = Nothing
            Else
                Me.LengthWeightReferralSourceID = value.ID
            End If
        End Set
    End Property

    ''' <summary>
    ''' When patient height and weight are not captured by the patient's primary care provider,
    ''' the patient may be screened for IDD at a Tormevo Clinic. If that is not possible,
    ''' therefore, the anthropometric data will be captured with a deferred status. If the 
    ''' data was thus deferred, this lookup provides the human-readable reason. Examples 
    ''' might be patient refusal, care provider refusal, inclusion in Tormevo for 
    ''' potential patients, etc.
    ''' </summary>
    ''' <value>ID of deferred reason</value>
    ''' <returns>Integer</returns>
    <DataMember()>
    Public Property lkHeightWeightDeferredReasonID As Integer? = Nothing

    ''' <summary>
    ''' When patient height and weight are not captured by the patient's primary care provider,
    ''' the patient may be screened for IDD at a Tormevo Clinic. If that is not possible,
    ''' therefore, the anthropometric data will be captured with a deferred status. If the 
    ''' data was thus deferred, this lookup provides the human-readable reason. Examples 
    ''' might be patient refusal, care provider refusal, inclusion in Tormevo for 
    ''' potential patients, etc.
    ''' </summary>
    Public Property HeightWeightDeferredReason As Model.Lookup.HeightWeightDeferredReason
        Get
            If lkHeightWeightDeferredReasonID.HasValue Then
                ' This reloads from configuration on every read while an ID is set. Single throws
                ' if no reason, or more than one, has that ID.
                m_DeferredHeightWeightReason = (From _Item In Configuration.Current.HeightWeightDeferredReasons Where _Item.ID = lkHeightWeightDeferredReasonID).Single
            End If
            Return m_DeferredHeightWeightReason
        End Get
        Set(value As Model.Lookup.HeightWeightDeferredReason)
            m_DeferredHeightWeightReason = value
            ' The CType is required: without it If() infers Integer from ID, and the Nothing
            ' branch would store 0 instead of leaving the ID empty.
            Me.lkHeightWeightDeferredReasonID = If(m_DeferredHeightWeightReason Is Nothing, Nothing, CType(m_DeferredHeightWeightReason.ID, Integer?))
        End Set
    End Property

    <DataMember()>
    Public Property MeasurementCollectedByAppUserID As Integer? = Nothing

    Public Property MeasurementCollectedByAppUser As AppUser
        Get
            ' The user is resolved again on every read while an ID is set. Without an ID, the last
            ' assigned object is returned unchanged.
            If MeasurementCollectedByAppUserID.HasValue Then
                'We may already have the user loaded in cache. Attempt to retrieve it 
                'before asking the service layer for it.
                Dim _User As AppUser = (From _Item In Clinic.ActiveUsersInCurrentClinic Where _Item.ID = MeasurementCollectedByAppUserID).SingleOrDefault
                ' SingleOrDefault gives Nothing when the user is not active in the current clinic,
                ' and only then is the user fetched by ID.
                If _User Is Nothing Then
                    'We didn't find it in the cache, so let's get it from the database
                    m_MeasurementCollectedByAppUser = AppUser.GetUser(MeasurementCollectedByAppUserID.Value)
                Else
                    m_MeasurementCollectedByAppUser = _User
                End If
            Else
                'There is no associated appuser for this anthro contact object
                'Don't attempt to load it from the database
            End If
            Return m_MeasurementCollectedByAppUser
        End Get
        Set(value As AppUser)
            m_MeasurementCollectedByAppUser = value
            If value Is Nothing Then
                MeasurementCollectedByAppUserID = Nothing
            Else
                MeasurementCollectedByAppUserID = value.ID
            End If
        End Set
    End Property
    <DataMember()>
    Public Property CommentThreadID As Integer?
        Get
            Return m_CommentThreadID
        End Get
        Set(value As Integer?)
            m_CommentThreadID = value
        End Set
    End Property

    Public Function BMI(ByVal IsMeasurementStandard As Boolean) As Decimal
        ' The unit system comes from the argument. The parameter shadows the IsMeasurementStandard
        ' property of the same name.
        Return GetBMI(Me.m_Height, Me.m_Weight, IsMeasurementStandard)
    End Function

    Public Shared Function GetBMI(
        height As Length,
        weight As Weight,
        IsMeasurementStandard As Boolean
    ) As Decimal

        Dim returnValue = 0D

        'If weight and height aren't set, return 0 and quit.
        If weight.TotalWeightInGrams = 0 OrElse height.TotalCentimeters = 0 Then
            Return returnValue
        End If

        ' 703 converts lb/in² to kg/m². For example, 154 lb at 69 in gives 154 / 4761 * 703 ≈
        ' 22.74, which rounds to 22.7.
        If IsMeasurementStandard Then
            Dim heightInInches = height.TotalLengthInInches()
            ' There are 16 ounces in a pound.
            Dim weightInPounds = weight.TotalWeightInOunces() / 16

            returnValue = (weightInPounds / (heightInInches ^ 2)) * 703

        Else
            ' Metric example: 70 kg at 175 cm gives 70 / (1.75 * 1.75) ≈ 22.86, which rounds to
            ' 22.9.
            Dim heightInMeters = height.TotalCentimeters / 100
            Dim weightInKilograms = weight.TotalWeightInGrams() / 1000

            returnValue = weightInKilograms / (heightInMeters * heightInMeters)
        End If

        ' The cap is applied before rounding, so the result never exceeds 99.9.
        If returnValue > 99.9D Then
            returnValue = 99.9D
        End If

        ' AwayFromZero rounds 22.85 up to 22.9, where the default banker's rounding would give
        ' 22.8.
        Return Math.Round(returnValue, 1, MidpointRounding.AwayFromZero)
    End Function

    ''' <remarks>Because the Age class can be cached, a write request does not necessarily 
    ''' make sense and only exists for potential future circumstance</remarks>
    <DataMember()>
    Public Property Age As Age
        Get
            ' Age is built from the date of birth once and then cached. A later birth-date change
            ' is not reflected until Age is set to Nothing.
            If m_Age Is Nothing Then
                m_Age = New Age(GetDateOfBirth())
            End If
            Return m_Age
        End Get
        Set(value As Age)
            m_Age = value
        End Set
    End Property


    ''' <summary>
    ''' The birth date of the person measured (the child or the woman), from which Age is built.
    ''' </summary>
    Protected MustOverride Function GetDateOfBirth() As Date

#End Region

#Region "Constructors"

    Public Sub New()
        MyBase.New()
    End Sub

#End Region

End Class
