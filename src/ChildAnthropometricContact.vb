Imports System.Runtime.Serialization
Imports Tormevo.Framework

<DataContract()> _
Partial Public Class ChildAnthropometricContact
    Inherits AnthropometricContact
#Region "Constructors"
    ''' <summary>
    ''' A shared constructor runs once per application domain, before the class is first used. A
    ''' later change to this setting is not seen until the process restarts.
    ''' </summary>
    Shared Sub New()
        'this controls whether the HeadCircumference control is visible and required during entry.
        IsChildHCControlVisible = SystemConfiguration.Current.IsChildHCControlRequired
    End Sub

    Public Shared Property IsChildHCControlVisible As Boolean

    Sub New()
        MyBase.New()

        ' The Length and Weight objects start as zero metric values while the nullable cm and
        ' gram fields stay Nothing. The percentile getters treat a zero measurement as not set
        ' and return 0.
        Me.m_HeadCircumference = New Length(MeasurementType.Metric, 0)
        Me.m_Parent1Weight = New Weight(MeasurementType.Metric, 0)
        Me.m_Parent1Height = New Length(MeasurementType.Metric, 0)
        Me.m_Parent2Weight = New Weight(MeasurementType.Metric, 0)
        Me.m_Parent2Height = New Length(MeasurementType.Metric, 0)

    End Sub


    ''' <summary>
    ''' ContactChild must not be Nothing, because its ID and DateOfBirth are read straight away.
    ''' </summary>
    Sub New(ByVal ContactChild As Child)
        MyBase.New()

        Me.m_HeadCircumference = New Length(MeasurementType.Metric, 0)
        Me.m_Parent1Weight = New Weight(MeasurementType.Metric, 0)
        Me.m_Parent1Height = New Length(MeasurementType.Metric, 0)
        Me.m_Parent2Weight = New Weight(MeasurementType.Metric, 0)
        Me.m_Parent2Height = New Length(MeasurementType.Metric, 0)

        Me.m_Child = ContactChild

        Me.ChildID = ContactChild.ID

        Me.IsMeasurementStandard = True
        'set the default contact date and measurement date to today.
        Me.ContactDate = TormevoDate.Today
        Me.MeasurementDate = TormevoDate.Today

        ' This Age is measured to ContactDate. Every age-based percentile getter replaces it
        ' with the age at MeasurementDate.
        Me.Age = New Age(ContactChild.DateOfBirth, Me.ContactDate)

        'set the default for lengh recumbent.
        If Me.Age.AgeInMonths < 24 Then
            'A child below the age of 24 months shall have an assumed recumbent length.
            Me.IsLengthRecumbent = True 'THIS IS CURRENT DEFAULT BEHAVIOR.
        Else
            Me.IsLengthRecumbent = False
        End If

        'Set default collectedBy
        If Not AppUser.LoggedInUser Is Nothing Then
            Me.MeasurementCollectedByAppUserID = AppUser.LoggedInUser.ID
        End If

        ' With no deferred reason, AgeAtMeasurement and AgeAtMeasurementDisplay use
        ' MeasurementDate. They switch to ContactDate only when the reason ID is above 0.
        Me.lkHeightWeightDeferredReasonID = Nothing
        Me.HeightWeightDeferredReason = Nothing

    End Sub
#End Region
#Region "Statistics datasources"
    ''' <summary>
    ''' Retrieves from the cache the HCToAge statistics datasource.
    ''' </summary>
    Protected Shared ReadOnly Property HCToAgeStatistics() As IList(Of HCToAge)
        Get
            ' The percentile getters call these on every read and filter the whole list in
            ' memory with LINQ to Objects.
            Return Cache.RetrieveList(Of HCToAge)(0)
        End Get
    End Property

    ''' <summary>
    ''' Retrieves from the cache the BMIToAge statistics datasource.
    ''' </summary>
    Protected Shared ReadOnly Property BMIToAgeStatistics() As IList(Of BMIToAge)
        Get
            Return Cache.RetrieveList(Of BMIToAge)(0)
        End Get
    End Property


    ''' <summary>
    ''' Retrieves from the cache the LengthToAge statistics datasource.
    ''' </summary>
    Protected Shared ReadOnly Property LengthToAgeStatistics() As IList(Of LengthToAge)
        Get
            Return Cache.RetrieveList(Of LengthToAge)(0)
        End Get
    End Property

    ''' <summary>
    ''' Retrieves from the cache the StatureToAge statistics datasource.
    ''' </summary>
    Protected Shared ReadOnly Property StatureToAgeStatistics() As IList(Of StatureToAge)
        Get
            Return Cache.RetrieveList(Of StatureToAge)(0)
        End Get
    End Property

    ''' <summary>
    ''' Retrieves from the cache the WeightToAge statistics datasource.
    ''' </summary>
    Protected Shared ReadOnly Property WeightToAgeStatistics() As IList(Of WeightToAge)
        Get
            Return Cache.RetrieveList(Of WeightToAge)(0)
        End Get
    End Property

    ''' <summary>
    ''' Retrieves from the cache the WeightToLength statistics datasource.
    ''' </summary>
    Protected Shared ReadOnly Property WeightToLengthStatistics() As IList(Of WeightToLength)
        Get
            Return Cache.RetrieveList(Of WeightToLength)(0)
        End Get
    End Property

    ''' <summary>
    ''' Retrieves from the cache the WeightToStature statistics datasource.
    ''' </summary>
    Protected Shared ReadOnly Property WeightToStatureStatistics() As IList(Of WeightToStature)
        Get
            Return Cache.RetrieveList(Of WeightToStature)(0)
        End Get
    End Property

    ''' <summary>
    ''' Retrieves from the cache the WHOWeightToAge statistics datasource.
    ''' </summary>
    Protected Shared ReadOnly Property WHOWeightToAgeStatistics() As IList(Of WHOWeightToAge)
        Get
            Return Cache.RetrieveList(Of WHOWeightToAge)(0)
        End Get
    End Property

    ''' <summary>
    ''' Retrieves from the cache the WHOLengthToAge statistics datasource.
    ''' </summary>
    Protected Shared ReadOnly Property WHOLengthToAgeStatistics() As IList(Of WHOLengthToAge)
        Get
            Return Cache.RetrieveList(Of WHOLengthToAge)(0)
        End Get
    End Property


    ''' <summary>
    ''' Retrieves from the cache the WHOHCToAge statistics datasource.
    ''' </summary>
    Protected Shared ReadOnly Property WHOHCToAgeStatistics() As IList(Of WHOHCToAge)
        Get
            Return Cache.RetrieveList(Of WHOHCToAge)(0)
        End Get
    End Property

    ''' <summary>
    ''' Retrieves from the cache the WHOWeightToLength statistics datasource.
    ''' </summary>
    Protected Shared ReadOnly Property WHOWeightToLengthStatistics() As IList(Of WHOWeightToLength)
        Get
            Return Cache.RetrieveList(Of WHOWeightToLength)(0)
        End Get
    End Property

