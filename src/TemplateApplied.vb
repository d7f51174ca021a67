' Records one application of a template over a date range. It holds the template kind, a nullable
' ID and a serialized object for each possible kind, the apply option with its data, and the dates
' produced. The template objects here are plain fields with no lazy loading, and setting an object
' does not update its matching ID.
Imports System.Runtime.Serialization

<DataContract()>
Public Class TemplateApplied
    Inherits ModelBase

#Region " Persisted Properties "

    <DataMember()>
    Public Property TemplateTypeID As Integer

    <DataMember()> Public Property ClinicHoursTemplateID As Integer?
    Private m_ClinicHoursTemplate As ClinicHoursTemplate
    <DataMember()>
    Public Property ClinicHoursTemplate As ClinicHoursTemplate
        Get
            Return m_ClinicHoursTemplate
        End Get
        Set
            m_ClinicHoursTemplate = Value
        End Set
    End Property

    <DataMember()> Public Property AppointmentSlotTemplateID As Integer?
    Private m_AppointmentSlotTemplate As AppointmentSlotTemplate
    <DataMember()>
    Public Property AppointmentSlotTemplate As AppointmentSlotTemplate
        Get
            Return m_AppointmentSlotTemplate
        End Get
        Set
            m_AppointmentSlotTemplate = Value
        End Set
    End Property

    <DataMember()> Public Property AssetTemplateID As Integer?
    Private m_AssetTemplate As AssetTemplate
    <DataMember()>
    Public Property AssetTemplate As AssetTemplate
        Get
            Return m_AssetTemplate
        End Get
        Set
            m_AssetTemplate = Value
        End Set
    End Property

    <DataMember()> Public Property NutritionEducationClassTemplateID As Integer?
    Private m_NutritionEducationClassTemplate As NutritionEducationClassTemplate
    <DataMember()>
    Public Property NutritionEducationClassTemplate As NutritionEducationClassTemplate
        Get
            Return m_NutritionEducationClassTemplate
        End Get
        Set
            m_NutritionEducationClassTemplate = Value
        End Set
    End Property


#End Region

#Region " Properties "

    Public ReadOnly Property AppliedTemplateName As String

        Get
            ' TemplateTypeID picks the source: 1 is clinic hours, 2 and 3 are appointment slot, 4
            ' is asset and 5 is nutrition education class; anything else gives Nothing. The
            ' matching template object must be set, because its Name is read with no null check.
            Select Case TemplateTypeID
                Case 4 : Return AssetTemplate.Name
                Case 1 : Return ClinicHoursTemplate.Name
                Case 3 : Return AppointmentSlotTemplate.Name
                Case 2 : Return AppointmentSlotTemplate.Name
                Case 5 : Return NutritionEducationClassTemplate.Name
                Case Else
                    Return Nothing
            End Select
        End Get

    End Property


    Private m_AppliedDateTime As DateTime

    <DataMember()>
    Public Property AppliedDateTime As Date

        Get
            Return m_AppliedDateTime
        End Get
        Set
            ' SpecifyKind only relabels the value as Local without shifting the clock time, so a
            ' UTC-kind 10:00 is stored as a Local 10:00.
            m_AppliedDateTime = System.DateTime.SpecifyKind(value, DateTimeKind.Local)
        End Set
    End Property

    <DataMember()>
    Public Property FromDate As Date

    <DataMember()>
    Public Property ToDate As Date

    <DataMember()>
    Public Property AppointmentAllTemplateApplyOptionID As Integer

    <DataMember()>
    Public Property ApplyOptionData As String

    Private m_TemplateAppliedDates As List(Of TemplateAppliedDate)
    <DataMember()>
    Public Property TemplateAppliedDates As List(Of TemplateAppliedDate)
        Get
            ' Created empty on first read, so callers can add dates without a null check.
            If m_TemplateAppliedDates Is Nothing Then m_TemplateAppliedDates = New List(Of TemplateAppliedDate)()
            Return m_TemplateAppliedDates
        End Get
        Set
            m_TemplateAppliedDates = Value
        End Set
    End Property


#End Region

End Class
