' Models one line of an EBT redemption transaction: requested and paid amounts and quantities,
' exchange size, benefit unit text, and links to a UPC and a benefit food subcategory. The UPC and
' subcategory objects load lazily from their IDs and are cached. Setting an ID clears the matching
' cache and setting an object updates the ID, so the ID and the cached object stay in step from
' either side. The UPC text properties are read from the cached UPC model and then cached again in
' their own fields.
Imports System.Runtime.Serialization

Partial Public Class EBTRedemptionTransactionDetail
	Inherits ModelBase

	''' <summary>
	''' Starts the benefit unit description as an empty string, so readers of a new detail get an
	''' empty string rather than Nothing.
	''' </summary>
	Public Sub New()
		BenefitUnitDescription = ""
	End Sub

	Private _EBTRedemptionTransactionID As Integer
	<DataMember()>
	Public Property EBTRedemptionTransactionID As Integer
		Get
			Return _EBTRedemptionTransactionID
		End Get
		Set(value As Integer)
			_EBTRedemptionTransactionID = value
		End Set
	End Property

	Private _RequestedFoodSubcategoryID As Integer
	<DataMember()>
	Public Property RequestedFoodSubcategoryID As Integer
		Get
			Return _RequestedFoodSubcategoryID
		End Get
		Set(value As Integer)
			_RequestedFoodSubcategoryID = value
		End Set
	End Property

	Private _RequestedPurchaseAmount As Decimal
	<DataMember()>
	Public Property RequestedPurchaseAmount As Decimal
		Get
			Return _RequestedPurchaseAmount
		End Get
		Set(value As Decimal)
			_RequestedPurchaseAmount = value
		End Set
	End Property

	Private _RequestedQuantity As Decimal
	<DataMember()>
	Public Property RequestedQuantity As Decimal
		Get
			Return _RequestedQuantity
		End Get
		Set(value As Decimal)
			_RequestedQuantity = value
		End Set
	End Property

	Private _ExchangeSize As Decimal
	<DataMember()>
	Public Property ExchangeSize As Decimal
		Get
			Return _ExchangeSize
		End Get
		Set(value As Decimal)
			_ExchangeSize = value
		End Set
	End Property

	Private _BenefitUnitDescription As String
	<DataMember()>
	Public Property BenefitUnitDescription As String
		Get
			Return _BenefitUnitDescription
		End Get
		Set(value As String)
			_BenefitUnitDescription = value
		End Set
	End Property

	Private _PaidAmount As Decimal
	<DataMember()>
	Public Property PaidAmount As Decimal
		Get
			Return _PaidAmount
		End Get
		Set(value As Decimal)
			_PaidAmount = value
		End Set
	End Property

	Private _PaidQuantity As Decimal
	<DataMember()>
	Public Property PaidQuantity As Decimal
		Get
			Return _PaidQuantity
		End Get
		Set(value As Decimal)
			_PaidQuantity = value
		End Set
	End Property

	Private m_UpcID As Integer
	<DataMember()>
	Public Property UPCID As Integer
		Get
			Return m_UpcID
		End Get
		Set(value As Integer)
			' The cached model, text, code and description are reset so the next reads load the
			' UPC for the new ID.
			m_UpcID = value
			m_UPCModel = Nothing
			m_UPC = Nothing
			m_UPCCode = Nothing
			m_UPCDescription = Nothing
		End Set
	End Property

	Private m_BenefitFoodSubcategoryID As Integer
	<DataMember()>
	Public Property BenefitFoodSubcategoryID As Integer
		Get
			Return m_BenefitFoodSubcategoryID
		End Get
		Set(value As Integer)
			m_BenefitFoodSubcategoryID = value
			m_BenefitFoodSubcategory = Nothing
		End Set
	End Property

	Private m_BenefitFoodSubcategory As FoodSubcategory
	Public Property BenefitFoodSubcategory As FoodSubcategory
		Get
			' Loads only for IDs above 0; with ID 0 it returns Nothing every time. A Nothing
			' result from the lookup is not cached, so the lookup repeats on later reads.
			If m_BenefitFoodSubcategory Is Nothing And BenefitFoodSubcategoryID > 0 Then
				m_BenefitFoodSubcategory = FoodSubcategory.GetFoodSubcategory(BenefitFoodSubcategoryID)
			End If
			Return m_BenefitFoodSubcategory
		End Get
		Set(value As FoodSubcategory)
			m_BenefitFoodSubcategory = value
			' Assigning Nothing sets the ID to 0, so the getter will not reload an object
			' afterwards.
			m_BenefitFoodSubcategoryID = If(value IsNot Nothing, value.ID, 0)
		End Set
	End Property

	Private m_UPCModel As UPC
	<DataMember()>
	Public Property UPCModel As UPC
		Get
			' Looks up the UPC for the current UPCID whenever the cache is empty, with no guard
			' for UPCID 0, unlike the text properties below.
			If m_UPCModel Is Nothing Then m_UPCModel = Tormevo.Model.UPC.GetUpc(UPCID, Nothing)
			Return m_UPCModel
		End Get
		Set(value As UPC)
			' Clears the cached text, code and description so they are taken from the new model.
			' Assigning Nothing leaves UPCID unchanged.
			m_UPCModel = value
			m_UPC = Nothing
			m_UPCCode = Nothing
			m_UPCDescription = Nothing
			If m_UPCModel IsNot Nothing Then
				m_UpcID = m_UPCModel.ID
			End If
		End Set
	End Property

	Private m_UPC As String
	ReadOnly Property UPC As String
		Get
			' Fills from the model's Description, not its Code, and only when UPCID is above 0;
			' with UPCID 0 it returns the cached value, which is Nothing for a new object. A
			' missing model caches an empty string, which IsNullOrEmpty treats as unset, so the
			' lookup repeats on the next read.
			If String.IsNullOrEmpty(m_UPC) And UPCID > 0 Then
				m_UPC = If(UPCModel IsNot Nothing, UPCModel.Description, String.Empty)
			End If
			Return m_UPC
		End Get
	End Property

	Private m_UPCCode As String
	ReadOnly Property UPCCode As String
		Get
			' Follows the same rule, taking the model's Code.
			If String.IsNullOrEmpty(m_UPCCode) And UPCID > 0 Then
				m_UPCCode = If(UPCModel IsNot Nothing, UPCModel.Code, String.Empty)
			End If
			Return m_UPCCode
		End Get
	End Property

	Private m_UPCDescription As String
	ReadOnly Property UPCDescription As String
		Get
			If String.IsNullOrEmpty(m_UPCDescription) And UPCID > 0 Then
				m_UPCDescription = If(UPCModel IsNot Nothing, UPCModel.Description, String.Empty)
			End If
			Return m_UPCDescription
		End Get
	End Property

	''' <summary>
	''' The start date is nullable but the end date is required; both go to the data service as
	''' given.
	''' </summary>
	Public Shared Function GetEBTTransactionDetailsByPaidDate(startdate As Nullable(Of DateTime),
																	enddate As DateTime) As List(Of EBTRedemptionTransactionDetail)
		Dim ds As IFoodDataService = DataServicesFactory.GetFoodDataService()
		Return ds.GetEBTTransactionDetailsByPaidDate(startdate, enddate)
	End Function

	Public Shared Function GetEBTRedemptionTransactionDetail(EBTRedemptionTransactionDetailID As Integer) As EBTRedemptionTransactionDetail
		Dim ebtds As IFoodDataService = DataServicesFactory.GetFoodDataService()
		Return ebtds.GetEBTRedemptionTransactionDetail(EBTRedemptionTransactionDetailID)
	End Function

End Class
