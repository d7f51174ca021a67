' Shared base for appointment templates. It holds a name, a description, a clinic, an enabled flag
' and a duration-type ID, all carried by the data contract, and maps that ID to the
' AppointmentModule duration enum. The Clinic object is not a data member, so only ClinicID
' travels. The object is reloaded by ClinicID on first read, and its setter keeps the ID in step.
Imports System.Runtime.Serialization

<DataContract()>
Public MustInherit Class AppointmentTemplateBase
    Inherits ModelBase

#Region " Private properties "

    Private m_Name As String
    Private m_Description As String
    Private m_ClinicID As Integer
    Private m_AppointmentTemplateDurationTypeID As Integer
    Private m_IsEnabled As Boolean

#End Region

#Region " Public Properties "
    <DataMember()>
    Public Property Name As String
        Get
            Return m_Name
        End Get
        Set
            m_Name = Value
        End Set
    End Property

    <DataMember()>
    Public Property Description As String
        Get
            Return m_Description
        End Get
        Set
            m_Description = Value
        End Set
    End Property

    <DataMember()>
    Public Property ClinicID As Integer
        Get
            Return m_ClinicID
        End Get
        Set
            m_ClinicID = Value
        End Set
    End Property

    <DataMember()>
    Public Property AppointmentTemplateDurationTypeID As Integer
        Get
            Return m_AppointmentTemplateDurationTypeID
        End Get
        Set
            m_AppointmentTemplateDurationTypeID = Value
        End Set
    End Property

    <DataMember()>
    Public Property IsEnabled As Boolean
        Get
            Return m_IsEnabled
        End Get
        Set
            m_IsEnabled = Value
        End Set
    End Property

    ''' <summary>
    ''' Not serialized; it is derived from AppointmentTemplateDurationTypeID. IDs 1, 2 and 3 map to
    ''' Day, Week and Month. Any other ID falls out of the Select and returns the enum's default
    ''' value.
    ''' </summary>
    Public Property AppointmentTemplateDurationType As AppointmentModule.AppointmentTemplateDurationType
        Get
            Select Case AppointmentTemplateDurationTypeID
                Case 1
                    Return AppointmentModule.AppointmentTemplateDurationType.Day

                Case 2
                    Return AppointmentModule.AppointmentTemplateDurationType.Week

                Case 3
                    Return AppointmentModule.AppointmentTemplateDurationType.Month

            End Select
        End Get
        Set(value As AppointmentModule.AppointmentTemplateDurationType)
            ' Stores the enum's underlying value as the ID. The getter maps back only IDs 1 to 3.
            AppointmentTemplateDurationTypeID = value
        End Set
    End Property

    Private m_Clinic As Clinic
    Public Property Clinic As Clinic
        Get
            ' Lazy load: the clinic is fetched once while ClinicID is positive. Later changes to
            ' ClinicID do not refresh a clinic that is already cached.
            If m_Clinic Is Nothing AndAlso Me.ClinicID > 0 Then m_Clinic = Clinic.GetClinic(Me.ClinicID)
            Return m_Clinic
        End Get
        Set(value As Clinic)
            m_Clinic = value
            ' Assigning Nothing clears the cache but keeps ClinicID, so the next read reloads the
            ' clinic for the old ID.
            If m_Clinic IsNot Nothing Then Me.ClinicID = m_Clinic.ID
        End Set
    End Property

    <DataMember()>
    Public Property CommentThreadID As Integer?

#End Region


#Region " Constructors "

    Protected Sub New()
        MyBase.New()

    End Sub


#End Region

End Class
