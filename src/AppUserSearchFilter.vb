Imports System.Runtime.Serialization
Imports System.ComponentModel.DataAnnotations

''' <summary>
''' Marked for both DataContract and classic serialization. Under DataContract, only the DataMember
''' properties below are written, and any member missing from incoming data keeps its type default:
''' Nothing, 0 or False.
''' </summary>
<Serializable, DataContract()>
Public Class AppUserSearchFilter
    <DataMember()>
    Public Property UserID As String
    ''' <summary>
    ''' UserID, FirstName and LastName each have a paired Is...Exact flag. Because Boolean defaults
    ''' to False, a flag that is omitted reads as False.
    ''' </summary>
    <DataMember()>
    Public Property IsUserIDExact As Boolean
    <DataMember()>
    Public Property FirstName As String
    <DataMember()>
    Public Property IsFirstNameExact As Boolean
    <DataMember()>
    Public Property LastName As String
    <DataMember()>
    Public Property IsLastNameExact As Boolean
    <DataMember()>
    Public Property ManageableAppUserTypeIDs As List(Of Integer)
    <DataMember()>
    Public Property SelectedAppUserTypeID As Integer
    <DataMember()>
    Public Property SelectedAppRoleID As Integer
    <DataMember()>
    Public Property EmailAddress As String
    <DataMember()>
    Public Property ActiveUsersOnly As Boolean
    <DataMember()>
    Public Property ArchivedUsersOnly As Boolean
    <DataMember()>
    Public Property LockedUsersOnly As Boolean
    <DataMember()>
    Public Property GetStateUsers As Boolean
    <DataMember()>
    Public Property GetLocalAgencyUsers As Boolean
    <DataMember()>
    Public Property GetClinicUsers As Boolean
    <DataMember()>
    Public Property SelectedStateAgencyId As Integer
    ''' <summary>
    ''' The three list properties start as Nothing, not as empty lists, so code that reads them must
    ''' check for Nothing before enumerating.
    ''' </summary>
    <DataMember()>
    Public Property SelectedLocalAgencyIds As List(Of Integer)
    <DataMember()>
    Public Property SelectedClinicIds As List(Of Integer)
    <DataMember()>
    Public Property StartRecord As Integer
    <DataMember()>
    Public Property TakeRecordCount As Integer
    <DataMember()>
    Public Property SortFields As List(Of SortDescription)

End Class
