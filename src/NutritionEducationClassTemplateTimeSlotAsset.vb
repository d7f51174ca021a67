' Links a nutrition education class template time slot to an asset. Both links are kept as an ID
' plus an optional object, and assigning an object also writes its ID into the matching backing
' field.
Imports System.Runtime.Serialization

<DataContract()>
Public Class NutritionEducationClassTemplateTimeSlotAsset
	Inherits ModelBase
#Region "Properties"
	Private m_NutritionEducationClassTemplateTimeSlotID As Integer
	<DataMember()>
	Public Property NutritionEducationClassTemplateTimeSlotID() As Integer
		Get
			Return m_NutritionEducationClassTemplateTimeSlotID
		End Get
		Set(ByVal value As Integer)
			m_NutritionEducationClassTemplateTimeSlotID = value
		End Set
	End Property

	Private m_AssetID As Integer
	<DataMember()>
	Public Property AssetID() As Integer
		Get
			Return m_AssetID
		End Get
		Set(ByVal value As Integer)
			m_AssetID = value
		End Set
	End Property

	Private m_TimeSlot As NutritionEducationClassTemplateTimeSlot

	Public Property TimeSlot() As NutritionEducationClassTemplateTimeSlot
		Get
			Return Me.m_TimeSlot
		End Get
		Set(ByVal value As NutritionEducationClassTemplateTimeSlot)
			' Setting a time slot copies its ID into the backing ID field. Setting Nothing keeps
			' the previous ID, and nothing lazy-loads the slot from its ID.
			m_TimeSlot = value

			If Me.m_TimeSlot IsNot Nothing Then
				Me.m_NutritionEducationClassTemplateTimeSlotID = Me.m_TimeSlot.ID
			End If
		End Set
	End Property
	Private m_Asset As Asset
	''' <summary>
	''' Reference to the associated <see cref="Asset">Asset</see>, lazy-loaded.
	''' </summary>
	Public Property Asset() As Asset
		Get
			' The asset is fetched through AppointmentModule only for a positive ID with nothing
			' cached. An ID of 0 returns Nothing unless an asset was assigned.
			If Me.m_Asset Is Nothing AndAlso Me.m_AssetID > 0 Then
				Me.m_Asset = AppointmentModule.GetAsset(Me.m_AssetID)
			End If

			Return Me.m_Asset
		End Get
		Set(ByVal value As Asset)
			Me.m_Asset = value

			If Me.m_Asset IsNot Nothing Then
				' The ID is written to the field rather than the property, which gives the same
				' stored result.
				Me.m_AssetID = Me.m_Asset.ID
			End If
		End Set
	End Property
#End Region

End Class
