Imports System.Runtime.Serialization

''' <summary>
''' User to Family Model Class
''' </summary>
<DataContract()> _
Partial Public Class AppUserToFamily
    Inherits ModelBase

#Region "Properties"

    Private _AppUserID As Integer
    ''' <summary>
    ''' Gets or sets AppUserID
    ''' </summary>
    <DataMember()>
    Public Property AppUserID() As Integer
        Get
            Return _AppUserID
        End Get
        Set(value As Integer)
            _AppUserID = value
        End Set
    End Property

    Private _FamilyID As Integer
    ''' <summary>
    ''' Gets or sets FamilyID
    ''' </summary>
    <DataMember()>
    Public Property FamilyID() As Integer
        Get
            Return _FamilyID
        End Get
        Set(value As Integer)
            _FamilyID = value
        End Set
    End Property

    Private _IsActive As Boolean
    ''' <summary>
    ''' Gets or sets IsActive
    ''' </summary>
    <DataMember()>
    Public Property IsActive() As Boolean
        Get
            Return _IsActive
        End Get
        Set(ByVal value As Boolean)
            _IsActive = value
        End Set
    End Property

#End Region

#Region "Methods"
    ''' <summary>
    ''' This method gets the number of distinct AppUserID for given FamilyID
    ''' </summary>
    Public Shared Function GetAppUserToFamilyIDCounts(FamilyID As Integer) As Integer
        ' Whether links with IsActive False are counted is decided by the service, not here.
        Return DataServicesFactory.GetSecurityDataservice().GetAppUserToFamilyIDCounts(FamilyID)
    End Function

    ''' <summary>
    ''' This method gets FamilyID for given AppUserID
    ''' </summary>
    Public Shared Function GetAppUserToFamilyByAppUserID(AppUserID As Integer) As Integer
        ' Returns a FamilyID, not an AppUserToFamily object. If a user has several links, the
        ' service decides which one comes back.
        Return DataServicesFactory.GetSecurityDataservice().GetAppUserToFamilyByAppUserID(AppUserID)
    End Function

#End Region

End Class
