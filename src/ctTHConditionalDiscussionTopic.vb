' Lookup model for a conditional discussion topic's verbiage and active flag. The appointment
' topic entries that reference it start as an empty HashSet.
Imports System.Data.Entity.ModelConfiguration
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity

Public Class ctTHConditionalDiscussionTopic
    Inherits ModelBase

    Public Property Verbiage As String
    Public Property IsActive As Boolean

    Public Overridable Property TelehealthApptDiscTopicLists As ICollection(Of TelehealthApptDiscTopicList) = New HashSet(Of TelehealthApptDiscTopicList)

End Class
