' Carries a vendor ID, an EBT operational flag and a nullable activation date for one vendor. The
' shared function hands a whole list of these to the food data service in one call and returns its
' Boolean and string pair unchanged.
Imports System.Runtime.Serialization

Partial Public Class VendorEBTOperationalActivation
	Inherits ModelBase
	''' <summary>
	''' An explicit empty constructor that sets no fields, so a new instance has ID 0, flag False
	''' and date Nothing.
	''' </summary>
	Public Sub New()
	End Sub

	Private _VendorID As Integer
	<DataMember()>
	Public Property VendorID() As Integer
		Get
			Return _VendorID
		End Get
		Set(ByVal value As Integer)
			_VendorID = value
		End Set
	End Property

	Private _IsEBTOperational As Boolean
	<DataMember()>
	Public Property IsEBTOperational() As Boolean
		Get
			Return _IsEBTOperational
		End Get
		Set(ByVal value As Boolean)
			_IsEBTOperational = value
		End Set
	End Property

	Private _ActivationDate As DateTime?
	<DataMember()>
	Public Property ActivationDate() As DateTime?
		Get
			Return _ActivationDate
		End Get
		Set(ByVal value As DateTime?)
			_ActivationDate = value
		End Set
	End Property

	Public Shared Function WICVendorOperationalActivationTransaction(WICVendorOperationalActivationList As List(Of VendorEBTOperationalActivation)) As Tuple(Of Boolean, String)
		Dim ds As IFoodDataService = DataServicesFactory.GetFoodDataService()
		Return ds.WICVendorOperationalActivationTransaction(WICVendorOperationalActivationList)
	End Function
End Class
