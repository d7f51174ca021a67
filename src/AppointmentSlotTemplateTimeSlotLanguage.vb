' Links one template time slot to one spoken language, storing both links as integer IDs, which
' are the only serialized members. The TimeSlot and LanguageSpoken setters copy their object's ID,
' and LanguageSpoken is looked up from Configuration.Current.LanguagesSpoken on first read.
Imports System.Runtime.Serialization
Imports Tormevo.Model.Lookup

<DataContract>
Public Class AppointmentSlotTemplateTimeSlotLanguage
    Inherits ModelBase

    <DataMember>
    Public Property AppointmentSlotTemplateTimeSlotID As Integer
        Get
            Return m_AppointmentSlotTemplateTimeSlotID
        End Get
        Set(ByVal value As Integer)
            m_AppointmentSlotTemplateTimeSlotID = value
        End Set
    End Property

    <DataMember>
    Public Property lkLanguageSpokenID As Integer
        Get
            Return m_lkLanguageSpokenID
        End Get
        Set(ByVal value As Integer)
            m_lkLanguageSpokenID = value
        End Set
    End Property

    ''' <summary>
    ''' Assigning Nothing clears the object but leaves AppointmentSlotTemplateTimeSlotID at its old
    ''' value.
    ''' </summary>
    Public Property TimeSlot As AppointmentSlotTemplateTimeSlot
        Get
            Return m_AppointmentSlotTemplateTimeSlot
        End Get
        Set(ByVal value As AppointmentSlotTemplateTimeSlot)
            m_AppointmentSlotTemplateTimeSlot = value
            If m_AppointmentSlotTemplateTimeSlot IsNot Nothing Then
                m_AppointmentSlotTemplateTimeSlotID = m_AppointmentSlotTemplateTimeSlot.ID
            End If
        End Set
    End Property

    Public Property LanguageSpoken As LanguageSpoken
        Get
            ' The lookup runs only for an ID above zero with nothing cached; SingleOrDefault gives
            ' Nothing when no language matches and throws if two share the ID.
            If m_LanguageSpoken Is Nothing AndAlso lkLanguageSpokenID > 0 Then
                m_LanguageSpoken = (From _LS In Configuration.Current.LanguagesSpoken Where _LS.ID = lkLanguageSpokenID).SingleOrDefault
            End If
            Return m_LanguageSpoken
        End Get
        Set(ByVal value As LanguageSpoken)
            m_LanguageSpoken = value
            ' Setting Nothing keeps the ID, so the next read reloads it: with ID 5, set Nothing,
            ' then get returns language 5 again.
            If m_LanguageSpoken IsNot Nothing Then
                m_lkLanguageSpokenID = m_LanguageSpoken.ID
            End If
        End Set
    End Property

    Private m_AppointmentSlotTemplateTimeSlotID As Integer
    Private m_lkLanguageSpokenID As Integer
    Private m_AppointmentSlotTemplateTimeSlot As AppointmentSlotTemplateTimeSlot
    Private m_LanguageSpoken As LanguageSpoken

End Class
