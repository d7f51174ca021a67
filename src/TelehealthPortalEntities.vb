Imports System.Data.Entity
Imports System.Data.Entity.Validation
Partial Public Class TelehealthPortalEntities
    Inherits ContextBase
    ''' <summary>
    ''' Passes the "name=" form, which asks for a connection string with that name from
    ''' configuration instead of treating the text itself as a connection string.
    ''' </summary>
    Public Sub New()
        MyBase.New("name=TelehealthPortalEntities")
    End Sub
    ''' <summary>
    ''' Uses the same connection name as the parameterless constructor, so the only difference is
    ''' that DataService is assigned once the base constructor has run; the other overload leaves it
    ''' at whatever ContextBase gives it.
    ''' </summary>
    Public Sub New(DataService As IDataService)
        MyBase.New("name=TelehealthPortalEntities")
        Me.DataService = DataService
    End Sub

    ''' <summary>
    ''' Each DbSet is one entity set that is queried and saved through this context, and being
    ''' Overridable lets a subclass or test double supply its own set.
    ''' </summary>
    Public Overridable Property TelehealthFamilyDemographics As DbSet(Of TelehealthFamilyDemographic)
    Public Overridable Property TelehealthNewFamilyMembers As DbSet(Of TelehealthNewFamilyMember)
    Public Overridable Property ctApptTypes As DbSet(Of ctApptType)
    Public Overridable Property ctAnthroLabDataSources As DbSet(Of ctAnthroLabDataSource)
    Public Overridable Property TelehealthAnthroLabs As DbSet(Of TelehealthAnthroLab)
    Public Overridable Property ctTelehealthDocumentTypes As DbSet(Of ctTelehealthDocumentType)
    Public Overridable Property ctTelehealthWICCategories As DbSet(Of ctTelehealthWICCategory)
    Public Overridable Property TelehealthDocuments As DbSet(Of TelehealthDocument)
    Public Overridable Property TelehealthDocumentContents As DbSet(Of TelehealthDocumentContent)
    Public Overridable Property ctApptRequestedTimeFrames As DbSet(Of ctApptRequestedTimeFrame)
    Public Overridable Property ctTeleHealthDocsByAppts As DbSet(Of ctTeleHealthDocsByAppt)
    Public Overridable Property ctTelehealthSignatureTypes As DbSet(Of ctTelehealthSignatureType)
    Public Overridable Property ctTHCategoryDiscussionTopics As DbSet(Of ctTHCategoryDiscussionTopic)
    Public Overridable Property ctTHConditionalDiscussionTopics As DbSet(Of ctTHConditionalDiscussionTopic)
    Public Overridable Property TelehealthApptCancels As DbSet(Of TelehealthApptCancel)
    Public Overridable Property TelehealthApptDiscTopicLists As DbSet(Of TelehealthApptDiscTopicList)
    Public Overridable Property TelehealthApptDiscussionTopics As DbSet(Of TelehealthApptDiscussionTopic)
    Public Overridable Property TelehealthApptRequests As DbSet(Of TelehealthApptRequest)
    Public Overridable Property TelehealthAssessmentAnswers As DbSet(Of TelehealthAssessmentAnswer)
    Public Overridable Property TeleHealthAuditLogs As DbSet(Of TeleHealthAuditLog)
    Public Overridable Property TelehealthEcoSocials As DbSet(Of TelehealthEcoSocial)
    Public Overridable Property TelehealthFamilyHealths As DbSet(Of TelehealthFamilyHealth)
    Public Overridable Property TelehealthIndividualHealths As DbSet(Of TelehealthIndividualHealth)
    Public Overridable Property TelehealthSignatures As DbSet(Of TelehealthSignature)
    Public Overridable Property TelehealthUsers As DbSet(Of TelehealthUser)
    Public Overridable Property AppExceptionLoggers As DbSet(Of AppExceptionLogger)
    ''' <summary>
    ''' Typed by the THExceptionLog class, whose nullable family, individual and appointment ids let
    ''' a log row leave those links empty.
    ''' </summary>
    Public Overridable Property THExceptionLogs As DbSet(Of THExceptionLog)
    Public Overridable Property AppointmentUpdateStatus As DbSet(Of AppointmentUpdateStatus)
    Public Overridable Property TelehealthMeetingLinks As DbSet(Of TelehealthMeetingLink)
    Public Overridable Property TelehealthCommDocuments As DbSet(Of TelehealthCommDocument)
    Public Overridable Property TelehealthCommMessages As DbSet(Of TelehealthCommMessage)

End Class