#End Region
#Region "Properties"
    Private _ChildID As Integer
    ''' <summary>
    ''' ChildID is serialized and Child is not. After transport, the child is reached only
    ''' through this ID and the cache.
    ''' </summary>
    <DataMember()> _
 Public Property ChildID() As Integer
        Get
            Return Me._ChildID
        End Get
        Set(ByVal Value As Integer)
            Me._ChildID = Value
        End Set
    End Property

    Private m_Child As Child
    ''' <summary>
    ''' Gets the child the ContactChildID represents.
    ''' When setting the child, the ChildID will be set automatically.
    ''' </summary>
    Public Property Child() As Child
        Get
            ' A positive ChildID wins: every read fetches that child from Cache and replaces
            ' m_Child. m_Child is returned as it stands only while ChildID is 0 or less.
            If Me.ChildID > 0 Then
                Me.m_Child = Cache.Retrieve(Of Child)(Me.ChildID)
            End If

            Return (Me.m_Child)
        End Get
        Set(ByVal Value As Child)
            ' Setting Nothing clears m_Child but keeps ChildID. A positive ID therefore still
            ' yields the cached child on the next read.
            Me.m_Child = Value
            If Not Value Is Nothing Then
                Me.ChildID = Value.ID
            End If
        End Set
    End Property

    Private _IsLengthRecumbent As Boolean
    ''' <summary>
    ''' Gets or sets a value that indicates whether the length was measured recumbent or standing.
    ''' </summary>
    <DataMember()> _
    Public Property IsLengthRecumbent() As Boolean
        Get
            Return Me._IsLengthRecumbent
        End Get
        Set(ByVal Value As Boolean)
            Me._IsLengthRecumbent = Value
        End Set
    End Property

#Region "Head Circumference"

    Private m_HeadCircumferenceInCentimeters As Nullable(Of Decimal)
    ''' <summary>
    ''' Gets or sets the head circumference in centimeters.
    ''' </summary>
    <DataMember()> _
    Public Property HeadCircumferenceInCentimeters() As Nullable(Of Decimal)
        Get
            Return (Me.m_HeadCircumferenceInCentimeters)
        End Get
        Set(ByVal Value As Nullable(Of Decimal))

            'ensure the length is greater than 0
            If Value > 0 Then
                ' Only a positive value reaches here. Nothing, zero and negative values all
                ' fall to the Else and are stored as Nothing. After data-contract transport
                ' the constructors do not run, so this setter is what rebuilds the Length from
                ' the serialized value.
                Me.m_HeadCircumferenceInCentimeters = Value

                'synchronize the measurement object.
                Me.m_HeadCircumference = New Length(MeasurementType.Metric, Value.Value)

            Else
                Me.m_HeadCircumferenceInCentimeters = Nothing

                'synchronize the measurement object.
                If Not Me.m_HeadCircumference Is Nothing Then
                    Me.m_HeadCircumference = New Length(MeasurementType.Metric, 0)
                End If
            End If

        End Set
    End Property

    Private m_HeadCircumference As Length
    ''' <summary>
    ''' Gets or sets the head circumference.
    ''' </summary>
    Public Property HeadCircumference() As Length
        Get
            Return (Me.m_HeadCircumference)
        End Get
        Set(ByVal Value As Length)
            ' A negative length is skipped without error and the old value kept, whereas the
            ' parent setters throw. A zero length is accepted here, and the cm property then
            ' stores Nothing for it.
            If Not Value Is Nothing Then
                'ensure the length is greater than 0
                If Not Value.TotalCentimeters < 0 Then
                    Me.m_HeadCircumference = Value

                    'synchronize the measurement object.
                    Me.HeadCircumferenceInCentimeters = Value.TotalCentimeters
                End If
            Else
                Me.m_HeadCircumference = Nothing
                Me.HeadCircumferenceInCentimeters = Nothing
            End If
        End Set
    End Property

    Private _HCCollectedByAppUserID As Nullable(Of Integer)
    ''' <summary>
    ''' Gets or sets the id representing the app user who collected the head circumference during the contact.
    ''' </summary>
    <DataMember()> _
    Public Property HCCollectedByAppUserID() As Nullable(Of Integer)
        Get
            Return Me._HCCollectedByAppUserID
        End Get
        Set(ByVal value As Nullable(Of Integer))
            Me._HCCollectedByAppUserID = value
        End Set
    End Property

    Private m_HCCollectedByAppUser As AppUser
    ''' <summary>
    ''' Gets or sets the app user who collected the head circumference.
    ''' </summary>
    Public Property HCCollectedByAppUser() As AppUser
        Get
            ' MyClass reads this class's own HCCollectedByAppUserID even if a derived class
            ' overrides it. An active user of the current clinic is preferred, and
            ' AppUser.GetUser is used otherwise.
            If MyClass.HCCollectedByAppUserID.HasValue Then
                'query the current clinic to see if the user is an active user there.
                Dim User As AppUser
                ' SingleOrDefault throws if more than one active user in the clinic has the
                ' same ID.
                User = (From _Item In Clinic.ActiveUsersInCurrentClinic Where _Item.ID = MyClass.HCCollectedByAppUserID).SingleOrDefault

                'if the returned user is not nothing then return it.
                If Not User Is Nothing Then
                    Return (User)
                Else
                    'if the user is not an active user in the current clinic query it out of the db.
                    Return (AppUser.GetUser(MyClass.HCCollectedByAppUserID.Value))
                End If
            Else
                ' The stored user object is returned only when no ID is held. Once an ID
                ' exists, the user is always looked up by it.
                Return (Me.m_HCCollectedByAppUser)
            End If
        End Get
        Set(ByVal value As AppUser)
            ' The ID is kept in step with the object, so a later read resolves through the ID.
            Me.m_HCCollectedByAppUser = value

            If Not value Is Nothing Then
                MyClass.HCCollectedByAppUserID = value.ID
            Else
                MyClass.HCCollectedByAppUserID = Nothing
            End If
        End Set
    End Property
#End Region

#Region "Parental weight and height"

    Private m_Parental1WeightInGrams As Nullable(Of Decimal)
    ''' <summary>
    ''' Gets or sets the parent one's weight in grams.
    ''' </summary>
    <DataMember()> _
    Public Property Parental1WeightInGrams() As Nullable(Of Decimal)
        Get
            Return (Me.m_Parental1WeightInGrams)
        End Get
        Set(ByVal Value As Nullable(Of Decimal))
            'ensure the weight is greater than 0
            If Value > 0 Then
                ' Only a positive value is stored. Nothing, zero and negative values store
                ' Nothing here. The other three parental value setters behave the same way.
                Me.m_Parental1WeightInGrams = Value

                'synchronize the measurement object.
                Me.m_Parent1Weight = New Weight(MeasurementType.Metric, Value.Value)

            Else
                Me.m_Parental1WeightInGrams = Nothing
                If Not Me.m_Parent1Weight Is Nothing Then
                    Me.m_Parent1Weight = New Weight(MeasurementType.Metric, 0)
                End If
            End If
        End Set
    End Property

    Private m_Parent1Weight As Weight
    ''' <summary>
    ''' Gets or sets the parent one's weight.
    ''' </summary>
    Public Property Parent1Weight() As Weight
        Get
            Return (Me.m_Parent1Weight)
        End Get
        Set(ByVal Value As Weight)

            'ensure the weight is greater than 0
            If Not Value Is Nothing Then
                ' A negative weight throws InvalidDimensionException. Zero is accepted and
                ' written straight to the grams field, so it is stored as 0 rather than
                ' Nothing. Parent1Height, Parent2Weight and Parent2Height follow the same
                ' rule.
                If Not Value.TotalWeightInGrams < 0 Then
                    Me.m_Parent1Weight = Value

                    'synchronize the measurement object.
                    Me.m_Parental1WeightInGrams = Value.TotalWeightInGrams

                Else
                    Throw (New Exceptions.InvalidDimensionException())
                End If
            Else
                Me.m_Parent1Weight = Nothing
                Me.Parental1WeightInGrams = Nothing
            End If
        End Set
    End Property

    Private m_Parental1HeightInCentimeters As Nullable(Of Decimal)
    ''' <summary>
    ''' Gets or sets the parent one's height in centimeters.
    ''' </summary>
    <DataMember()> _
    Public Property Parental1HeightInCentimeters() As Nullable(Of Decimal)
        Get
            Return (Me.m_Parental1HeightInCentimeters)
        End Get
        Set(ByVal Value As Nullable(Of Decimal))
            'ensure the height is greater than 0
            If Value > 0 Then
                Me.m_Parental1HeightInCentimeters = Value

                'synchronize the measurement object.
                Me.m_Parent1Height = New Length(MeasurementType.Metric, Value.Value)

            Else
                Me.m_Parental1HeightInCentimeters = Nothing
                If Not Me.m_Parent1Height Is Nothing Then
                    Me.m_Parent1Height = New Length(MeasurementType.Metric, 0)
                End If
            End If
        End Set
    End Property

    Private m_Parent1Height As Length
    ''' <summary>
    ''' Gets or sets the parent one's height.
    ''' </summary>
    Public Property Parent1Height() As Length
        Get
            Return (Me.m_Parent1Height)
        End Get
        Set(ByVal Value As Length)
            'ensure the parent's height is greater than 0
            If Not Value Is Nothing Then
                If Not Value.TotalCentimeters < 0 Then
                    Me.m_Parent1Height = Value

                    'synchronize the measurement object.
                    Me.m_Parental1HeightInCentimeters = Value.TotalCentimeters

                Else
                    Throw (New Exceptions.InvalidDimensionException())
                End If
            Else
                Me.m_Parent1Height = Nothing
                Me.Parental1HeightInCentimeters = Nothing
            End If
        End Set
    End Property

    Private m_Parental2WeightInGrams As Nullable(Of Decimal)
    ''' <summary>
    ''' Gets or sets the parent two's weight in grams.
    ''' </summary>
    <DataMember()> _
    Public Property Parental2WeightInGrams() As Nullable(Of Decimal)
        Get
            Return (Me.m_Parental2WeightInGrams)
        End Get
        Set(ByVal Value As Nullable(Of Decimal))
            'ensure the weight is greater than 0
            If Value > 0 Then
                Me.m_Parental2WeightInGrams = Value

                'synchronize the measurement object.
                Me.m_Parent2Weight = New Weight(MeasurementType.Metric, Value.Value)

            Else
                Me.m_Parental2WeightInGrams = Nothing
                If Not Me.m_Parent2Weight Is Nothing Then
                    Me.m_Parent2Weight = New Weight(MeasurementType.Metric, 0)
                End If
            End If
        End Set
    End Property

    Private m_Parent2Weight As Weight
    ''' <summary>
    ''' Gets or sets the parent two's weight.
    ''' </summary>
    Public Property Parent2Weight() As Weight
        Get
            Return (Me.m_Parent2Weight)
        End Get
        Set(ByVal Value As Weight)
            'ensure the weight is greater than 0
            If Not Value Is Nothing Then
                If Not Value.TotalWeightInGrams < 0 Then
                    Me.m_Parent2Weight = Value

                    'synchronize the measurement object.
                    Me.m_Parental2WeightInGrams = Value.TotalWeightInGrams

                Else
                    Throw (New Exceptions.InvalidDimensionException())
                End If
            Else
                Me.m_Parent2Weight = Nothing
                Me.Parental2WeightInGrams = Nothing
            End If
        End Set
    End Property

    Private m_Parental2HeightInCentimeters As Nullable(Of Decimal)
    ''' <summary>
    ''' Gets or sets the parent two's height in centimeters.
    ''' </summary>
    <DataMember()> _
    Public Property Parental2HeightInCentimeters() As Nullable(Of Decimal)
        Get
            Return (Me.m_Parental2HeightInCentimeters)
        End Get
        Set(ByVal Value As Nullable(Of Decimal))
            'ensure the height is greater than 0
            If Value > 0 Then
                Me.m_Parental2HeightInCentimeters = Value

                'synchronize the measurement object.
                Me.m_Parent2Height = New Length(MeasurementType.Metric, Value.Value)

            Else
                Me.m_Parental2HeightInCentimeters = Nothing
                If Not Me.m_Parent2Height Is Nothing Then
                    Me.m_Parent2Height = New Length(MeasurementType.Metric, 0)
                End If
            End If
        End Set
    End Property

    Private m_Parent2Height As Length
    ''' <summary>
    ''' Gets or sets the parent two's height.
    ''' </summary>
    Public Property Parent2Height() As Length
        Get
            Return (Me.m_Parent2Height)
        End Get
        Set(ByVal Value As Length)
            'ensure the height is greater than 0
            If Not Value Is Nothing Then
                If Not Value.TotalCentimeters < 0 Then
                    Me.m_Parent2Height = Value

                    'synchronize the measurement object.
                    Me.m_Parental2HeightInCentimeters = Value.TotalCentimeters
                Else
                    Throw (New Exceptions.InvalidDimensionException())
                End If
            Else
                Me.m_Parent2Height = Nothing
                Me.Parental2HeightInCentimeters = Nothing
            End If
        End Set
    End Property
#End Region

#Region "Birth weight"
    ''' <summary>
    ''' Gets the birth weight tied to on the child's pregnancy outcome.
    ''' </summary>
    Public ReadOnly Property BirthWeight() As Weight
        Get
            ' Goes through the Child getter, so ChildID or the child must be set. Nothing is
            ' returned when the child has no pregnancy outcome.
            If Not Me.Child.PregnancyOutcome Is Nothing Then
                Return (Me.Child.PregnancyOutcome.BirthWeight)
            Else
                Return (Nothing)
            End If
        End Get
    End Property
#End Region

