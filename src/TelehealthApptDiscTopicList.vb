' Model marking a discussion topic for an individual's appointment. It points through nullable IDs
' and matching navigation properties to a category topic and a conditional topic.
Imports System.Data.Entity.ModelConfiguration
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity

Public Class TelehealthApptDiscTopicList
    Inherits ModelBase

    Public Property IndividualID As Integer
    Public Property AppointmentID As Integer
    Public Property ctTHCategoryDiscussionTopicsID As Integer?
    Public Property ctTHConditionalDiscussionTopicsID As Integer?
    ''' <summary>
    ''' Nullable, so "not set" is kept apart from False.
    ''' </summary>
    Public Property SelectedForDiscussion As Boolean?

    Public Overridable Property ctTHCategoryDiscussionTopic As ctTHCategoryDiscussionTopic
    Public Overridable Property ctTHConditionalDiscussionTopic As ctTHConditionalDiscussionTopic
End Class
