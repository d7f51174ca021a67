' An appointment type configured for a clinic, with a display name and order, enable and system
' flags, timing values, flags for online, open-access and overbooking availability, and its linked
' WIC categories. Every scalar is a plain DataMember property with no validation, and the class is
' also marked Serializable. Saving, deleting, reordering and lookups are each a single call
' through DataServicesFactory.GetAppointmentDataService; the object keeps no state for them.
' CopyValuesTo copies every field onto another instance and shares the category list rather than
' duplicating it.
Option Explicit On
Option Strict On
Option Infer Off

Imports System
Imports System.Collections.Generic
Imports System.Runtime.Serialization


<Serializable(),
 DataContract()>
Public Class AppointmentType : Inherits ModelBase

#Region "Public Properties"

    <DataMember()>
    Public Property Name() As String
        Get
            Return m_Name
        End Get
        Set(ByVal value As String)
            m_Name = value
        End Set
    End Property

    <DataMember()>
    Public Property DisplayOrder() As Integer
        Get
            Return m_DisplayOrder
        End Get
        Set(ByVal value As Integer)
            m_DisplayOrder = value
        End Set
    End Property

    <DataMember()>
    Public Property ClinicID() As Integer
        Get
            Return m_ClinicID
        End Get
        Set(ByVal value As Integer)
            m_ClinicID = value
        End Set
    End Property

    <DataMember()>
    Public Property IsEnabled() As Boolean
        Get
            Return m_IsEnabled
        End Get
        Set(ByVal value As Boolean)
            m_IsEnabled = value
        End Set
    End Property

    <DataMember()>
    Public Property IsSystemDefined() As Boolean
        Get
            Return m_IsSystemDefined
        End Get
        Set(ByVal value As Boolean)
            m_IsSystemDefined = value
        End Set
    End Property

    <DataMember()>
    Public Property IsNutritionEducationSubType() As Boolean
        Get
            Return m_IsNutritionEducationSubType
        End Get
        Set(ByVal value As Boolean)
            m_IsNutritionEducationSubType = value
        End Set
    End Property

    <DataMember()>
    Public Property DefaultTime() As Integer
        Get
            Return m_DefaultTime
        End Get
        Set(ByVal value As Integer)
            m_DefaultTime = value
        End Set
    End Property

    <DataMember()>
    Public Property MinimumTime() As Integer
        Get
            Return m_MinimumTime
        End Get
        Set(ByVal value As Integer)
            m_MinimumTime = value
        End Set
    End Property

    <DataMember()>
    Public Property MaximumTime() As Integer
        Get
            Return m_MaximumTime
        End Get
        Set(ByVal value As Integer)
            m_MaximumTime = value
        End Set
    End Property

    <DataMember()>
    Public Property IncreamentalDuration() As Integer
        Get
            Return m_IncreamentalDuration
        End Get
        Set(ByVal value As Integer)
            m_IncreamentalDuration = value
        End Set
    End Property

    <DataMember()>
    Public Property IsAvailableOnline() As Boolean
        Get
            Return m_IsAvailableOnline
        End Get
        Set(ByVal value As Boolean)
            m_IsAvailableOnline = value
        End Set
    End Property

    <DataMember()>
    Public Property IsOverbookingAllowed() As Boolean
        Get
            Return m_IsOverbookingAllowed
        End Get
        Set(ByVal value As Boolean)
            m_IsOverbookingAllowed = value
        End Set
    End Property

    <DataMember()>
    Public Property IsAvailableOpenAccess() As Boolean
        Get
            Return m_IsAvailableOpenAccess
        End Get
        Set(ByVal value As Boolean)
            m_IsAvailableOpenAccess = value
        End Set
    End Property

    <DataMember()>
    Public Property IsNonWic() As Boolean
        Get
            Return m_IsNonWic
        End Get
        Set(ByVal value As Boolean)
            m_IsNonWic = value
        End Set
    End Property

    <DataMember()>
    Public Property ctApptTypeID() As Integer
        Get
            Return m_ctApptTypeID
        End Get
        Set(ByVal value As Integer)
            m_ctApptTypeID = value
        End Set
    End Property

#End Region

#Region "CRUD Operation Methods"
    ''' <summary>
    ''' Returns Name as the text form, so a type with no name yields Nothing.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Name
    End Function
#End Region

#Region "AppointmentTypeWICCategory"

    <DataMember()>
    Public Property AppointmentTypeWicCategories() As List(Of AppointmentTypeWicCategory)
        Get
            ' Created on first read, so the getter never returns Nothing, even after the setter is
            ' given Nothing or a deserializer leaves the field unset.
            If m_AppointmentTypeWicCategories Is Nothing Then
                m_AppointmentTypeWicCategories = New List(Of AppointmentTypeWicCategory)
            End If
            Return m_AppointmentTypeWicCategories
        End Get
        Set(ByVal Value As List(Of AppointmentTypeWicCategory))
            m_AppointmentTypeWicCategories = Value
        End Set
    End Property

    ''' <summary>
    ''' Replaces the current categories in place. Because Clear runs before AddRange, WicCategories
    ''' must be a different list object from AppointmentTypeWicCategories and must not be Nothing.
    ''' CopyValuesTo shares the list, so every copy made from this object also sees the change.
    ''' </summary>
    Public Sub AddAppointmentTypeWicCategories(ByVal WicCategories As List(Of AppointmentTypeWicCategory))
        AppointmentTypeWicCategories.Clear()
        AppointmentTypeWicCategories.AddRange(WicCategories)
    End Sub

#End Region

#Region "Save/Update"

    ''' <summary>
    ''' Sends this object to the data service and returns the object the service gives back; this
    ''' method copies nothing from that result onto Me.
    ''' </summary>
    Public Function AddOrUpdateAppointmentTypes() As AppointmentType
        Return DataServicesFactory.GetAppointmentDataService.SaveOrUpdateAppointmentType(Me)
    End Function

    ''' <summary>
    ''' Mark the appointmentType as isdeleted if the appointment is used in slot template or master calendar 
    ''' </summary>
    Public Function DeleteAppointmentType(ByVal AppointmentTypeID As Integer, ByVal AppointmentTypeWicCategoryIDs As List(Of Integer)) As Boolean
        ' Works on the IDs passed in rather than on this instance's ID, and sends the category IDs
        ' along with the type ID; the Boolean returned is the data service's result.
        Return DataServicesFactory.GetAppointmentDataService.DeleteAppointmentType(AppointmentTypeID, AppointmentTypeWicCategoryIDs)
    End Function

    ''' <summary>
    ''' Also independent of this instance: the whole dictionary of changes goes to the data service
    ''' in one call.
    ''' </summary>
    Public Function SaveAppointmentTypeDisplayOrder(ByVal DisplayOrderChangeIDs As Dictionary(Of Integer, Integer)) As Boolean
        Return DataServicesFactory.GetAppointmentDataService.SaveAppointmentTypeDisplayOrder(DisplayOrderChangeIDs)
    End Function

