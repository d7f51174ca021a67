' Per-clinic settings plus a shared, lazily loaded instance for the current clinic, compiled only
' when SILVERLIGHT is not defined. Current calls Load on first access, which reads the Cache entry
' keyed by Clinic.Current.ID. Current reloads only while m_Current is Nothing, so after the
' current clinic changes, LoadConfigurationForCurrentClinic must be called to replace the stale
' instance.
#If Not SILVERLIGHT Then
Imports System.Runtime.Serialization
Imports System.Security.Cryptography

<Serializable()>
<DataContract()>
Partial Public Class ClinicConfiguration
		Inherits ModelBase

#Region "Properties"

	Public Shared ReadOnly Property Current As ClinicConfiguration
		Get
			' If no clinic is current, or the cache has no entry, m_Current stays Nothing and
			' every later access retries the load.
			If m_Current Is Nothing Then
				Load()
			End If
			Return m_Current
		End Get
	End Property

	'Private so that it cannot be set outside of this class.
	Private Shared m_Current As ClinicConfiguration

	<DataMember()>
	Public Property ClinicID As Integer
		Get
			Return m_ClinicID
		End Get
		Set(value As Integer)
			m_ClinicID = value
		End Set
	End Property
	' Default value for ClinicID is Nothing 
	Private m_ClinicID As Integer

	<DataMember()>
	Public Property lkLanguageReadID As Integer
		Get
			Return m_lkLanguageReadID
		End Get
		Set(value As Integer)
			m_lkLanguageReadID = value
		End Set
	End Property
	Private m_lkLanguageReadID As Integer

	<DataMember()>
	Public Property lkLanguageSpokenID As Integer
		Get
			Return m_lkLanguageSpokenID
		End Get
		Set(value As Integer)
			m_lkLanguageSpokenID = value
		End Set
	End Property
	Private m_lkLanguageSpokenID As Integer

	<DataMember()>
	Public Property OpenAccessWindowNumberOfDays As Integer?

	Private Shared Sub Load()
		m_Current = GetCurrentClinicConfiguration()
	End Sub

#If Not Silverlight Then
	Public Shared Function GetCurrentClinicConfiguration() As ClinicConfiguration
		Dim clinicConfig As ClinicConfiguration = Nothing
		' With no current clinic this returns Nothing without touching the cache.
		If Clinic.Current IsNot Nothing Then
			clinicConfig = Cache.Retrieve(Of ClinicConfiguration)(Clinic.Current.ID)
		End If
		Return clinicConfig
	End Function

	''' <summary>
	''' Reads any clinic's entry by ID without changing Current.
	''' </summary>
	Public Shared Function GetClinicConfiguration(ClinicID As Integer) As ClinicConfiguration
		Return Cache.Retrieve(Of ClinicConfiguration)(ClinicID)
	End Function

#End If

#End Region

#Region "Methods"
#If Not Silverlight Then

	Public Shared Sub LoadConfigurationForCurrentClinic()
		m_Current = GetCurrentClinicConfiguration()
	End Sub
#End If

#End Region

End Class
#End If
