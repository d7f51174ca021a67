' Model for a message between a family and a clinic. It tracks direction, sender and recipient
' names, a new flag, deletion and first opening. Update and Save pass the whole instance to
' TelehealthPortalData and return its Boolean result. Update goes through the update call and Save
' through the insert call, so Save is for a message not yet stored.
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema
Public Class TelehealthCommMessage
    Inherits ModelBase

    Public Property FamilyID As Integer
    Public Property Message As String
    Public Property FromClient As Boolean
    Public Property ClinicID As Integer
    Public Property IsDeleted As Boolean
    Public Property DeletedDate As Date?
    Public Property FirstOpenedDate As Date?
    Public Property FromName As String
    Public Property SentToName As String
    Public Property IsNew As Boolean
    ''' <summary>
    ''' Deletion and first opening each keep a client user ID and a Tormevo user ID as separate
    ''' nullable fields.
    ''' </summary>
    Public Property DeletedByClientUserID As Integer?
    Public Property DeletedByTormevoUserID As Integer?
    Public Property FirstOpenedByClientUserID As Integer?
    Public Property FirstOpenedByTormevoUserID As Integer?

    Public Function Update() As Boolean
        Return TelehealthPortalData.UpdateTelehealthFamilyCommMessage(Me)
    End Function
    ''' <summary>
    ''' Calling Save on a message that is already stored sends it to insert again.
    ''' </summary>
    Public Function Save() As Boolean
        Return TelehealthPortalData.InsertTelehealthFamilyCommMessage(Me)
    End Function

End Class