#End Region

#Region "GetByClinic"

    ''' <summary>
    ''' Calls GetActiveAppointmentTypes for the clinic; any filtering is left entirely to the data
    ''' service.
    ''' </summary>
    Public Shared Function GetByClinic(ByVal clinicID As Integer) As List(Of AppointmentType)
        Return DataServicesFactory.GetAppointmentDataService.GetActiveAppointmentTypes(clinicID)
    End Function

#End Region

#Region "AppointmentTypeByID"
    ''' <summary>
    ''' Returns the data service's audit tuple for the given ID as it is; the instance's own ID is
    ''' not used.
    ''' </summary>
    Public Function GetAppointmentTypeAuditDetails(ByVal AppointmentTypeID As Integer) As Tuple(Of DateTime, String)
        Return DataServicesFactory.GetAppointmentDataService.GetAppointmentTypeAuditDetails(AppointmentTypeID)
    End Function

    ''' <summary>
    ''' Takes the ID as a parameter and ignores this instance's ID.
    ''' </summary>
    Public Function AppointmentTypeIsUsedInMasterCalenderOrSlotTemplate(ByVal AppointmentTypeID As Integer) As Boolean
        'A given appointment type id is used in active (IsDeleted = 0) lkAppointmentTypeWicCategory, (lkdatAppointmentSlotTemplateTimeSlotAppointmentType or datAppointmentTemplateAppointmentType) & lkdatAppointmentSlotAppointmentType
        Return DataServicesFactory.GetAppointmentDataService.AppointmentTypeIsUsedInMasterCalenderOrSlotTemplate(AppointmentTypeID)
    End Function

    ''' <summary>
    ''' Shared fetch by ID through the data service, with no caching in this class; the link class's
    ''' AppointmentType getter goes through AppointmentModule instead.
    ''' </summary>
    Public Shared Function GetAppointmentTypebyID(ByVal appointmentTypeID As Integer) As AppointmentType
        Return DataServicesFactory.GetAppointmentDataService.GetAppointmentTypeByID(appointmentTypeID)
    End Function

#End Region

#Region "CopyValuesTo"
    ''' <summary>
    ''' Copies every field, including ID, onto Target. The category list is assigned by reference,
    ''' so source and target then share one list, and AddAppointmentTypeWicCategories on either
    ''' object changes both. Reading the property here also creates an empty list on this object if
    ''' it had none.
    ''' </summary>
    Public Sub CopyValuesTo(ByRef Target As AppointmentType)
        With Target
            .ID = Me.ID
            .Name = Me.Name
            .DisplayOrder = Me.DisplayOrder
            .ClinicID = Me.ClinicID
            .IsEnabled = Me.IsEnabled
            .IsSystemDefined = Me.IsSystemDefined
            .IsNutritionEducationSubType = Me.IsNutritionEducationSubType
            .DefaultTime = Me.DefaultTime
            .MinimumTime = Me.MinimumTime
            .MaximumTime = Me.MaximumTime
            .IncreamentalDuration = Me.IncreamentalDuration
            .IsAvailableOnline = Me.IsAvailableOnline
            .IsAvailableOpenAccess = Me.IsAvailableOpenAccess
            .IsOverbookingAllowed = Me.IsOverbookingAllowed
            .IsNonWic = Me.IsNonWic
            .ctApptTypeID = Me.ctApptTypeID
            .AppointmentTypeWicCategories = Me.AppointmentTypeWicCategories
        End With
    End Sub
#End Region

#Region "Fields"
    ''' <summary>
    ''' All fields start at their type defaults, so a new type has Name Nothing, every flag False
    ''' and every time 0.
    ''' </summary>
    Private m_Name As String
    Private m_DisplayOrder As Integer
    Private m_ClinicID As Integer
    Private m_IsEnabled As Boolean
    Private m_IsSystemDefined As Boolean
    Private m_IsNutritionEducationSubType As Boolean
    Private m_DefaultTime As Integer
    Private m_MinimumTime As Integer
    Private m_MaximumTime As Integer
    Private m_IncreamentalDuration As Integer 'This defines the duration of the last appointment of this type. It is the same as or less than the Default Time.
    Private m_IsAvailableOnline As Boolean
    Private m_IsOverbookingAllowed As Boolean
    Private m_IsAvailableOpenAccess As Boolean
    Private m_IsNonWic As Boolean
    Private m_ctApptTypeID As Integer
    Private m_AppointmentTypeWicCategories As List(Of AppointmentTypeWicCategory)

#End Region

End Class