#Region "Percentiles"

    ''' <summary>
    ''' Percentile from 0 to 100, rounded to one decimal with halves away from zero. A 0 result
    ''' is also returned when no head circumference is set, or when fewer than two table rows of
    ''' the child's gender fall within the window. Reading this replaces Me.Age with the age at
    ''' MeasurementDate.
    ''' </summary>
    Public ReadOnly Property HCToAgePercentile() As Decimal
        Get
            'if the metric is not set then a percentile cannot be calculated.
            If Not Me.HeadCircumference Is Nothing AndAlso Me.HeadCircumference.TotalCentimeters > 0 Then


                'determine the age of the contact, the pre-term adjusted age and the stained standard age.
                'determine age prior to adjustments.
                Me.Age = New Age(Me.Child.DateOfBirth, Me.MeasurementDate)

                'adjust age for a preterm child, i.e., a child born before the 37th week of gestation.
                Dim _AdjustedAge As Decimal = Me.GetPreTermAdjustedAge(Me.Age)

                'obtain the statistic consumed as a training standard.
                Dim _statistics As List(Of HCToAge)
                ' Under half a month the window narrows to half a month past the age. At an
                ' age of 0.2 only rows up to 0.7 months qualify.
                If Convert.ToDouble(_AdjustedAge) < 0.5 Then
                    _statistics = (From i As HCToAge In HCToAgeStatistics() Where _
                                                                          i.Gender = Me.Child.Gender AndAlso _
                                                                          Convert.ToDouble(i.AgeInMonths) <= (Convert.ToDouble(_AdjustedAge) + 0.5) _
                                                                          Select i).OrderByDescending(Function(i) i.AgeInMonths).ToList

                Else
                    ' Rows up to one month past the age are taken, newest first. Row (0)
                    ' becomes the high end and row (1) the low end. With rows at 5.5 and 6.5
                    ' months and an age of 5.8, rows up to 6.8 qualify, so 6.5 is high and 5.5
                    ' is low.
                    _statistics = (From i As HCToAge In HCToAgeStatistics() Where _
                                                   i.Gender = Me.Child.Gender AndAlso _
                                                   i.AgeInMonths <= (_AdjustedAge + 1) _
                                                   Select i).OrderByDescending(Function(i) i.AgeInMonths).ToList
                End If

                'determine the percentiles between which the measured height fits.
                If Not _statistics Is Nothing AndAlso _statistics.Count > 1 Then
                    'interpolate the percentile.
                    Return (Math.Round(Me.GetHCToAgePercentile(_statistics(1), _statistics(0), _AdjustedAge, Me.HeadCircumference.TotalCentimeters), 1, MidpointRounding.AwayFromZero))
                Else
                    'unable to associate the measurement with a percentile.
                    Return (0D)
                End If

            Else
                'metric has not been set yet, so percentile is undefined.
                Return (0D)
            End If

        End Get
    End Property

    ''' <summary>
    ''' Same as HCToAgePercentile, except gestation is ignored and age is counted from birth
    ''' alone.
    ''' </summary>
    Public ReadOnly Property HCToAgePercentileNoAdjustment() As Decimal
        Get
            'if the metric is not set then a percentile cannot be calculated.
            If Not Me.HeadCircumference Is Nothing AndAlso Me.HeadCircumference.TotalCentimeters > 0 Then


                'determine the age of the contact, the pre-term adjusted age and the stained standard age.
                'determine age prior to adjustments.
                Me.Age = New Age(Me.Child.DateOfBirth, Me.MeasurementDate)

                'adjust age for a preterm child, i.e., a child born before the 37th week of gestation.
                Dim _AdjustedAge As Decimal
                If Me.Age.AgeInDays > 0 Then
                    ' One day is added before converting to months, so 45 days gives 46 /
                    ' 30.43 = 1.5117 months. Zero or negative days give age 0.
                    _AdjustedAge = New Decimal((Me.Age.AgeInDays + 1) / 30.43)

                Else
                    _AdjustedAge = 0
                End If

                'obtain the statistic consumed as a training standard.
                Dim _statistics As List(Of HCToAge)
                If Convert.ToDouble(_AdjustedAge) < 0.5 Then
                    _statistics = (From i As HCToAge In HCToAgeStatistics() Where _
                                                                          i.Gender = Me.Child.Gender AndAlso _
                                                                          Convert.ToDouble(i.AgeInMonths) <= (Convert.ToDouble(_AdjustedAge) + 0.5) _
                                                                          Select i).OrderByDescending(Function(i) i.AgeInMonths).ToList

                Else
                    _statistics = (From i As HCToAge In HCToAgeStatistics() Where _
                                                   i.Gender = Me.Child.Gender AndAlso _
                                                   i.AgeInMonths <= (_AdjustedAge + 1) _
                                                   Select i).OrderByDescending(Function(i) i.AgeInMonths).ToList
                End If

                'determine the percentiles between which the measured height fits.
                If Not _statistics Is Nothing AndAlso _statistics.Count > 1 Then
                    'interpolate the percentile.
                    Return (Math.Round(Me.GetHCToAgePercentile(_statistics(1), _statistics(0), _AdjustedAge, Me.HeadCircumference.TotalCentimeters), 1, MidpointRounding.AwayFromZero))
                Else
                    'unable to associate the measurement with a percentile.
                    Return (0D)
                End If

            Else
                'metric has not been set yet, so percentile is undefined.
                Return (0D)
            End If

        End Get
    End Property

    ''' <summary>
    ''' The parameter shadows the IsMeasurementStandard property inside this method, and it is
    ''' the parameter that reaches BMI. No measurement check is made up front, so a missing BMI
    ''' is left to the Try below.
    ''' </summary>
    Public Function BMIToAgePercentile(ByVal IsMeasurementStandard As Boolean) As Decimal
        'if the metric is not set then a percentile cannot be calculated.
        'determine the age of the contact, the pre-term adjusted age and the stained standard age.
        'determine age prior to adjustments.
        Me.Age = New Age(Me.Child.DateOfBirth, Me.MeasurementDate)

        'adjust age for a preterm child, i.e., a child born before the 37th week of gestation.
        Dim _AdjustedAge As Decimal = Me.GetPreTermAdjustedAge(Me.Age)

        'obtain the statistic consumed as a training standard.
        Dim _statistics As List(Of BMIToAge)
        If Convert.ToDouble(_AdjustedAge) < 0.5 Then
            _statistics = (From i As BMIToAge In BMIToAgeStatistics() Where _
                                                                  i.Gender = Me.Child.Gender AndAlso _
                                                                  Convert.ToDouble(i.AgeInMonths) <= (Convert.ToDouble(_AdjustedAge) + 0.5) _
                                                                  Select i).OrderByDescending(Function(i) i.AgeInMonths).ToList

        Else
            _statistics = (From i As BMIToAge In BMIToAgeStatistics() Where _
                                           i.Gender = Me.Child.Gender AndAlso _
                                           i.AgeInMonths <= (_AdjustedAge + 1) _
                                           Select i).OrderByDescending(Function(i) i.AgeInMonths).ToList
        End If

        'determine the percentiles between which the measured height fits.
        Try
            ' Only BMI and the interpolation sit inside the Try. Any exception there, such as
            ' a division by zero from a zero M or L, gives 0. The age and row lookup above it
            ' are outside the Try and still throw.
            If Not _statistics Is Nothing AndAlso _statistics.Count > 1 Then 'this is to handle 2 months and below statistics
                'interpolate the percentile.
                Return (Math.Round(Me.GetBMIToAgePercentile(_statistics(1), _statistics(0), _AdjustedAge, Me.BMI(IsMeasurementStandard)), 1, MidpointRounding.AwayFromZero))
            Else
                'unable to associate the measurement with a percentile.
                Return (0D)
            End If
        Catch ex As Exception
            Return (0D)
        End Try
    End Function

    Public ReadOnly Property LengthToAgePercentile() As Decimal
        Get
            'if the metric is not set then a percentile cannot be calculated.
            If Not Me.Height Is Nothing AndAlso Me.Height.TotalCentimeters > 0 Then


                'determine the age of the contact, the pre-term adjusted age and the stained standard age.
                'determine age prior to adjustments.
                Me.Age = New Age(Me.Child.DateOfBirth, Me.MeasurementDate)

                'adjust age for a preterm child, i.e., a child born before the 37th week of gestation.
                Dim _AdjustedAge As Decimal = Me.GetPreTermAdjustedAge(Me.Age)

                'obtain the statistic consumed as a training standard.
                Dim _statistics As List(Of LengthToAge)
                If Convert.ToDouble(_AdjustedAge) < 0.5 Then
                    _statistics = (From i As LengthToAge In LengthToAgeStatistics() Where _
                                                                          i.Gender = Me.Child.Gender AndAlso _
                                                                          Convert.ToDouble(i.AgeInMonths) <= (Convert.ToDouble(_AdjustedAge) + 0.5) _
                                                                          Select i).OrderByDescending(Function(i) i.AgeInMonths).ToList

                Else
                    _statistics = (From i As LengthToAge In LengthToAgeStatistics() Where _
                                                   i.Gender = Me.Child.Gender AndAlso _
                                                   i.AgeInMonths <= (_AdjustedAge + 1) _
                                                   Select i).OrderByDescending(Function(i) i.AgeInMonths).ToList
                End If

                'determine the percentiles between which the measured height fits.
                If Not _statistics Is Nothing AndAlso _statistics.Count > 1 Then
                    'interpolate the percentile.
                    Return (Math.Round(Me.GetLengthToAgePercentile(_statistics(1), _statistics(0), _AdjustedAge, Me.Height.TotalCentimeters), 1, MidpointRounding.AwayFromZero))
                Else
                    'unable to associate the measurement with a percentile.
                    Return (0D)
                End If

            Else
                'metric has not been set yet, so percentile is undefined.
                Return (0D)
            End If

        End Get
    End Property

    Public ReadOnly Property LengthToAgePercentileNoAdjustment() As Decimal
        Get
            'if the metric is not set then a percentile cannot be calculated.
            If Not Me.Height Is Nothing AndAlso Me.Height.TotalCentimeters > 0 Then


                'determine the age of the contact, the pre-term adjusted age and the stained standard age.
                'determine age prior to adjustments.
                Me.Age = New Age(Me.Child.DateOfBirth, Me.MeasurementDate)

                'adjust age for a preterm child, i.e., a child born before the 37th week of gestation.
                Dim _AdjustedAge As Decimal
                If Me.Age.AgeInDays > 0 Then
                    _AdjustedAge = New Decimal((Me.Age.AgeInDays + 1) / 30.43)

                Else
                    _AdjustedAge = 0
                End If

                'obtain the statistic consumed as a training standard.
                Dim _statistics As List(Of LengthToAge)
                If Convert.ToDouble(_AdjustedAge) < 0.5 Then
                    _statistics = (From i As LengthToAge In LengthToAgeStatistics() Where _
                                                                          i.Gender = Me.Child.Gender AndAlso _
                                                                          Convert.ToDouble(i.AgeInMonths) <= (Convert.ToDouble(_AdjustedAge) + 0.5) _
                                                                          Select i).OrderByDescending(Function(i) i.AgeInMonths).ToList

                Else
                    _statistics = (From i As LengthToAge In LengthToAgeStatistics() Where _
                                                   i.Gender = Me.Child.Gender AndAlso _
                                                   i.AgeInMonths <= (_AdjustedAge + 1) _
                                                   Select i).OrderByDescending(Function(i) i.AgeInMonths).ToList
                End If

                'determine the percentiles between which the measured height fits.
                If Not _statistics Is Nothing AndAlso _statistics.Count > 1 Then
                    'interpolate the percentile.
                    Return (Math.Round(Me.GetLengthToAgePercentile(_statistics(1), _statistics(0), _AdjustedAge, Me.Height.TotalCentimeters), 1, MidpointRounding.AwayFromZero))
                Else
                    'unable to associate the measurement with a percentile.
                    Return (0D)
                End If

            Else
                'metric has not been set yet, so percentile is undefined.
                Return (0D)
            End If

        End Get
    End Property

    ''' <summary>
    ''' Reads the same Height as LengthToAgePercentile. Neither property reads
    ''' IsLengthRecumbent.
    ''' </summary>
    Public ReadOnly Property StatureToAgePercentile() As Decimal
        Get
            'if the metric is not set then a percentile cannot be calculated.
            If Not Me.Height Is Nothing AndAlso Me.Height.TotalCentimeters > 0 Then


                'determine the age of the contact, the pre-term adjusted age and the stained standard age.
                'determine age prior to adjustments.
                Me.Age = New Age(Me.Child.DateOfBirth, Me.MeasurementDate)

                'adjust age for a preterm child, i.e., a child born before the 37th week of gestation.
                Dim _AdjustedAge As Decimal = Me.GetPreTermAdjustedAge(Me.Age)

                'obtain the statistic consumed as a training standard.
                Dim _statistics As List(Of StatureToAge)
                ' Three windows apply here. Under 24 adjusted months, rows up to one month
                ' past the age are used. From 24 up to 24.5 months the window is half a month,
                ' and beyond that it is one month again.
                If _AdjustedAge < 24 Then
                    _statistics = (From i As StatureToAge In StatureToAgeStatistics() Where _
                                                                            i.Gender = Me.Child.Gender AndAlso _
                                                                            i.AgeInMonths <= (_AdjustedAge + 1) _
                                                                            Select i).OrderByDescending(Function(i) i.AgeInMonths).ToList
                ElseIf Convert.ToDouble(_AdjustedAge) < 24.5 Then
                    _statistics = (From i As StatureToAge In StatureToAgeStatistics() Where _
                                                                        i.Gender = Me.Child.Gender AndAlso _
                                                                        Convert.ToDouble(i.AgeInMonths) <= (Convert.ToDouble(_AdjustedAge) + 0.5) _
                                                                        Select i).OrderByDescending(Function(i) i.AgeInMonths).ToList
                Else
                    _statistics = (From i As StatureToAge In StatureToAgeStatistics() Where _
                                                                       i.Gender = Me.Child.Gender AndAlso _
                                                                       i.AgeInMonths <= (_AdjustedAge + 1) _
                                                                       Select i).OrderByDescending(Function(i) i.AgeInMonths).ToList
                End If


                'determine the percentiles between which the measured height fits.
                If Not _statistics Is Nothing AndAlso _statistics.Count > 1 Then
                    'interpolate the percentile.
                    Return (Math.Round(Me.GetStatureToAgePercentile(_statistics(1), _statistics(0), _AdjustedAge, Me.Height.TotalCentimeters), 1, MidpointRounding.AwayFromZero))
                Else
                    'unable to associate the measurement with a percentile.
                    Return (0D)
                End If

            Else
                'metric has not been set yet, so percentile is undefined.
                Return (0D)
            End If

        End Get
    End Property


    ''' <summary>
    ''' Weight is passed in kg. The grams value is divided by 1000, so 8500 g gives 8.5.
    ''' </summary>
    Public ReadOnly Property WeightToAgePercentile() As Decimal
        Get
            'if the metric is not set then a percentile cannot be calculated.
            If Not Me.Weight Is Nothing AndAlso Me.Weight.TotalWeightInGrams > 0 Then

                'determine the age of the contact, the pre-term adjusted age and the stained standard age.
                'determine age prior to adjustments.
                Me.Age = New Age(Me.Child.DateOfBirth, Me.MeasurementDate)

                'adjust age for a preterm child, i.e., a child born before the 37th week of gestation.
                Dim _AdjustedAge As Decimal = Me.GetPreTermAdjustedAge(Me.Age)

                'obtain the statistic consumed as a training standard.
                Dim _statistics As List(Of WeightToAge)
                If Convert.ToDouble(_AdjustedAge) < 0.5 Then
                    _statistics = (From i As WeightToAge In WeightToAgeStatistics() Where _
                                                                          i.Gender = Me.Child.Gender AndAlso _
                                                                          Convert.ToDouble(i.AgeInMonths) <= (Convert.ToDouble(_AdjustedAge) + 0.5) _
                                                                          Select i).OrderByDescending(Function(i) i.AgeInMonths).ToList

                Else
                    _statistics = (From i As WeightToAge In WeightToAgeStatistics() Where _
                                                   i.Gender = Me.Child.Gender AndAlso _
                                                   i.AgeInMonths <= (_AdjustedAge + 1) _
                                                   Select i).OrderByDescending(Function(i) i.AgeInMonths).ToList
                End If

                'determine the percentiles between which the measured height fits.
                If Not _statistics Is Nothing AndAlso _statistics.Count > 1 Then
                    'interpolate the percentile.
                    Return (Math.Round(Me.GetWeightToAgePercentile(_statistics(1), _statistics(0), _AdjustedAge, Me.Weight.TotalWeightInGrams / 1000D), 1, MidpointRounding.AwayFromZero))
                Else
                    'unable to associate the measurement with a percentile.
                    Return (0D)
                End If

            Else
                'metric has not been set yet, so percentile is undefined.
                Return (0D)
            End If

        End Get
    End Property

    Public ReadOnly Property WeightToAgePercentileNoAdjustment() As Decimal
        Get
            'if the metric is not set then a percentile cannot be calculated.
            If Not Me.Weight Is Nothing AndAlso Me.Weight.TotalWeightInGrams > 0 Then

                'determine the age of the contact, the pre-term adjusted age and the stained standard age.
                'determine age prior to adjustments.
                Me.Age = New Age(Me.Child.DateOfBirth, Me.MeasurementDate)

                'adjust age for a preterm child, i.e., a child born before the 37th week of gestation.
                Dim _AdjustedAge As Decimal
                If Me.Age.AgeInDays > 0 Then
                    _AdjustedAge = New Decimal((Me.Age.AgeInDays + 1) / 30.43)

                Else
                    _AdjustedAge = 0
                End If

                'obtain the statistic consumed as a training standard.
                Dim _statistics As List(Of WeightToAge)
                If Convert.ToDouble(_AdjustedAge) < 0.5 Then
                    _statistics = (From i As WeightToAge In WeightToAgeStatistics() Where _
                                                                          i.Gender = Me.Child.Gender AndAlso _
                                                                          Convert.ToDouble(i.AgeInMonths) <= (Convert.ToDouble(_AdjustedAge) + 0.5) _
                                                                          Select i).OrderByDescending(Function(i) i.AgeInMonths).ToList

                Else
                    _statistics = (From i As WeightToAge In WeightToAgeStatistics() Where _
                                                   i.Gender = Me.Child.Gender AndAlso _
                                                   i.AgeInMonths <= (_AdjustedAge + 1) _
                                                   Select i).OrderByDescending(Function(i) i.AgeInMonths).ToList
                End If

                'determine the percentiles between which the measured height fits.
                If Not _statistics Is Nothing AndAlso _statistics.Count > 1 Then
                    'interpolate the percentile.
                    Return (Math.Round(Me.GetWeightToAgePercentile(_statistics(1), _statistics(0), _AdjustedAge, Me.Weight.TotalWeightInGrams / 1000D), 1, MidpointRounding.AwayFromZero))
                Else
                    'unable to associate the measurement with a percentile.
                    Return (0D)
                End If

            Else
                'metric has not been set yet, so percentile is undefined.
                Return (0D)
            End If

        End Get
    End Property

    ''' <summary>
    ''' Keyed by length, not age, so this neither reads nor resets Me.Age. Weight is passed in
    ''' kg: 8500 g / 1000 gives 8.5.
    ''' </summary>
    Public ReadOnly Property WeightToLengthPercentile() As Decimal
        Get
            'if the metric is not set then a percentile cannot be calculated.
            If Not Me.Height Is Nothing AndAlso Not Me.Weight Is Nothing AndAlso Me.Height.TotalCentimeters > 0 AndAlso Me.Weight.TotalWeightInGrams > 0 Then

                'obtain the statistic consumed as a training standard.
                Dim _statistics As List(Of WeightToLength)
                ' Under 45.5 cm, rows up to 0.5 cm above the length are used; otherwise rows
                ' up to 1 cm above. For a 70.3 cm child, rows up to 71.3 cm qualify and the
                ' two largest are interpolated.
                If Convert.ToDouble(Me.Height.TotalCentimeters) < 45.5 Then
                    _statistics = (From i As WeightToLength In WeightToLengthStatistics() Where _
                                                                          i.Gender = Me.Child.Gender AndAlso _
                                                                          Convert.ToDouble(i.LengthInCms) <= Convert.ToDouble(Me.Height.TotalCentimeters) + 0.5 _
                                                                          Select i).OrderByDescending(Function(i) i.LengthInCms).ToList

                Else
                    _statistics = (From i As WeightToLength In WeightToLengthStatistics() Where _
                                                   i.Gender = Me.Child.Gender AndAlso _
                                                   i.LengthInCms <= (Me.Height.TotalCentimeters + 1D) _
                                                   Select i).OrderByDescending(Function(i) i.LengthInCms).ToList
                End If

                'determine the percentiles between which the measured height fits.
                If Not _statistics Is Nothing AndAlso _statistics.Count > 1 Then
                    'interpolate the percentile.
                    Return (Math.Round(Me.GetWeightToLengthPercentile(_statistics(1), _statistics(0), Me.Height.TotalCentimeters, Me.Weight.TotalWeightInGrams / 1000D), 1, MidpointRounding.AwayFromZero))
                Else
                    'unable to associate the measurement with a percentile.
                    Return (0D)
                End If

            Else
                'metric has not been set yet, so percentile is undefined.
                Return (0D)
            End If

        End Get
    End Property

    ''' <summary>
    ''' Same windows and 45.5 cm split as WeightToLengthPercentile, but against the stature
    ''' table.
    ''' </summary>
    Public ReadOnly Property WeightToStaturePercentile() As Decimal
        Get
            'if the metric is not set then a percentile cannot be calculated.
            If Not Me.Height Is Nothing AndAlso Not Me.Weight Is Nothing AndAlso Me.Height.TotalCentimeters > 0 AndAlso Me.Weight.TotalWeightInGrams > 0 Then

                'obtain the statistic consumed as a training standard.
                Dim _statistics As List(Of WeightToStature)
                If Convert.ToDouble(Me.Height.TotalCentimeters) < 45.5 Then
                    _statistics = (From i As WeightToStature In WeightToStatureStatistics() Where _
                                                                          i.Gender = Me.Child.Gender AndAlso _
                                                                          Convert.ToDouble(i.LengthInCms) <= Convert.ToDouble(Me.Height.TotalCentimeters) + 0.5 _
                                                                          Select i).OrderByDescending(Function(i) i.LengthInCms).ToList

                Else
                    _statistics = (From i As WeightToStature In WeightToStatureStatistics() Where _
                                                   i.Gender = Me.Child.Gender AndAlso _
                                                   i.LengthInCms <= (Me.Height.TotalCentimeters + 1D) _
                                                   Select i).OrderByDescending(Function(i) i.LengthInCms).ToList
                End If

                'determine the percentiles between which the measured height fits.
                If Not _statistics Is Nothing AndAlso _statistics.Count > 1 Then
                    'interpolate the percentile.
                    Return (Math.Round(Me.GetWeightToStaturePercentile(_statistics(1), _statistics(0), Me.Height.TotalCentimeters, Me.Weight.TotalWeightInGrams / 1000D), 1, MidpointRounding.AwayFromZero))
                Else
                    'unable to associate the measurement with a percentile.
                    Return (0D)
                End If

            Else
                'metric has not been set yet, so percentile is undefined.
                Return (0D)
            End If

        End Get
    End Property

    ''' <summary>
    ''' DateDiff by month counts month boundaries crossed and ignores the day of the month. A
    ''' birth on the 31st and a contact on the 1st of the next month gives 1.
    ''' </summary>
    Public ReadOnly Property AgeAtContact() As Long
        Get
            Return (DateDiff(DateInterval.Month, Me.Child.DateOfBirth, Me.ContactDate))
        End Get
    End Property

    ''' <summary>
    ''' A deferred measurement, meaning a reason ID above 0, is aged at the contact date instead
    ''' of the measurement date.
    ''' </summary>
    Public ReadOnly Property AgeAtMeasurement() As Long
        Get
            ' default the age to contact date

            Dim DateForMeasurement As Date = Me.MeasurementDate
            If Me.lkHeightWeightDeferredReasonID > 0 Then DateForMeasurement = Me.ContactDate


            Return (DateDiff(DateInterval.Month, Me.Child.DateOfBirth, DateForMeasurement))
        End Get
    End Property

    ''' <summary>
    ''' Unlike AgeAtMeasurement, this always uses MeasurementDate. Days are scaled by 12 / 365,
    ''' so 365 days gives 12.0 and 182 days gives 5.98.
    ''' </summary>
    Public ReadOnly Property AgeAtMeasurementInMonths() As Decimal
        Get
            Return ( _
            New Decimal(Me.MeasurementDate.Subtract(Me.Child.DateOfBirth).TotalDays / 365 * 12))
        End Get
    End Property

    ''' <summary>
    ''' Negative when MeasurementDate falls before the birth date.
    ''' </summary>
    Public ReadOnly Property AgeAtMeasurementInDays() As Long
        Get
            Return ( _
            DateDiff(DateInterval.Day, Me.Child.DateOfBirth, Me.MeasurementDate))

        End Get
    End Property

    ''' <summary>
    ''' The replacements shorten the Age text, so "2 years and 3 months" becomes "2 Yrs, 3 Mos".
    ''' Plurals keep their trailing "s".
    ''' </summary>
    Public ReadOnly Property AgeAtMeasurementDisplay() As String
        Get
            ' default the age to contact date
            Dim DateForMeasurement As Date = Me.MeasurementDate
            If Me.lkHeightWeightDeferredReasonID > 0 Then DateForMeasurement = Me.ContactDate

            Dim _age As Age = New Age(Me.Child.DateOfBirth, DateForMeasurement)
            Dim ageText As String = _age.ToString()
            ageText = ageText.Replace(" and", ",")
            ageText = ageText.Replace("year", "Yr")
            ageText = ageText.Replace("month", "Mo")
            ageText = ageText.Replace("week", "Wk")
            Return (ageText)
        End Get
    End Property
#Region "WHO percentile calculations"

#Region "Weight for age"
    ''' <summary>
    ''' Unlike the non-WHO age tables, both branches here take rows up to one month past the
    ''' age, even under half a month. The same holds for the WHO length and head circumference
    ''' properties below.
    ''' </summary>
    Public ReadOnly Property WHOWeightToAgePercentile() As Decimal
        Get
            'if the metric is not set then a percentile cannot be calculated.
            If Not Me.Weight Is Nothing AndAlso Me.Weight.TotalWeightInGrams > 0 Then

                'determine the age of the contact, the pre-term adjusted age and the stained standard age.
                'determine age prior to adjustments.
                Me.Age = New Age(Me.Child.DateOfBirth, Me.MeasurementDate)

                'adjust age for a preterm child, i.e., a child born before the 37th week of gestation.
                Dim _AdjustedAge As Decimal = Me.GetPreTermAdjustedAge(Me.Age)

                'obtain the statistic consumed as a training standard.
                Dim _statistics As List(Of WHOWeightToAge)
                If Convert.ToDouble(_AdjustedAge) < 0.5 Then
                    _statistics = (From i As WHOWeightToAge In WHOWeightToAgeStatistics() Where _
                                                                          i.Gender = Me.Child.Gender AndAlso _
                                                                      i.AgeInMonths <= (_AdjustedAge + 1) _
                                                                          Select i).OrderByDescending(Function(i) i.AgeInMonths).ToList

                Else
                    _statistics = (From i As WHOWeightToAge In WHOWeightToAgeStatistics() Where _
                                                   i.Gender = Me.Child.Gender AndAlso _
                                               i.AgeInMonths <= (_AdjustedAge + 1) _
                                                   Select i).OrderByDescending(Function(i) i.AgeInMonths).ToList
                End If

                'determine the percentiles between which the measured height fits.
                If Not _statistics Is Nothing AndAlso _statistics.Count > 1 Then
                    'interpolate the percentile.
                    Return (Math.Round(Me.GetWHOWeightToAgePercentile(_statistics(1), _statistics(0), _AdjustedAge, Me.Weight.TotalWeightInGrams / 1000D), 1, MidpointRounding.AwayFromZero))
                Else
                    'unable to associate the measurement with a percentile.
                    Return (0D)
                End If

            Else
                'metric has not been set yet, so percentile is undefined.
                Return (0D)
            End If

        End Get
    End Property

    Public ReadOnly Property WHOWeightToAgePercentileNoAdjustment() As Decimal
        Get
            'if the metric is not set then a percentile cannot be calculated.
            If Not Me.Weight Is Nothing AndAlso Me.Weight.TotalWeightInGrams > 0 Then

                'determine the age of the contact, the pre-term adjusted age and the stained standard age.
                'determine age prior to adjustments.
                Me.Age = New Age(Me.Child.DateOfBirth, Me.MeasurementDate)

                'adjust age for a preterm child, i.e., a child born before the 37th week of gestation.
                Dim _AdjustedAge As Decimal
                If Me.Age.AgeInDays > 0 Then
                    _AdjustedAge = New Decimal((Me.Age.AgeInDays + 1) / 30.43)
                Else
                    _AdjustedAge = 0
                End If

                'obtain the statistic consumed as a training standard.
                Dim _statistics As List(Of WHOWeightToAge)
                If Convert.ToDouble(_AdjustedAge) < 0.5 Then
                    _statistics = (From i As WHOWeightToAge In WHOWeightToAgeStatistics() Where _
                                                                          i.Gender = Me.Child.Gender AndAlso _
                                                                      i.AgeInMonths <= (_AdjustedAge + 1) _
                                                                          Select i).OrderByDescending(Function(i) i.AgeInMonths).ToList

                Else
                    _statistics = (From i As WHOWeightToAge In WHOWeightToAgeStatistics() Where _
                                                   i.Gender = Me.Child.Gender AndAlso _
                                               i.AgeInMonths <= (_AdjustedAge + 1) _
                                                   Select i).OrderByDescending(Function(i) i.AgeInMonths).ToList
                End If

                'determine the percentiles between which the measured height fits.
                If Not _statistics Is Nothing AndAlso _statistics.Count > 1 Then
                    'interpolate the percentile.
                    Return (Math.Round(Me.GetWHOWeightToAgePercentile(_statistics(1), _statistics(0), _AdjustedAge, Me.Weight.TotalWeightInGrams / 1000D), 1, MidpointRounding.AwayFromZero))
                Else
                    'unable to associate the measurement with a percentile.
                    Return (0D)
                End If

            Else
                'metric has not been set yet, so percentile is undefined.
                Return (0D)
            End If

        End Get
    End Property
