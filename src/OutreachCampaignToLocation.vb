''' <summary>
'''  Model Class for OutreachCampaignToLocation.
''' </summary>
<System.Runtime.Serialization.DataContract()>
Public Class OutreachCampaignToLocation
    Inherits ModelBase


#Region "Properties"
    ''' <summary>
    ''' Gets or sets the Outreach Campaign ID
    ''' </summary>
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property OutreachCampaignID() As Integer
        Get
            Return _OutreachCampaignID
        End Get
        Set(value As Integer)
            _OutreachCampaignID = value
        End Set
    End Property
    Private _OutreachCampaignID As Integer

    ''' <summary>
    ''' Gets or sets the State Agency ID
    ''' </summary>
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property StateAgencyID() As Integer
        Get
            Return _StateAgencyID
        End Get
        Set(value As Integer)
            _StateAgencyID = value
        End Set
    End Property
    Private _StateAgencyID As Integer

    ''' <summary>
    ''' Gets or sets the Local Agency ID
    ''' </summary>
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property LocalAgencyID() As Integer
        Get
            Return _LocalAgencyID
        End Get
        Set(value As Integer)
            _LocalAgencyID = value
        End Set
    End Property
    Private _LocalAgencyID As Integer

    ''' <summary>
    ''' Gets or sets the Clinic ID
    ''' </summary>
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property ClinicID() As Integer
        Get
            Return _ClinicID
        End Get
        Set(value As Integer)
            _ClinicID = value
        End Set
    End Property
    Private _ClinicID As Integer


    ''' <summary>
    ''' Get/Set Field related to OutreachCampaign
    ''' </summary>
    Public Overridable Property OutreachCampaign() As OutreachCampaign
        Get
            Return _outreachCampaign
        End Get
        Set(value As OutreachCampaign)
            ' ReferenceEquals makes assigning the same instance again a no-op, so the fixup below
            ' runs only on a real change of campaign.
            If (Not Object.ReferenceEquals(_outreachCampaign, value)) Then
                ' The old campaign is kept before it is overwritten so the fixup can take this
                ' link out of that campaign's collection.
                Dim previousValue As OutreachCampaign = _outreachCampaign
                _outreachCampaign = value
                ' The fixup runs after the field is set, so inside it OutreachCampaign already
                ' returns the new campaign.
                FixupOutreachCampaign(previousValue)
            End If
        End Set
    End Property
    Private _outreachCampaign As OutreachCampaign

#End Region


#Region " Double-Link Fixup Methods  "

    Private Sub FixupOutreachCampaign(ByVal previousValue As OutreachCampaign)
        ' Takes this link out of the previous campaign's OutreachCampaignToLocations, but only if
        ' it is listed there. When the property is set to Nothing, this is the only step that
        ' runs, and OutreachCampaignID keeps its old value.
        If (Not previousValue Is Nothing AndAlso previousValue.OutreachCampaignToLocations.Contains(Me)) Then
            previousValue.OutreachCampaignToLocations.Remove(Me)
        End If

        If (OutreachCampaign IsNot Nothing) Then
            ' The Contains check stops this link from being added twice when the new campaign
            ' already lists it.
            If (Not OutreachCampaign.OutreachCampaignToLocations.Contains(Me)) Then
                OutreachCampaign.OutreachCampaignToLocations.Add(Me)
            End If

            ' Object.Equals boxes both integers and compares their values. For example, a campaign
            ' with ID 12 and OutreachCampaignID 0 leaves OutreachCampaignID at 12, so the key and
            ' the reference agree.
            If (Not Object.Equals(OutreachCampaignID, OutreachCampaign.ID)) Then
                OutreachCampaignID = OutreachCampaign.ID
            End If
        End If
    End Sub

#End Region

End Class
