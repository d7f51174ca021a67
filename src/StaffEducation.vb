' Records one staff education entry for an app user, with status, dates, optional hours, a comment
' thread, an attached task and scanned documents. Loading, saving and deleting go through the
' security data service, and scanned documents are kept in a lazily created list edited by the add
' and remove methods.
Imports System.Runtime.Serialization

<DataContract()>
Public Class StaffEducation
    Inherits ModelBase

    <DataMember> Public Property AppUserID As Integer

    <DataMember> Public Property StaffEducationStatusID As Integer

    <DataMember> Public Property Description As String

    <DataMember> Public Property StartDate As DateTime

    <DataMember> Public Property CompletionDate As DateTime?

    <DataMember> Public Property Hours As Integer?

    <DataMember()> Public Property CommentThreadID As Integer?
    <DataMember()> Private m_ScannedDocuments As List(Of StaffEducationToScannedDocument)
    <DataMember()> Public Property ScannedDocuments() As IList(Of StaffEducationToScannedDocument)
        Get
            If m_ScannedDocuments Is Nothing Then
                m_ScannedDocuments = New List(Of StaffEducationToScannedDocument)
            End If
            Return m_ScannedDocuments
        End Get
        Private Set(ByVal value As IList(Of StaffEducationToScannedDocument))
            m_ScannedDocuments = value.ToList()
        End Set
    End Property

    Public Shared Function GetStaffEducationByAppUserID(AppUserID As Integer) As List(Of StaffEducation)

        Return DataServicesFactory.GetSecurityDataservice.GetStaffEducationByAppUserID(AppUserID)
    End Function

    ''' <summary>
    ''' Only the ID is passed, so the rest of the object's state plays no part in the delete.
    ''' </summary>
    Public Function Delete() As Boolean

        Return DataServicesFactory.GetSecurityDataservice.DeleteStaffEducation(Me.ID)

    End Function

    ''' <summary>
    ''' Passes the flag through with this object and returns the StaffEducation the data service
    ''' gives back; the method itself changes nothing on Me.
    ''' </summary>
    Public Function Save(EducationInformationRequestComplete As Boolean) As StaffEducation

        Return DataServicesFactory.GetSecurityDataservice.AddOrUpdateStaffEducation(Me, EducationInformationRequestComplete)

    End Function

    Public Overridable Sub AddScannedDocument(scannedDoc As StaffEducationToScannedDocument)

        ' Adds the document as is, setting no link back to this entry and not checking for
        ' duplicates.
        ScannedDocuments.Add(scannedDoc)

    End Sub

    Public Sub RemoveScannedDocument(scannedDoc As StaffEducationToScannedDocument)

        If scannedDoc IsNot Nothing AndAlso ScannedDocuments.Contains(scannedDoc) Then
            m_ScannedDocuments.Remove(scannedDoc)
        End If
    End Sub

    <DataMember> Public Overridable Property WICTasks As WICTask

End Class
