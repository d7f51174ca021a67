' Describes a staff training type: an active flag, a description, a due period in days and a
' continuing-education flag. Save and Delete go through the security data service, and Save writes
' the returned key into ID. The shared methods load all types or one type by ID.
Imports System.Runtime.Serialization

Public Class StaffTrainingType
    Inherits ModelBase

    ''' <summary>
    ''' Overloads hides, rather than overrides, any ModelBase property with the same name and
    ''' signature. A call made through a ModelBase reference would therefore reach the base member,
    ''' not this one.
    ''' </summary>
    <DataMember()> _
    Public Overloads Property IsActive As Boolean
        Get
            Return _IsActive
        End Get
        Set(value As Boolean)
            _IsActive = value
        End Set
    End Property
    Private _IsActive As Boolean

    <DataMember()> _
    Public Overloads Property Description As String
        Get
            Return _Description
        End Get
        Set(value As String)
            _Description = value
        End Set
    End Property
    Private _Description As String

    <DataMember()> _
    Public Overloads Property DueDateInDays As Integer
        Get
            Return _DueDateInDays
        End Get
        Set(value As Integer)
            _DueDateInDays = value
        End Set
    End Property
    Private _DueDateInDays As Integer

    <DataMember()> _
    Public Overloads Property IsContinuingEducation As Boolean
        Get
            Return _IsContinuingEducation
        End Get
        Set(value As Boolean)
            _IsContinuingEducation = value
        End Set
    End Property
    Private _IsContinuingEducation As Boolean


    Public Sub Save()
        ' Returns nothing; read ID after the call to get the key the data service assigned.
        Me.ID = DataServicesFactory.GetSecurityDataservice().AddOrUpdateStaffTrainingType(Me)
    End Sub

    Public Function Delete() As Boolean
        ' An ID of 0 or below marks an unsaved object, so False is returned without calling the
        ' data service.
        If Me.ID > 0 Then
            Return DataServicesFactory.GetSecurityDataservice().DeleteStaffTrainingType(Me)
        Else
            Return False
        End If


    End Function
    Public Shared Function GetAllStaffTrainingTypes() As IList(Of StaffTrainingType)
        Return DataServicesFactory.GetSecurityDataservice().GetAllStaffTrainingTypes()
    End Function
    Public Shared Function GetStaffTrainingTypeByID(ByVal StaffTrainingTypeID As Integer) As StaffTrainingType
        Return DataServicesFactory.GetSecurityDataservice().GetStaffTrainingTypeByID(StaffTrainingTypeID)
    End Function
End Class
