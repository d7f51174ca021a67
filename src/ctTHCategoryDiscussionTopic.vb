' Lookup model for a discussion topic tied to a WIC category by ID. It holds verbiage, an active
' flag, and the appointment topic entries that reference it, which start empty.
Imports System.Data.Entity.ModelConfiguration
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity

Public Class ctTHCategoryDiscussionTopic
    Inherits ModelBase

    Public Property ctWICCategoryID As Integer
    Public Property Verbiage As String
    Public Property IsActive As Boolean

    Public Overridable Property TelehealthApptDiscTopicLists As ICollection(Of TelehealthApptDiscTopicList) = New HashSet(Of TelehealthApptDiscTopicList)

End Class
