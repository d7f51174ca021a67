' Computes, for a child's measurement contact paired with an earlier one, the actual weight change
' and an expected gain taken from a per-day rate table keyed by age. Contact and the shadowing
' CurrentAnthropometricContact both read the current contact from the base class, while the
' previous contact is kept in a local field. Setting the previous contact also records in
' IsIncrementalWeightGainNegative whether weight fell. ExpectedWeightGain adds up
' GetChildAverageWeightGain's daily rates for each day after the earlier age, through the current
' age.
Imports System.Math
Imports System.Runtime.Serialization
Imports Tormevo.Framework

<DataContract()>
Partial Public Class ChildAnthropometricContactHistoryItem
	Inherits AnthropometricContactHistoryItem

#Region "Constructors"

	Public Sub New(currentContact As ChildAnthropometricContact, previousContact As ChildAnthropometricContact)
		MyBase.New(currentContact, previousContact)
		' Assigns the field directly, so the setter's sign check for
		' IsIncrementalWeightGainNegative does not run during construction.
		m_PreviousChildAnthroContact = previousContact
	End Sub

	Public Sub New(currentContact As ChildAnthropometricContact)
		MyBase.New(currentContact)
	End Sub
#End Region

#Region "Properties"

	Public ReadOnly Property Contact As ChildAnthropometricContact
		Get
			' MyBase reads the inherited member rather than the shadowing property below, which
			' would otherwise call back into this one endlessly; the cast throws if the base holds
			' another contact type.
			Return DirectCast(MyBase.CurrentAnthropometricContact, ChildAnthropometricContact)
		End Get
	End Property

	Protected ReadOnly Property CurrentAnthropometricContact As ChildAnthropometricContact
		Get
			Return Contact
		End Get
	End Property

	Private m_PreviousChildAnthroContact As ChildAnthropometricContact
	<DataMember()>
	Public Overloads Property PreviousChildAnthropometricContact As ChildAnthropometricContact
		Get
			Return m_PreviousChildAnthroContact
		End Get
		Set(value As ChildAnthropometricContact)
			m_PreviousChildAnthroContact = value
			' Is this an incremental weight gain, i.e. did we gain weight?
			If Not m_PreviousChildAnthroContact Is Nothing AndAlso Not m_PreviousChildAnthroContact.Weight Is Nothing Then
				Dim GrossWeightChange As Decimal = CurrentAnthropometricContact.Weight.TotalWeightInGrams - m_PreviousChildAnthroContact.Weight.TotalWeightInGrams
				' For example, 4200 g now and 4350 g before gives -150, so the flag becomes True;
				' an unchanged weight gives False.
				IsIncrementalWeightGainNegative = (GrossWeightChange < 0)
			End If
		End Set
	End Property

	Public ReadOnly Property ActualWeightGain As Weight
		Get
			' Stays 0 when there is no earlier weight, so a first contact reports zero gain.
			Dim _WeightChange As Decimal = 0
			If Not PreviousChildAnthropometricContact Is Nothing AndAlso Not PreviousChildAnthropometricContact.Weight Is Nothing Then
				_WeightChange = CurrentAnthropometricContact.Weight.TotalWeightInGrams - PreviousChildAnthropometricContact.Weight.TotalWeightInGrams
			End If
			' CInt rounds any fractional grams to the nearest whole number, with ties going to the
			' even number.
			Return New Weight(MeasurementType.Actual, CInt(_WeightChange))
		End Get
	End Property

	Public ReadOnly Property ExpectedWeightGain As Weight
		Get
			Dim EstimatedTotalWeightGain As Decimal = 0
			If Not PreviousChildAnthropometricContact Is Nothing Then
				EstimatedTotalWeightGain = GetExpectedWeightGain(CurrentAnthropometricContact.AgeAtMeasurementInDays, _
														  PreviousChildAnthropometricContact.AgeAtMeasurementInDays)
			End If
			Return New Weight(MeasurementType.Actual, EstimatedTotalWeightGain)
		End Get
	End Property

	Private Function GetExpectedWeightGain(CurrentContactAgeInDays As Long, HistoryContactAgeInDays As Long) As Decimal
		Dim TotalWeightGain As Decimal = 0
		' Starts on the day after the earlier contact so that day is not counted twice; if the
		' current age is not greater, the loop does not run and the result is 0.
		For ChildAgeInDaysBetweenHistoryAndCurrentContact As Long = HistoryContactAgeInDays + 1 To CurrentContactAgeInDays
			' Passing Nothing to the Boolean flags makes them False, so only the per-day rate is
			' chosen. For example, ages 28 to 32 add 18+18 for days 29-30 and 25+25 for days
			' 31-32, giving 86 g.
			TotalWeightGain += GetChildAverageWeightGain(ChildAgeInDaysBetweenHistoryAndCurrentContact, True, False, Nothing, Nothing)
		Next
		Return TotalWeightGain
	End Function

	Private Function GetChildAverageWeightGain(childAgeInDays As Long, getForPerDay As Boolean, getForPerWeek As Boolean, getForPerMonth As Boolean, getForPerSixMonths As Boolean) As Decimal
		Dim WeightGain As Decimal
		' Cases are checked from the oldest band down, so the first bound the age exceeds wins;
		' ages of 0 or less match no case and return 0.
		Select Case childAgeInDays
			Case Is > 360
				' Only the two oldest bands have a six-month rate; in younger bands that flag on
				' its own yields 0.
				If getForPerSixMonths Then
					WeightGain = 450
				ElseIf getForPerMonth Then
					WeightGain = 80
				ElseIf getForPerWeek Then
					WeightGain = 17.5D
				ElseIf getForPerDay Then
					WeightGain = 2.5D
				End If
			Case Is > 180
				If getForPerSixMonths Then
					WeightGain = 1620
				ElseIf getForPerMonth Then
					WeightGain = 270
				ElseIf getForPerWeek Then
					WeightGain = 63
				ElseIf getForPerDay Then
					WeightGain = 9
				End If
			Case Is > 150
				If getForPerMonth Then
					WeightGain = 360
				ElseIf getForPerWeek Then
					WeightGain = 84
				ElseIf getForPerDay Then
					WeightGain = 12
				End If
			Case Is > 120
				If getForPerMonth Then
					WeightGain = 420
				ElseIf getForPerWeek Then
					WeightGain = 98
				ElseIf getForPerDay Then
					WeightGain = 14
				End If
			Case Is > 90
				If getForPerMonth Then
					WeightGain = 480
				ElseIf getForPerWeek Then
					WeightGain = 112
				ElseIf getForPerDay Then
					WeightGain = 16
				End If
			Case Is > 60
				If getForPerMonth Then
					WeightGain = 540
				ElseIf getForPerWeek Then
					WeightGain = 126
				ElseIf getForPerDay Then
					WeightGain = 18
				End If
			Case Is > 30
				If getForPerMonth Then
					WeightGain = 750
				ElseIf getForPerWeek Then
					WeightGain = 175
				ElseIf getForPerDay Then
					WeightGain = 25
				End If
			Case Is > 0
				If getForPerMonth Then
					WeightGain = 540
				ElseIf getForPerWeek Then
					WeightGain = 126
				ElseIf getForPerDay Then
					WeightGain = 18
				End If
		End Select
		' Zero when none of the flags is set.
		Return WeightGain
	End Function
#End Region

End Class