#End Region

#Region "Length for age"
    Public ReadOnly Property WHOLengthToAgePercentile() As Decimal
        Get
            'if the metric is not set then a percentile cannot be calculated.
            If Not Me.Height Is Nothing AndAlso Me.Height.TotalCentimeters > 0 Then


                'determine the age of the contact, the pre-term adjusted age and the stained standard age.
                'determine age prior to adjustments.
                Me.Age = New Age(Me.Child.DateOfBirth, Me.MeasurementDate)

                'adjust age for a preterm child, i.e., a child born before the 37th week of gestation.
                Dim _AdjustedAge As Decimal = Me.GetPreTermAdjustedAge(Me.Age)

                'obtain the statistic consumed as a training standard.
                Dim _statistics As List(Of WHOLengthToAge)
                If Convert.ToDouble(_AdjustedAge) < 0.5 Then
                    _statistics = (From i As WHOLengthToAge In WHOLengthToAgeStatistics() Where _
                                                                          i.Gender = Me.Child.Gender AndAlso _
                                                                        i.AgeInMonths <= (_AdjustedAge + 1) _
                                                                          Select i).OrderByDescending(Function(i) i.AgeInMonths).ToList

                Else
                    _statistics = (From i As WHOLengthToAge In WHOLengthToAgeStatistics() Where _
                                                   i.Gender = Me.Child.Gender AndAlso _
                                               i.AgeInMonths <= (_AdjustedAge + 1) _
                                                   Select i).OrderByDescending(Function(i) i.AgeInMonths).ToList
                End If

                'determine the percentiles between which the measured height fits.
                If Not _statistics Is Nothing AndAlso _statistics.Count > 1 Then
                    'interpolate the percentile.
                    Return (Math.Round(Me.GetWHOLengthToAgePercentile(_statistics(1), _statistics(0), _AdjustedAge, Me.Height.TotalCentimeters), 1, MidpointRounding.AwayFromZero))
                Else
                    'unable to associate the measurement with a percentile.
                    Return (0D)
                End If

            Else
                'metric has not been set yet, so percentile is undefined.
                Return (0D)
            End If

        End Get
    End Property

    Public ReadOnly Property WHOLengthToAgePercentileNoAdjustment() As Decimal
        Get
            'if the metric is not set then a percentile cannot be calculated.
            If Not Me.Height Is Nothing AndAlso Me.Height.TotalCentimeters > 0 Then


                'determine the age of the contact, the pre-term adjusted age and the stained standard age.
                'determine age prior to adjustments.
                Me.Age = New Age(Me.Child.DateOfBirth, Me.MeasurementDate)

                'adjust age for a preterm child, i.e., a child born before the 37th week of gestation.
                Dim _AdjustedAge As Decimal
                If Me.Age.AgeInDays > 0 Then
                    _AdjustedAge = New Decimal((Me.Age.AgeInDays + 1) / 30.43)
                Else
                    _AdjustedAge = 0
                End If

                'obtain the statistic consumed as a training standard.
                Dim _statistics As List(Of WHOLengthToAge)
                If Convert.ToDouble(_AdjustedAge) < 0.5 Then
                    _statistics = (From i As WHOLengthToAge In WHOLengthToAgeStatistics() Where _
                                                                          i.Gender = Me.Child.Gender AndAlso _
                                                                        i.AgeInMonths <= (_AdjustedAge + 1) _
                                                                          Select i).OrderByDescending(Function(i) i.AgeInMonths).ToList

                Else
                    _statistics = (From i As WHOLengthToAge In WHOLengthToAgeStatistics() Where _
                                                   i.Gender = Me.Child.Gender AndAlso _
                                               i.AgeInMonths <= (_AdjustedAge + 1) _
                                                   Select i).OrderByDescending(Function(i) i.AgeInMonths).ToList
                End If

                'determine the percentiles between which the measured height fits.
                If Not _statistics Is Nothing AndAlso _statistics.Count > 1 Then
                    'interpolate the percentile.
                    Return (Math.Round(Me.GetWHOLengthToAgePercentile(_statistics(1), _statistics(0), _AdjustedAge, Me.Height.TotalCentimeters), 1, MidpointRounding.AwayFromZero))
                Else
                    'unable to associate the measurement with a percentile.
                    Return (0D)
                End If

            Else
                'metric has not been set yet, so percentile is undefined.
                Return (0D)
            End If

        End Get
    End Property
