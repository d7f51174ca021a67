' Links a nutrition education class to an asset and to the master calendar day asset it occupies.
' The Asset and MasterCalendarDayAsset objects are fetched from the appointment data service the
' first time they are read, then reused.
Imports System.Runtime.Serialization

<DataContract()>
Public Class NutritionEducationClassAsset
	Inherits ModelBase
#Region "Properties"

	<DataMember()>
	Public Property NutritionEducationClassID As Integer
	<DataMember()>
	Public Property AssetID As Integer
	<DataMember()>
	Public Property MasterCalendarDayAssetID As Integer

	Private m_Asset As Asset

	Private m_MasterCalendarDayAsset As MasterCalendarDayAsset
	''' <summary>
	''' MasterCalendarDayAsset in todays master calendar day
	''' </summary>
	''' <value></value>
	Public Property MasterCalendarDayAsset() As MasterCalendarDayAsset
		Get
			' Loads only when nothing is cached and the ID is positive. With an ID of 0 or less,
			' the property returns whatever was set, possibly Nothing.
			If m_MasterCalendarDayAsset Is Nothing AndAlso MasterCalendarDayAssetID > 0 Then m_MasterCalendarDayAsset = DataServicesFactory.GetAppointmentDataService().GetMasterCalendarDayAssetbyID(MasterCalendarDayAssetID)
			Return m_MasterCalendarDayAsset
		End Get
		Set(ByVal value As MasterCalendarDayAsset)
			m_MasterCalendarDayAsset = value
		End Set
	End Property
	''' <summary>
	''' Reference to the associated <see cref="Asset">Asset</see>, lazy-loaded.
	''' </summary>
	Public Property Asset() As Asset
		Get
			' An AssetID of 0 skips the lookup. A nonzero ID loads once and then keeps the cached
			' object, even if AssetID changes afterwards.
			If (AssetID <> 0) Then

				If (m_Asset Is Nothing) Then

					m_Asset = DataServicesFactory.GetAppointmentDataService().GetAssetByID(AssetID)

				End If

			End If


			Return m_Asset
		End Get
		Set(ByVal value As Asset)
			m_Asset = value

			' Assigning an asset also copies its ID into AssetID. Assigning Nothing clears the
			' object but leaves AssetID unchanged.
			If (m_Asset IsNot Nothing) Then

				AssetID = m_Asset.ID

			End If
		End Set
	End Property
#End Region
End Class
