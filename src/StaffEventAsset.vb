' Links a staff event to an asset and optionally to a master calendar day asset. It lazy-loads the
' Asset by ID and exposes that asset's name.
Imports System.Runtime.Serialization

<DataContract()>
Public Class StaffEventAsset
	Inherits ModelBase
#Region "Properties"

	<DataMember()>
	Public Property StaffEventID As Integer
	<DataMember()>
	Public Property AssetID As Integer
	<DataMember()>
	Public Property MasterCalendarDayAssetID As Integer?

	Private m_Asset As Asset
	''' <summary>
	''' Reference to the associated <see cref="Asset">Asset</see>, lazy-loaded.
	''' </summary>
	Public Property Asset() As Asset
		Get
			' Comparing an Integer with Nothing tests against 0, so an AssetID of 0 never triggers
			' a database lookup.
			If (AssetID <> Nothing) Then

				If (m_Asset Is Nothing) Then

					m_Asset = DataServicesFactory.GetAppointmentDataService().GetAssetByID(AssetID)

				End If

			End If


			Return m_Asset
		End Get
		Set(ByVal value As Asset)
			m_Asset = value

			If (m_Asset IsNot Nothing) Then

				AssetID = m_Asset.ID

			End If
		End Set
	End Property

	Public ReadOnly Property Name As String

		Get

			' Reading Asset here can trigger the lazy load. Name is Nothing when no asset
			' resolves.
			If Me.Asset IsNot Nothing Then
				Return Asset.Name
			End If
			Return Nothing

		End Get

	End Property

#End Region

End Class
