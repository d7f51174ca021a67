' Model holding free-form discussion topic text for an individual and an appointment.
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema


Public Class TelehealthApptDiscussionTopic
    Inherits ModelBase

    Public Property IndividualID As Integer
    Public Property AppointmentID As Integer
    Public Property DiscussionTopicFreeForm As String
                                
End Class
