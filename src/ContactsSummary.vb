' Serializable summaries of a person's contacts, where each derived type carries one area's values
' alongside the shared risk factor list. The KnownType attributes let a DataContract serializer
' send any of the four derived types wherever the base type is declared. Values are set through
' constructors, and most setters are private, so callers read them but do not change them
' afterwards. AnthroContactSummary also derives a body mass index from its length and weight.
Imports System.Runtime.Serialization

<DataContract()>
<KnownType(GetType(AnthroContactSummary))>
<KnownType(GetType(BioChemicalContactSummary))>
<KnownType(GetType(WomanHealthSummary))>
<KnownType(GetType(ChildHealthSummary))>
Public Class ContactsSummary

	''' <summary>
	''' Starts as Nothing until assigned; no empty list is created.
	''' </summary>
	Private m_RiskFactor As List(Of String)

	<DataMember()>
	Public Property RiskFactor As List(Of String)
		Get
			Return m_RiskFactor
		End Get
		Set(value As List(Of String))
			m_RiskFactor = value
		End Set
	End Property

End Class

<DataContract()>
Public Class AnthroContactSummary
	Inherits ContactsSummary

	''' <summary>
	''' The property is named Length but stores into m_Height; the constructor's Height argument
	''' fills it.
	''' </summary>
	<DataMember()>
	Public Property Length As Length
		Get
			Return m_Height
		End Get
		Private Set(value As Length)
			m_Height = value
		End Set
	End Property
	Private m_Height As Length

	<DataMember()>
	Public Property Weight As Weight
		Get
			Return m_Weight
		End Get
		Private Set(value As Weight)
			m_Weight = value
		End Set
	End Property
	Private m_Weight As Weight

	''' <summary>
	''' Recomputed from Length and Weight on every read rather than returned from m_BMI.
	''' </summary>
	Public ReadOnly Property BMI As Decimal
		Get
			Return GetBMI(Me.Length, Me.Weight)
		End Get
	End Property
	''' <summary>
	''' Filled by the constructor but not read by BMI.
	''' </summary>
	Private m_BMI As Decimal

	Public Sub New(Height As Length, Weight As Weight)
		m_Height = Height
		m_Weight = Weight
		m_BMI = GetBMI(m_Height, m_Weight)
	End Sub

	''' <summary>
	''' Converts centimetres to metres and grams to kilograms, then divides weight by height
	''' squared. For example, 110 cm and 19000 g give 19 / 1.21 = 15.70..., which rounds to 15.7.
	''' </summary>
	Public Shared Function GetBMI(height As Length, weight As Weight) As Decimal
		Dim _BMI As Decimal = 0
		' If either value is zero, returns 0 instead of dividing by zero.
		If weight.TotalWeightInGrams = 0 OrElse height.TotalCentimeters = 0 Then
			Return _BMI
		End If
		Dim heightInMetre As Decimal = height.TotalCentimeters / 100
		Dim weightInKilograms As Decimal = weight.TotalWeightInGrams / 1000
		_BMI = weightInKilograms / (heightInMetre * heightInMetre)
		' Keeps one decimal place, with halves rounded away from zero, so 15.65 becomes 15.7.
		_BMI = Math.Round(_BMI, 1, MidpointRounding.AwayFromZero)
		Return _BMI
	End Function
End Class

<DataContract()>
Public Class BioChemicalContactSummary
	Inherits ContactsSummary

	<DataMember()>
	Public Property HGB As Decimal
		Get
			Return m_HGB
		End Get
		Private Set(value As Decimal)
			m_HGB = value
		End Set
	End Property
	Private m_HGB As Decimal

	<DataMember()>
	Public Property HCT As Decimal
		Get
			Return m_HCT
		End Get
		Private Set(value As Decimal)
			m_HCT = value
		End Set
	End Property
	Private m_HCT As Decimal

	''' <summary>
	''' Unlike the lab values, the two reasons have public setters and can change after
	''' construction.
	''' </summary>
	<DataMember()>
	Public Property ExemptReason As String
		Get
			Return m_ExemptReason
		End Get
		Set(value As String)
			m_ExemptReason = value
		End Set
	End Property
	Private m_ExemptReason As String

	<DataMember()>
	Public Property DeferredReason As String
		Get
			Return m_DeferredReason
		End Get
		Set(value As String)
			m_DeferredReason = value
		End Set
	End Property
	Private m_DeferredReason As String

	<DataMember()>
	Public Property Lead As Decimal
		Get
			Return m_Lead
		End Get
		Private Set(value As Decimal)
			m_Lead = value
		End Set
	End Property
	Private m_Lead As Decimal


	''' <summary>
	''' The argument order puts lead third, after hematocrit, which differs from the property order.
	''' </summary>
	Public Sub New(hgb As Decimal, hct As Decimal, lead As Decimal, ExemptReason As String, DeferredReason As String)
		m_HGB = hgb
		m_HCT = hct
		m_ExemptReason = ExemptReason
		m_DeferredReason = DeferredReason
		m_Lead = lead
	End Sub
End Class

<DataContract()>
Public Class WomanHealthSummary
	Inherits ContactsSummary

	''' <summary>
	''' Nullable, so an unknown date stays Nothing instead of becoming a default date.
	''' </summary>
	<DataMember()>
	Public Property LatestEDD As Date?
		Get
			Return m_LatestEDD
		End Get
		Private Set(value As Date?)
			m_LatestEDD = value
		End Set
	End Property
	Private m_LatestEDD As Date?

	<DataMember()>
	Public Property DeliveryDate As Date?
		Get
			Return m_DeliveryDate
		End Get
		Private Set(value As Date?)
			m_DeliveryDate = value
		End Set
	End Property
	Private m_DeliveryDate As Date?

	<DataMember()>
	Public Property ProofOfPregnancy As String
		Get
			Return m_ProofOfPregnancy
		End Get
		Private Set(value As String)
			m_ProofOfPregnancy = value
		End Set
	End Property
	Private m_ProofOfPregnancy As String

	Public Sub New(EDD As Date?, DeliveryDate As Date?, PregnancyProof As String)
		m_LatestEDD = EDD
		m_DeliveryDate = DeliveryDate
		m_ProofOfPregnancy = PregnancyProof
	End Sub
End Class

<DataContract()>
Public Class ChildHealthSummary
	Inherits ContactsSummary

	<DataMember()>
	Public Property DeliveryDate As Date?
		Get
			Return m_DeliveryDate
		End Get
		Private Set(value As Date?)
			m_DeliveryDate = value
		End Set
	End Property
	Private m_DeliveryDate As Date?

	<DataMember()>
	Public Property BirthLength As Length
		Get
			Return m_BirthLength
		End Get
		Private Set(value As Length)
			m_BirthLength = value
		End Set
	End Property
	Private m_BirthLength As Length

	<DataMember()>
	Public Property BirthWeight As Weight
		Get
			Return m_BirthWeight
		End Get
		Private Set(value As Weight)
			m_BirthWeight = value
		End Set
	End Property
	Private m_BirthWeight As Weight

	''' <summary>
	''' Height and Weight are stored as the birth length and birth weight, exactly as given.
	''' </summary>
	Public Sub New(Height As Length, Weight As Weight, DeliveryDate As Date?)
		m_BirthLength = Height
		m_BirthWeight = Weight
		m_DeliveryDate = DeliveryDate
	End Sub
End Class
