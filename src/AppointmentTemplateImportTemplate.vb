' Records one template chosen for an appointment template import. ctTemplateTypeID says which kind
' it is, and each kind has a nullable key and an object property. ImportedTemplateName picks the
' object that matches the type code and returns its name. TemplateType turns the code into text
' through the enum's StringValue. Only the AppointmentTemplateImport setter syncs a key; the
' template object setters never touch their nullable IDs.
Imports System.Runtime.Serialization
Imports Tormevo.Framework.ExtensionMethods

<DataContract()>
Public Class AppointmentTemplateImportTemplate
    Inherits ModelBase


    Sub New()
    End Sub

    ''' <summary>
    ''' Backing store for AppointmentTemplateImportID, kept as a private auto-property that the
    ''' AppointmentTemplateImport setter writes directly.
    ''' </summary>
    Private Property m_AppointmentTemplateImportID As Integer

    ''' <summary>
    ''' Holds an AppointmentModule.TemplateType value as an integer; it decides which template
    ''' object ImportedTemplateName reads.
    ''' </summary>
    <DataMember()>
    Public Property ctTemplateTypeID As Integer


    ''' <summary>
    ''' Each template key is set on its own. Assigning the matching object property does not fill it
    ''' in, so the key and the object can disagree.
    ''' </summary>
    <DataMember()>
    Public Property ClinicHoursTemplateID As Integer?


    <DataMember()>
    Public Property AppointmentSlotTemplateID As Integer?


    <DataMember()>
    Public Property AssetTemplateID As Integer?

    ''' <summary>
    ''' New Added Template Type, Nutrition Class
    ''' </summary>
    <DataMember()>
    Public Property NutritionEducationClassTemplateID As Integer?


    <DataMember()>
    Public Property AppointmentTemplateImportID As Integer
        Get
            Return Me.m_AppointmentTemplateImportID
        End Get
        Set
            Me.m_AppointmentTemplateImportID = Value
        End Set
    End Property
    Private m_ClinicHoursTemplate As ClinicHoursTemplate
    <DataMember()>
    Public Property ClinicHoursTemplate As ClinicHoursTemplate
        Get
            Return Me.m_ClinicHoursTemplate
        End Get
        Set
            Me.m_ClinicHoursTemplate = Value
        End Set
    End Property

    Private m_AppointmentSlotTemplate As AppointmentSlotTemplate
    <DataMember()>
    Public Property AppointmentSlotTemplate As AppointmentSlotTemplate
        Get
            Return Me.m_AppointmentSlotTemplate
        End Get
        Set
            Me.m_AppointmentSlotTemplate = Value
        End Set
    End Property

    Private m_AssetTemplate As AssetTemplate
    <DataMember()>
    Public Property AssetTemplate As AssetTemplate
        Get
            Return Me.m_AssetTemplate
        End Get
        Set
            Me.m_AssetTemplate = Value
        End Set
    End Property


    ''' <summary>
    ''' New Added Template Type - Nutrition Class
    ''' </summary>
    Private m_NutritionEducationClassTemplate As NutritionEducationClassTemplate
    <DataMember()>
    Public Property NutritionEducationClassTemplate As NutritionEducationClassTemplate
        Get
            Return Me.m_NutritionEducationClassTemplate
        End Get
        Set
            Me.m_NutritionEducationClassTemplate = Value
        End Set
    End Property

    Private m_AppointmentTemplateImport As AppointmentTemplateImport
    Public Property AppointmentTemplateImport As AppointmentTemplateImport
        Get
            Return Me.m_AppointmentTemplateImport
        End Get
        Set
            Me.m_AppointmentTemplateImport = Value

            ' A non-null import copies its ID into the key; Nothing leaves the key as it was. This
            ' reference is not a data member, so after deserialization only the ID is set.
            If Me.m_AppointmentTemplateImport IsNot Nothing Then _
                If Not Object.Equals(Me.m_AppointmentTemplateImportID, Me.m_AppointmentTemplateImport.ID) Then Me.m_AppointmentTemplateImportID = Me.m_AppointmentTemplateImport.ID
        End Set
    End Property

    Public ReadOnly Property ImportedTemplateName As String
        Get
            ' The chosen object must already be loaded. For example, code Asset_Template with
            ' AssetTemplate still Nothing throws a NullReferenceException instead of returning
            ' Nothing. Resource-based and number-based codes both read AppointmentSlotTemplate.
            ' Any code not listed returns Nothing.
            Select Case Me.ctTemplateTypeID
                Case AppointmentModule.TemplateType.Asset_Template
                    Return AssetTemplate.Name
                Case AppointmentModule.TemplateType.Hours_of_Operation_Template
                    Return ClinicHoursTemplate.Name
                Case AppointmentModule.TemplateType.Resource_based_Template
                    Return AppointmentSlotTemplate.Name
                Case AppointmentModule.TemplateType.Number_based_Template 'IMP-80 Changes .Based on new implementation other is mapped with appointmrnt slot.
                    Return AppointmentSlotTemplate.Name
                Case AppointmentModule.TemplateType.Nutrition_Education_Class_Template
                    Return NutritionEducationClassTemplate.Name
                Case Else
                    Return Nothing
            End Select
        End Get
    End Property

    Public ReadOnly Property TemplateType As String
        Get
            ' The integer is cast to the enum without a range check, so a code outside the enum
            ' still reaches StringValue as an undefined enum value. What comes back then depends
            ' on that extension from Tormevo.Framework.ExtensionMethods.
            Return CType(Me.ctTemplateTypeID, AppointmentModule.TemplateType).StringValue()
        End Get
    End Property


End Class
