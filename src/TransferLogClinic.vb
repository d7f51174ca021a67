' Records a family's move from one clinic to another: the family, the old and new clinic IDs, an
' optional comment thread and an optional notification date. The lookup method does not read this
' instance's data; it passes the given family ID to the family data service, which builds the
' record.
Imports Tormevo.Framework.Model
Imports System.Runtime.Serialization
Imports Tormevo.Framework.DataAccessInterfaces

Public Class TransferLogClinic
    Inherits ModelBase


#Region "Public Overrides Properties"
    <DataMember()>
    Public Property FamilyID As Integer
    <DataMember()>
    Public Property Family As Family
    <DataMember()>
    Public Property OldClinicID As Integer
    <DataMember()>
    Public Property CommentThreadID As Integer?
    ''' <summary>
    ''' The clinic objects carry no DataMember attribute, unlike their IDs.
    ''' </summary>
    Public Property OldClinic As Clinic
    <DataMember()>
    Public Property NewClinicID As Integer
    Public Property NewClinic As Clinic
    <DataMember()>
    Public Property NotificationDate As Date?
#End Region

#Region "Public Overrides Methods"

    ''' <summary>
    ''' The parameter shadows the FamilyID property, so the argument is used, and the service's
    ''' result is returned unchanged.
    ''' </summary>
    Public Function GetFamilyTransferClinic(ByVal FamilyID As Integer) As TransferLogClinic
        Dim DataService = DataServicesFactory.GetFamilyDataservice
        Return DataService.GetFamilyTransferClinic(FamilyID)
    End Function
#End Region

End Class