#End Region

#Region "HC for age"
    Public ReadOnly Property WHOHCToAgePercentile() As Decimal
        Get
            'if the metric is not set then a percentile cannot be calculated.
            If Not Me.HeadCircumference Is Nothing AndAlso Me.HeadCircumference.TotalCentimeters > 0 Then


                'determine the age of the contact, the pre-term adjusted age and the stained standard age.
                'determine age prior to adjustments.
                Me.Age = New Age(Me.Child.DateOfBirth, Me.MeasurementDate)

                'adjust age for a preterm child, i.e., a child born before the 37th week of gestation.
                Dim _AdjustedAge As Decimal = Me.GetPreTermAdjustedAge(Me.Age)

                'obtain the statistic consumed as a training standard.
                Dim _statistics As List(Of WHOHCToAge)
                If Convert.ToDouble(_AdjustedAge) < 0.5 Then
                    _statistics = (From i As WHOHCToAge In WHOHCToAgeStatistics() Where _
                                                                          i.Gender = Me.Child.Gender AndAlso _
                                                                          i.AgeInMonths <= (_AdjustedAge + 1) _
                                                                          Select i).OrderByDescending(Function(i) i.AgeInMonths).ToList

                Else
                    _statistics = (From i As WHOHCToAge In WHOHCToAgeStatistics() Where _
                                                   i.Gender = Me.Child.Gender AndAlso _
                                                   i.AgeInMonths <= (_AdjustedAge + 1) _
                                                   Select i).OrderByDescending(Function(i) i.AgeInMonths).ToList
                End If

                'determine the percentiles between which the measured height fits.
                If Not _statistics Is Nothing AndAlso _statistics.Count > 1 Then
                    'interpolate the percentile.
                    Return (Math.Round(Me.GetWHOHCToAgePercentile(_statistics(1), _statistics(0), _AdjustedAge, Me.HeadCircumference.TotalCentimeters), 1, MidpointRounding.AwayFromZero))
                Else
                    'unable to associate the measurement with a percentile.
                    Return (0D)
                End If

            Else
                'metric has not been set yet, so percentile is undefined.
                Return (0D)
            End If

        End Get
    End Property

    Public ReadOnly Property WHOHCToAgePercentileNoAdjustment() As Decimal
        Get
            'if the metric is not set then a percentile cannot be calculated.
            If Not Me.HeadCircumference Is Nothing AndAlso Me.HeadCircumference.TotalCentimeters > 0 Then


                'determine the age of the contact, the pre-term adjusted age and the stained standard age.
                'determine age prior to adjustments.
                Me.Age = New Age(Me.Child.DateOfBirth, Me.MeasurementDate)

                'adjust age for a preterm child, i.e., a child born before the 37th week of gestation.
                Dim _AdjustedAge As Decimal
                If Me.Age.AgeInDays > 0 Then
                    _AdjustedAge = New Decimal((Me.Age.AgeInDays + 1) / 30.43)
                Else
                    _AdjustedAge = 0
                End If

                'obtain the statistic consumed as a training standard.
                Dim _statistics As List(Of WHOHCToAge)
                If Convert.ToDouble(_AdjustedAge) < 0.5 Then
                    _statistics = (From i As WHOHCToAge In WHOHCToAgeStatistics() Where _
                                                                          i.Gender = Me.Child.Gender AndAlso _
                                                                          i.AgeInMonths <= (_AdjustedAge + 1) _
                                                                          Select i).OrderByDescending(Function(i) i.AgeInMonths).ToList

                Else
                    _statistics = (From i As WHOHCToAge In WHOHCToAgeStatistics() Where _
                                                   i.Gender = Me.Child.Gender AndAlso _
                                                   i.AgeInMonths <= (_AdjustedAge + 1) _
                                                   Select i).OrderByDescending(Function(i) i.AgeInMonths).ToList
                End If

                'determine the percentiles between which the measured height fits.
                If Not _statistics Is Nothing AndAlso _statistics.Count > 1 Then
                    'interpolate the percentile.
                    Return (Math.Round(Me.GetWHOHCToAgePercentile(_statistics(1), _statistics(0), _AdjustedAge, Me.HeadCircumference.TotalCentimeters), 1, MidpointRounding.AwayFromZero))
                Else
                    'unable to associate the measurement with a percentile.
                    Return (0D)
                End If

            Else
                'metric has not been set yet, so percentile is undefined.
                Return (0D)
            End If

        End Get
    End Property
