' Models one auto-benefits batch issuance record, which ties an individual to an issuance
' frequency ID and tracks whether it has been issued. The two-argument constructor fills every
' audit field from the logged-in user and the current time and starts the record as not issued;
' the parameterless one sets none of these. A whole list of records is persisted in a single call
' through the food data service.
Imports System.ComponentModel.DataAnnotations
Imports System.Runtime.Serialization

<DataContract()>
Partial Public Class AutoBenefitsBatchIssuance
	Inherits ModelBase

#Region "Model Properties"
	Private m_IndividualID As Integer
	<DataMember()>
	Public Property IndividualID As Integer
		Get
			Return m_IndividualID
		End Get
		Set(value As Integer)
			m_IndividualID = value
		End Set
	End Property

	Private m_ctIssuanceFrequencyID As Integer
	<DataMember()>
	Public Property ctIssuanceFrequencyID As Integer
		Get
			Return m_ctIssuanceFrequencyID
		End Get
		Set(value As Integer)
			m_ctIssuanceFrequencyID = value
		End Set
	End Property

	Private m_IsIssued As Boolean
	<DataMember()>
	Public Property IsIssued As Boolean
		Get
			Return m_IsIssued
		End Get
		Set(value As Boolean)
			m_IsIssued = value
		End Set
	End Property

#End Region


#Region "Constructors"
	Public Sub New()
		MyBase.New()
	End Sub

	Public Sub New(individualID As Integer, ctFrequencyID As Integer)
		Me.IndividualID = individualID
		Me.ctIssuanceFrequencyID = ctFrequencyID
		Me.CreatedByAppUserID = AppUser.LoggedInUserID
		' Date.Now is read here and again for the last-modified stamp, so the two times can differ
		' by a few ticks.
		Me.CreatedDate = Date.Now
		Me.LastModifiedByAppUserID = AppUser.LoggedInUserID
		Me.LastModifiedDate = Date.Now
		Me.CreatedByUser = AppUser.LoggedInUser
		Me.CreatedByAppUser = AppUser.LoggedInUser
		Me.LastModifiedByAppUser = AppUser.LoggedInUser
		Me.LastModifiedByUser = AppUser.LoggedInUser
		Me.IsIssued = False
	End Sub
#End Region

#Region "Calls Methods"
	''' <summary>
	''' Passes the whole list to the food data service in one call and returns the service's success
	''' flag as given.
	''' </summary>
	Public Shared Function SaveAutoBenefitsBatchIssuances(issuances As List(Of AutoBenefitsBatchIssuance)) As Boolean
		Dim success As Boolean = False
		success = DataServicesFactory.GetFoodDataService().SaveAutoBenefitsBatchIssuances(issuances)
		Return success
	End Function
#End Region

End Class
