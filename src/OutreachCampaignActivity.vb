' An activity model in a two-way link with its parent campaign. It holds both a campaign ID and a
' campaign reference, and the two setters plus FixupOutreachCampaign keep these and the campaign's
' activity collection in step. Assigning a campaign removes the activity from the previous
' campaign's collection, adds it to the new one, and copies in the new campaign's ID. Assigning an
' ID that differs from the referenced campaign's ID drops that reference. The shared functions
' load an activity by ID and save one through the inventory data service, returning the service's
' instance.
Imports System.Data.Common
Imports System.Data.EntityClient
Imports System.Runtime.Serialization
Imports Tormevo.Framework.ExtensionMethods
<DataContract()>
Partial Public Class OutreachCampaignActivity
    Inherits ModelBase

    <DataMember()> Public Overridable Property OutreachCampaignID() As Integer
        Get
            Return _outreachCampaignID
        End Get
        Set(value As Integer)
            ' Nothing happens when the ID is unchanged. Example: with campaign 7 referenced,
            ' setting the ID to 9 clears the reference first, which takes this activity out of
            ' campaign 7's collection, and then stores 9. Clearing runs the fixup with no new
            ' campaign, so this setter is not re-entered.
            If Not Object.Equals(_outreachCampaignID, value) Then
                If Me.OutreachCampaign IsNot Nothing AndAlso Not Object.Equals(Me.OutreachCampaign.ID, value) Then
                    Me.OutreachCampaign = Nothing
                End If
                _outreachCampaignID = value
            End If
        End Set
    End Property
    Private _outreachCampaignID As Integer
    Private _Name As String
    <DataMember()> Public Overridable Property Name() As String
        Get
            Return _Name
        End Get
        Set(value As String)
            _Name = value
        End Set
    End Property

    Private _Description As String
    <DataMember()> Public Overridable Property Description() As String
        Get
            Return _Description
        End Get
        Set(value As String)
            _Description = value
        End Set
    End Property

    Private _StartDate As Nullable(Of Date)
    <DataMember()> Public Overridable Property StartDate() As Nullable(Of Date)
        Get
            Return _StartDate
        End Get
        Set(value As Nullable(Of Date))
            _StartDate = value
        End Set
    End Property

    Private _EndDate As Nullable(Of Date)
    <DataMember()> Public Overridable Property EndDate() As Nullable(Of Date)
        Get
            Return _EndDate
        End Get
        Set(value As Nullable(Of Date))
            _EndDate = value
        End Set
    End Property

    Private _ManagerName As String
    <DataMember()> Public Overridable Property ManagerName() As String
        Get
            Return _ManagerName
        End Get
        Set(value As String)
            _ManagerName = value
        End Set
    End Property

    Public Overridable Property OutreachCampaign() As OutreachCampaign
        Get
            Return _outreachCampaign
        End Get
        Set(value As OutreachCampaign)
            ' The Is check makes reassigning the same instance a no-op, so the fixup runs only on
            ' a real change.
            If Not (_outreachCampaign Is value) Then
                Dim previousValue As OutreachCampaign = _outreachCampaign
                _outreachCampaign = value
                FixupOutreachCampaign(previousValue)
            End If
        End Set
    End Property
    Private _outreachCampaign As OutreachCampaign

    Private Sub FixupOutreachCampaign(previousValue As OutreachCampaign)
        ' Checking Contains before Remove and Add keeps this activity in a collection at most
        ' once.
        If previousValue IsNot Nothing AndAlso previousValue.OutreachCampaignActivities.Contains(Me) Then
            previousValue.OutreachCampaignActivities.Remove(Me)
        End If

        ' Setting the campaign to Nothing only detaches the activity; the stored campaign ID is
        ' left as it was.
        If Me.OutreachCampaign IsNot Nothing Then
            If Not Me.OutreachCampaign.OutreachCampaignActivities.Contains(Me) Then
                Me.OutreachCampaign.OutreachCampaignActivities.Add(Me)
            End If


            If Not Object.Equals(OutreachCampaignID, Me.OutreachCampaign.ID) Then
                ' This goes through the ID setter, whose mismatch check now sees a matching
                ' reference and keeps it.
                Me.OutreachCampaignID = Me.OutreachCampaign.ID
            End If


        End If
    End Sub
    Public Shared Function GetOutreachCampaignActivityByID(OutreachCampaignActivityID As Integer) As OutreachCampaignActivity
        Return DataServicesFactory.GetInventoryDataservice.GetOutreachCampaignActivityByID(OutreachCampaignActivityID)
    End Function
    ''' <summary>
    ''' Returns the instance the service gives back rather than the argument, so callers should use
    ''' the return value.
    ''' </summary>
    Public Shared Function Save(OutreachCampaignActivity As OutreachCampaignActivity) As OutreachCampaignActivity

        Dim _outreachCampaignActivity As OutreachCampaignActivity = DataServicesFactory.GetInventoryDataservice().InsertOrUpdateOutreachCampaignActivity(OutreachCampaignActivity)
        Return _outreachCampaignActivity
    End Function
End Class