#End Region

#Region "Weight for height"

    ''' <summary>
    ''' Both branches take rows up to 0.5 cm above the measured length. That matches the 0.5 cm
    ''' step GetWHOWeightToLengthPercentile interpolates over. Like WeightToLengthPercentile,
    ''' this uses no age and leaves Me.Age untouched.
    ''' </summary>
    Public ReadOnly Property WHOWeightToLengthPercentile() As Decimal
        Get
            'if the metric is not set then a percentile cannot be calculated.
            If Not Me.Height Is Nothing AndAlso Not Me.Weight Is Nothing AndAlso Me.Height.TotalCentimeters > 0 AndAlso Me.Weight.TotalWeightInGrams > 0 Then

                'obtain the statistic consumed as a training standard.
                Dim _statistics As List(Of WHOWeightToLength)
                If Convert.ToDouble(Me.Height.TotalCentimeters) < 45.5 Then
                    _statistics = (From i As WHOWeightToLength In WHOWeightToLengthStatistics() Where _
                                                                          i.Gender = Me.Child.Gender AndAlso _
                                                                          Convert.ToDouble(i.LengthInCms) <= Convert.ToDouble(Me.Height.TotalCentimeters) + 0.5 _
                                                                          Select i).OrderByDescending(Function(i) i.LengthInCms).ToList

                Else
                    _statistics = (From i As WHOWeightToLength In WHOWeightToLengthStatistics() Where _
                                                  i.Gender = Me.Child.Gender AndAlso _
                                              Convert.ToDouble(i.LengthInCms) <= Convert.ToDouble(Me.Height.TotalCentimeters) + 0.5 _
                                              Select i).OrderByDescending(Function(i) i.LengthInCms).ToList
                End If

                'determine the percentiles between which the measured height fits.
                If Not _statistics Is Nothing AndAlso _statistics.Count > 1 Then
                    'interpolate the percentile.
                    Return (Math.Round(Me.GetWHOWeightToLengthPercentile(_statistics(1), _statistics(0), Me.Height.TotalCentimeters, Me.Weight.TotalWeightInGrams / 1000D), 1, MidpointRounding.AwayFromZero))
                Else
                    'unable to associate the measurement with a percentile.
                    Return (0D)
                End If

            Else
                'metric has not been set yet, so percentile is undefined.
                Return (0D)
            End If

        End Get
    End Property

#End Region

#End Region

#End Region


#End Region

#Region "MEthods"
    ''' <summary>
    ''' A field-by-field copy as T: the copy's fields refer to the same measurement objects as this
    ''' contact's, so replace them on the copy rather than change them in place.
    ''' </summary>
    Public Function ShallowCopy(Of T As ChildAnthropometricContact)() As T
        Return DirectCast(MemberwiseClone(), T)
    End Function

    ''' <summary>
    ''' Gets a y value for a corresponding x value using quadratic interpolation. 
    ''' Returns zero if there is a division by zero (x0 <> x1 <> x2)
    ''' </summary>
    ''' <param name="X">Corresponding x-value on the graph.</param>
    Private Function GetYValueByQuadraticInterpolation(ByVal X0 As Double, ByVal X1 As Double, ByVal X2 As Double, ByVal Y0 As Double, ByVal Y1 As Double, ByVal Y2 As Double, ByVal X As Double) As Double
        ' This is the three-point polynomial through (X0, Y0), (X1, Y1) and (X2, Y2). Points
        ' (0, 0), (1, 1) and (2, 4) at X = 3 give -3 + 12 = 9. It returns 0 when any two nodes
        ' coincide, and also when X equals one of the nodes.
        If X0 = X1 Or X0 = X2 Or X1 = X2 Or X0 = X Or X1 = X Or X2 = X Then
            Return (0)
        Else
            Return (Y0 * (X - X1) * (X - X2) / ((X0 - X1) * (X0 - X2)) + _
                    Y1 * (X - X0) * (X - X2) / ((X1 - X0) * (X1 - X2)) + _
                    Y2 * (X - X0) * (X - X1) / ((X2 - X0) * (X2 - X1)))
        End If
    End Function


#Region "Percentile (Scaled) Calculations"
    ''' <summary>
    ''' M, S and L are interpolated linearly between the two rows. The /100 and *100 cancel, so
    ''' each value is low + (high - low) * (age - low age), and it reaches the high row's value
    ''' when the age is one month past the low row. With low M 10.0 at 5.5 months, high M 10.4
    ''' and age 5.8, M = 10 + 0.4 * 0.3 = 10.12. Every age-keyed function below uses this same
    ''' step, followed by the Z and percentile steps.
    ''' </summary>
    Private Function GetWeightToAgePercentile(ByVal _low As WeightToAge, ByVal _high As WeightToAge, ByVal _age As Decimal, ByVal Measurement As Decimal) As Decimal
        'Formula: X = M * (1 + L * S * Z)^(1 / L)
        '   where S and L are constants of the child for that age
        '      and M is the median or central value of the reference population for the child’s age.
        '      and X is the measurement of the child
        '      and Z is the standardized value.
        'scale the m, s and l statistics to reflect the age of the child
        Dim M As Decimal = (((_high.M - _low.M) / 100) * (((_age - _low.AgeInMonths) * 100))) + _low.M
        Dim S As Decimal = (((_high.S - _low.S) / 100) * (((_age - _low.AgeInMonths) * 100))) + _low.S
        Dim L As Decimal = (((_high.L - _low.L) / 100) * (((_age - _low.AgeInMonths) * 100))) + _low.L

        ' Solves X = M * (1 + L * S * Z)^(1 / L) for Z, giving ((X / M)^L - 1) / (L * S). For
        ' M = 10, L = 1, S = 0.1 and X = 11, Z = (1.1 - 1) / 0.1 = 1.0. X equal to M always
        ' gives Z = 0, which is the 50th percentile. A zero M, or a zero L or S, makes a
        ' Decimal division by zero and throws DivideByZeroException.
        Dim Z As Decimal = ((CType((Math.Pow(Measurement / M, L)), Decimal) - 1) / (L * S))

        ' Together with the next line this yields 100 * P, since 100 - 100 * (1 - P) = 100 *
        ' P. For P = 0.8413, 100 * (1 - P) = 15.87, and 100 - 15.87 = 84.13.
        Dim Percentile As Decimal = (100.0 * (1 - Me.ConvertZtoP(Z)))
        Percentile = 100 - Percentile

        Return (Percentile)
    End Function

    Private Function GetLengthToAgePercentile(ByVal _low As LengthToAge, ByVal _high As LengthToAge, ByVal _age As Decimal, ByVal Measurement As Decimal) As Decimal
        'Formula: X = M * (1 + L * S * Z)^(1 / L)
        '   where S and L are constants of the child for that age
        '      and M is the median or central value of the reference population for the child’s age.
        '      and X is the measurement of the child
        '      and Z is the standardized value.
        'scale the m, s and l statistics to reflect the age of the child
        Dim M As Decimal = (((_high.M - _low.M) / 100) * (((_age - _low.AgeInMonths) * 100))) + _low.M
        Dim S As Decimal = (((_high.S - _low.S) / 100) * (((_age - _low.AgeInMonths) * 100))) + _low.S
        Dim L As Decimal = (((_high.L - _low.L) / 100) * (((_age - _low.AgeInMonths) * 100))) + _low.L

        Dim Z As Decimal = ((CType((Math.Pow(Measurement / M, L)), Decimal) - 1) / (L * S))

        Dim Percentile As Decimal = (100.0 * (1 - Me.ConvertZtoP(Z)))
        Percentile = 100 - Percentile

        Return (Percentile)
    End Function

    Private Function GetStatureToAgePercentile(ByVal _low As StatureToAge, ByVal _high As StatureToAge, ByVal _age As Decimal, ByVal Measurement As Decimal) As Decimal
        'Formula: X = M * (1 + L * S * Z)^(1 / L)
        '   where S and L are constants of the child for that age
        '      and M is the median or central value of the reference population for the child’s age.
        '      and X is the measurement of the child
        '      and Z is the standardized value.
        'scale the m, s and l statistics to reflect the age of the child
        Dim M As Decimal = (((_high.M - _low.M) / 100) * (((_age - _low.AgeInMonths) * 100))) + _low.M
        Dim S As Decimal = (((_high.S - _low.S) / 100) * (((_age - _low.AgeInMonths) * 100))) + _low.S
        Dim L As Decimal = (((_high.L - _low.L) / 100) * (((_age - _low.AgeInMonths) * 100))) + _low.L

        Dim Z As Decimal = ((CType((Math.Pow(Measurement / M, L)), Decimal) - 1) / (L * S))

        Dim Percentile As Decimal = (100.0 * (1 - Me.ConvertZtoP(Z)))
        Percentile = 100 - Percentile

        Return (Percentile)
    End Function

    ''' <summary>
    ''' Takes L, M and S directly with no interpolation between rows. The Z and percentile steps
    ''' are the same as in the table-based functions.
    ''' </summary>
    Private Function GetPercentile(ByVal L As Double, ByVal M As Double, ByVal S As Double, ByVal Measurement As Decimal) As Decimal
        'Formula: X = M * (1 + L * S * Z)^(1 / L)
        '   where S and L are constants of the child for that age
        '      and M is the median or central value of the reference population for the child’s age.
        '      and X is the measurement of the child
        '      and Z is the standardized value.
        'calculates the percentile of the child based on the children of the same age.
        Dim Z As Decimal = CType(((CType(Math.Pow(CType((Measurement / M), Double), L), Decimal) - 1) / (L * S)), Decimal)

        Dim Percentile As Decimal = (100.0 * (1 - Me.ConvertZtoP(Z)))
        Percentile = 100 - Percentile

        Return (Percentile)
    End Function

    Private Function GetHCToAgePercentile(ByVal _low As HCToAge, ByVal _high As HCToAge, ByVal _age As Decimal, ByVal Measurement As Decimal) As Decimal
        'Formula: X = M * (1 + L * S * Z)^(1 / L)
        '   where S and L are constants of the child for that age
        '      and M is the median or central value of the reference population for the child’s age.
        '      and X is the measurement of the child
        '      and Z is the standardized value.
        'scale the m, s and l statistics to reflect the age of the child
        Dim M As Decimal = (((_high.M - _low.M) / 100) * (((_age - _low.AgeInMonths) * 100))) + _low.M
        Dim S As Decimal = (((_high.S - _low.S) / 100) * (((_age - _low.AgeInMonths) * 100))) + _low.S
        Dim L As Decimal = (((_high.L - _low.L) / 100) * (((_age - _low.AgeInMonths) * 100))) + _low.L

        Dim Z As Decimal = ((CType((Math.Pow(Measurement / M, L)), Decimal) - 1) / (L * S))

        Dim Percentile As Decimal = (100.0 * (1 - Me.ConvertZtoP(Z)))
        Percentile = 100 - Percentile

        Return (Percentile)
    End Function

    Private Function GetBMIToAgePercentile(ByVal _low As BMIToAge, ByVal _high As BMIToAge, ByVal _age As Decimal, ByVal Measurement As Decimal) As Decimal
        'Formula: X = M * (1 + L * S * Z)^(1 / L)
        '   where S and L are constants of the child for that age
        '      and M is the median or central value of the reference population for the child’s age.
        '      and X is the measurement of the child
        '      and Z is the standardized value.
        'scale the m, s and l statistics to reflect the age of the child
        Dim M As Decimal = (((_high.M - _low.M) / 100) * (((_age - _low.AgeInMonths) * 100))) + _low.M
        Dim S As Decimal = (((_high.S - _low.S) / 100) * (((_age - _low.AgeInMonths) * 100))) + _low.S
        Dim L As Decimal = (((_high.L - _low.L) / 100) * (((_age - _low.AgeInMonths) * 100))) + _low.L

        Dim Z As Decimal = ((CType((Math.Pow(Measurement / M, L)), Decimal) - 1) / (L * S))

        Dim Percentile As Decimal = (100.0 * (1 - Me.ConvertZtoP(Z)))
        Percentile = 100 - Percentile

        Return (Percentile)
    End Function

    ''' <summary>
    ''' Same interpolation keyed on length in cm instead of age. The high row's values are
    ''' reached 1 cm above the low row's LengthInCms.
    ''' </summary>
    Private Function GetWeightToLengthPercentile(ByVal _low As WeightToLength, ByVal _high As WeightToLength, ByVal _length As Decimal, ByVal Measurement As Decimal) As Decimal
        'Formula: X = M * (1 + L * S * Z)^(1 / L)
        '   where S and L are constants of the child for that age
        '      and M is the median or central value of the reference population for the child’s age.
        '      and X is the measurement of the child
        '      and Z is the standardized value.
        'scale the m, s and l statistics to reflect the length of the child
        Dim M As Decimal = (((_high.M - _low.M) / 100) * (((_length - _low.LengthInCms) * 100))) + _low.M
        Dim S As Decimal = (((_high.S - _low.S) / 100) * (((_length - _low.LengthInCms) * 100))) + _low.S
        Dim L As Decimal = (((_high.L - _low.L) / 100) * (((_length - _low.LengthInCms) * 100))) + _low.L

        Dim Z As Decimal = ((CType((Math.Pow(Measurement / M, L)), Decimal) - 1) / (L * S))

        Dim Percentile As Decimal = (100.0 * (1 - Me.ConvertZtoP(Z)))
        Percentile = 100 - Percentile

        Return (Percentile)
    End Function

    Private Function GetWeightToStaturePercentile(ByVal _low As WeightToStature, ByVal _high As WeightToStature, ByVal _length As Decimal, ByVal Measurement As Decimal) As Decimal
        'Formula: X = M * (1 + L * S * Z)^(1 / L)
        '   where S and L are constants of the child for that age
        '      and M is the median or central value of the reference population for the child’s age.
        '      and X is the measurement of the child
        '      and Z is the standardized value.
        'scale the m, s and l statistics to reflect the length of the child
        Dim M As Decimal = (((_high.M - _low.M) / 100) * (((_length - _low.LengthInCms) * 100))) + _low.M
        Dim S As Decimal = (((_high.S - _low.S) / 100) * (((_length - _low.LengthInCms) * 100))) + _low.S
        Dim L As Decimal = (((_high.L - _low.L) / 100) * (((_length - _low.LengthInCms) * 100))) + _low.L

        Dim Z As Decimal = ((CType((Math.Pow(Measurement / M, L)), Decimal) - 1) / (L * S))

        Dim Percentile As Decimal = (100.0 * (1 - Me.ConvertZtoP(Z)))
        Percentile = 100 - Percentile

        Return (Percentile)
    End Function


    Private Function GetWHOWeightToAgePercentile(ByVal _low As WHOWeightToAge, ByVal _high As WHOWeightToAge, ByVal _age As Decimal, ByVal Measurement As Decimal) As Decimal
        'Formula: X = M * (1 + L * S * Z)^(1 / L)
        '   where S and L are constants of the child for that age
        '      and M is the median or central value of the reference population for the child’s age.
        '      and X is the measurement of the child
        '      and Z is the standardized value.
        'scale the m, s and l statistics to reflect the age of the child
        Dim M As Decimal = (((_high.M - _low.M) / 100) * (((_age - _low.AgeInMonths) * 100))) + _low.M
        Dim S As Decimal = (((_high.S - _low.S) / 100) * (((_age - _low.AgeInMonths) * 100))) + _low.S
        Dim L As Decimal = (((_high.L - _low.L) / 100) * (((_age - _low.AgeInMonths) * 100))) + _low.L

        Dim Z As Decimal = ((CType((Math.Pow(Measurement / M, L)), Decimal) - 1) / (L * S))

        Dim Percentile As Decimal = (100.0 * (1 - Me.ConvertZtoP(Z)))
        Percentile = 100 - Percentile

        Return (Percentile)
    End Function

    Private Function GetWHOLengthToAgePercentile(ByVal _low As WHOLengthToAge, ByVal _high As WHOLengthToAge, ByVal _age As Decimal, ByVal Measurement As Decimal) As Decimal
        'Formula: X = M * (1 + L * S * Z)^(1 / L)
        '   where S and L are constants of the child for that age
        '      and M is the median or central value of the reference population for the child’s age.
        '      and X is the measurement of the child
        '      and Z is the standardized value.
        'scale the m, s and l statistics to reflect the age of the child
        Dim M As Decimal = (((_high.M - _low.M) / 100) * (((_age - _low.AgeInMonths) * 100))) + _low.M
        Dim S As Decimal = (((_high.S - _low.S) / 100) * (((_age - _low.AgeInMonths) * 100))) + _low.S
        Dim L As Decimal = (((_high.L - _low.L) / 100) * (((_age - _low.AgeInMonths) * 100))) + _low.L

        Dim Z As Decimal = ((CType((Math.Pow(Measurement / M, L)), Decimal) - 1) / (L * S))

        Dim Percentile As Decimal = (100.0 * (1 - Me.ConvertZtoP(Z)))
        Percentile = 100 - Percentile

        Return (Percentile)
    End Function

    Private Function GetWHOHCToAgePercentile(ByVal _low As WHOHCToAge, ByVal _high As WHOHCToAge, ByVal _age As Decimal, ByVal Measurement As Decimal) As Decimal
        'Formula: X = M * (1 + L * S * Z)^(1 / L)
        '   where S and L are constants of the child for that age
        '      and M is the median or central value of the reference population for the child’s age.
        '      and X is the measurement of the child
        '      and Z is the standardized value.
        'scale the m, s and l statistics to reflect the age of the child
        Dim M As Decimal = (((_high.M - _low.M) / 100) * (((_age - _low.AgeInMonths) * 100))) + _low.M
        Dim S As Decimal = (((_high.S - _low.S) / 100) * (((_age - _low.AgeInMonths) * 100))) + _low.S
        Dim L As Decimal = (((_high.L - _low.L) / 100) * (((_age - _low.AgeInMonths) * 100))) + _low.L

        Dim Z As Decimal = ((CType((Math.Pow(Measurement / M, L)), Decimal) - 1) / (L * S))

        Dim Percentile As Decimal = (100.0 * (1 - Me.ConvertZtoP(Z)))
        Percentile = 100 - Percentile

        Return (Percentile)
    End Function

    ''' <summary>
    ''' Dividing by 50 while multiplying by 100 doubles the factor, so the values reach the high
    ''' row 0.5 cm above the low row, not 1 cm. With rows at 60.0 and 60.5 cm and a length of
    ''' 60.25, the factor is 0.25 * 100 / 50 = 0.5, the midpoint.
    ''' </summary>
    Private Function GetWHOWeightToLengthPercentile(ByVal _low As WHOWeightToLength, ByVal _high As WHOWeightToLength, ByVal _length As Decimal, ByVal Measurement As Decimal) As Decimal
        'Formula: X = M * (1 + L * S * Z)^(1 / L)
        '   where S and L are constants of the child for that age
        '      and M is the median or central value of the reference population for the child’s age.
        '      and X is the measurement of the child
        '      and Z is the standardized value.
        'scale the m, s and l statistics to reflect the length of the child, using a divider of 50.

        Dim M As Decimal = (((_high.M - _low.M) / 50D) * (((_length - _low.LengthInCms) * 100))) + _low.M
        Dim S As Decimal = (((_high.S - _low.S) / 50D) * (((_length - _low.LengthInCms) * 100))) + _low.S
        Dim L As Decimal = (((_high.L - _low.L) / 50D) * (((_length - _low.LengthInCms) * 100))) + _low.L

        Dim Z As Decimal = ((CType((Math.Pow(Measurement / M, L)), Decimal) - 1) / (L * S))

        Dim Percentile As Decimal = (100.0 * (1 - Me.ConvertZtoP(Z)))
        Percentile = 100 - Percentile

        Return (Percentile)
    End Function

    ''' <summary>
    ''' Despite the word "table", no table is read: this approximates the standard normal
    ''' cumulative probability for |Z| with a fixed polynomial in T. At Z = 0, T is 1, the
    ''' bracket sums to 1.2533141, and 1 - 0.3989423 * 1.2533141 gives 0.5.
    ''' </summary>
    Private Function ConvertZtoP(ByVal Z As Decimal) As Decimal
        'applies a look up table to convert z-scores to probabilities.
        Dim ZAbs As Decimal = 0
        Dim T As Decimal = 0
        Dim F As Decimal = 0

        ZAbs = Math.Abs(Z)
        T = 1 / (1 + 0.2316419D * ZAbs)
        F = 1 - 1 / CDec(Math.Sqrt(2 * CType(Math.PI.ToString, Decimal))) * CDec(Math.Exp(-ZAbs * ZAbs / 2)) *
         (0.31938153D * T +
         -0.356563782D * T * T +
         1.781477937D * CDec(Math.Pow(T, 3)) +
         -1.821255978D * CDec(Math.Pow(T, 4)) +
         1.330274429D * CDec(Math.Pow(T, 5)))

        ' The polynomial only covers |Z|. A negative Z takes the mirror value 1 - F, so Z = -1
        ' gives about 0.1587 where Z = 1 gives about 0.8413.
        If (Z < 0) Then
            Return (1 - F)
        Else
            Return (F)
        End If

    End Function


#End Region

    ''' <summary>
    ''' Goes through the Child getter, so it throws when neither ChildID nor the child is set.
    ''' </summary>
    Protected Overrides Function GetDateOfBirth() As Date
        Return (Me.Child.DateOfBirth)
    End Function

#Region "Statistics precalculations"
    ''' <summary>
    ''' A zero age stays 0, and any other age is moved up half a month, so 3 gives 3.5.
    ''' </summary>
    Private Function GetGrowthStatisticAgeInMonths(ByVal ageInMonths As Decimal) As Decimal
        If ageInMonths = 0 Then
            Return (0)
        Else
            Return (ageInMonths + 0.5D)
        End If
    End Function

#End Region

#Region "Preterm age adjustment"
    ''' <summary>
    ''' Reading this replaces Me.Age with the age at MeasurementDate. It is True only under 24
    ''' months, with a recorded gestation above 0 that is at or below the configured preterm
    ''' cutoff, the cutoff itself included.
    ''' </summary>
    Public ReadOnly Property IsPreTermAgeAdjusted() As Boolean
        Get 'will either adjust the child's age based on gestation or not 
            Me.Age = New Age(Me.Child.DateOfBirth, Me.MeasurementDate)
            'only apply pre-term adjustments to children under the age of 24 months.
            If Me.Age.AgeInMonths < 24 AndAlso Me.Child.WeeksOfGestation > 0 AndAlso Me.Child.WeeksOfGestation <= SystemConfiguration.Current.WeeksGestationPreTermCutoff Then

                'The correction to the child's age will end after the return of the first clinic visit occurring after 2 years of age or the date the child attains the completed chronological age of 24 months. Therefore, the pre-term child’s age will be corrected for gestation until this point.
                Return (True)
            Else
                Return (False)
            End If
        End Get
    End Property

    ''' <summary>
    ''' Calling IsPreTermAgeAdjusted first refreshes Me.Age, so the AgeInWeeks check below uses
    ''' the age at MeasurementDate. The result is False only for an adjusted child whose age in
    ''' weeks is below full-term weeks minus gestation weeks.
    ''' </summary>
    Public ReadOnly Property IsValidAfterPreTermAgeAdjusted() As Boolean
        Get  ' will determine if the child's pre-term correction has exceeded the weeks of gestation measured.
            Dim IsValid As Boolean = True
            If IsPreTermAgeAdjusted Then
                If Child.WeeksOfGestation > 0 Then
                    ' If full term were set to 40 and gestation were 32, the cutoff is 8
                    ' weeks, so a 6-week-old reads False and a 9-week-old reads True.
                    Dim WeeksGestationCutOff = SystemConfiguration.Current.WeeksGestationFullTerm - Child.WeeksOfGestation
                    If Age.AgeInWeeks >= WeeksGestationCutOff Then
                        IsValid = True
                    Else
                        IsValid = False
                    End If
                Else
                    IsValid = True
                End If

            Else
                IsValid = True
            End If

            Return (IsValid)

        End Get
    End Property

    ''' <summary>
    ''' Returns age in months for table lookup, with the gestation correction applied only while
    ''' the real age is under 24 months. A result that is zero or negative in days gives 0.
    ''' </summary>
    Private Function GetPreTermAdjustedAge(ByVal ActualAge As Age) As Decimal
        'adjust age for a preterm child, i.e., a child born before the 37th week of gestation.
        Dim _AdjustedAge As Decimal
        Dim _WeeksGestationCutOff As Integer
        ' The cutoff stays 0 unless a gestation is recorded and is at or below the configured
        ' preterm cutoff. With a 0 cutoff the age below is simply counted from the birth date.
        If Me.Child.WeeksOfGestation <> Nothing AndAlso Me.Child.WeeksOfGestation <= SystemConfiguration.Current.WeeksGestationPreTermCutoff Then
            _WeeksGestationCutOff = SystemConfiguration.Current.WeeksGestationFullTerm - Me.Child.WeeksOfGestation
        End If

        'only apply pre-term adjustments to children under the age of 24 months.
        If ActualAge.AgeInMonths < 24 Then

            'The correction to the child's age will end after the return of the first clinic visit occurring after 2 years of age or the date the child attains the completed chronological age of 24 months. Therefore, the pre-term child’s age will be corrected for gestation until this point.
            If ActualAge.AgeInWeeks >= _WeeksGestationCutOff Then
                ' Days are counted from the birth date moved forward by the cutoff weeks, and
                ' DateDiff gives a whole day count. If full term were set to 40 and gestation
                ' were 32, the cutoff is 8 weeks (56 days), so a measurement 100 days after
                ' birth gives 44 days.
                _AdjustedAge = DateDiff(DateInterval.Day, Me.Child.DateOfBirth.AddDays(_WeeksGestationCutOff * 7), Me.MeasurementDate)
            Else
                ' A preterm child still inside the correction span is treated as age 0 for the
                ' tables.
                _AdjustedAge = 0
            End If

        Else
            ' From 24 real months no correction applies, so this can exceed 24 months.
            ' StatureToAgePercentile has a separate window for that range.
            _AdjustedAge = DateDiff(DateInterval.Day, Me.Child.DateOfBirth, Me.MeasurementDate)
        End If

        If _AdjustedAge > 0 Then
            Dim _numAfterDecimal As Decimal = Math.Round(_AdjustedAge - Int(_AdjustedAge), 3)
            If _numAfterDecimal <= 0.5D Then
                ' Days to months at 30.43 days per month: 44 days gives 44 / 30.43 = 1.4459
                ' months.
                Return (_AdjustedAge / 30.43D)
            Else
                Return (New Decimal(CType(_AdjustedAge, Integer)) + (1D / 30.43D))
            End If
        Else
            Return (0)
        End If

    End Function
#End Region
#End Region


#Region "Audit Information"
    ''' <summary>
    ''' Each call goes to the certification data service with this contact's ID. Nothing is
    ''' cached here.
    ''' </summary>
    Public Function GetChildAnthropometricAuditFields() As Tuple(Of Date, String)
        Return DataServicesFactory.GetCertificationDataService().GetChildAnthopometricAuditDetails(Me.ID)
    End Function
#End Region

End Class
