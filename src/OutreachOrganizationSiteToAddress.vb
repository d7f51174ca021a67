''' <summary>
'''  Model Class for OutreachOrganizationSiteToAddress.
''' </summary>
<System.Runtime.Serialization.DataContract()>
Public Class OutreachOrganizationSiteToAddress
    Inherits ModelBase


#Region "Properties"
    ''' <summary>
    ''' Gets or sets the Outreach Organization Site ID
    ''' </summary>
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property OutreachOrganizationSiteID() As Integer
        Get
            Return _outreachOrganizationSiteID
        End Get
        Set(value As Integer)
            ' Object.Equals compares the boxed integer values, so setting the same ID again
            ' changes nothing.
            If (Not Object.Equals(_outreachOrganizationSiteID, value)) Then
                ' A loaded site whose ID differs from the new value is dropped, so the reference
                ' and the ID cannot disagree. For example, with site 7 loaded, setting 9 clears
                ' the site. Clearing it runs FixupOutreachOrganizationSite, which removes this
                ' link from site 7's collection and, because the site is now Nothing, leaves the
                ' ID alone.
                If (OutreachOrganizationSite IsNot Nothing AndAlso Not Object.Equals(OutreachOrganizationSite.ID, value)) Then
                    OutreachOrganizationSite = Nothing
                End If
                ' The ID is stored only after any stale site is cleared, so the fixup above never
                ' sees the new ID half-applied.
                _outreachOrganizationSiteID = value
            End If
        End Set
    End Property
    Private _outreachOrganizationSiteID As Integer

    ''' <summary>
    ''' Gets or sets the Address ID
    ''' </summary>
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property AddressID() As Integer
        Get
            Return _addressID
        End Get
        Set(value As Integer)
            If (Not Object.Equals(_addressID, value)) Then
                ' Same rule as OutreachOrganizationSiteID: an Address whose ID differs from the
                ' new value is cleared. FixupAddress does nothing when Address is Nothing.
                If (Address IsNot Nothing AndAlso Not Object.Equals(Address.ID, value)) Then
                    Address = Nothing
                End If
                _addressID = value
            End If
        End Set
    End Property
    Private _addressID As Integer


    ''' <summary>
    ''' Get/Set Field related to Address
    ''' </summary>
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property Address() As Address
        Get
            Return _address
        End Get
        Set(value As Address)
            If (Not Object.ReferenceEquals(_address, value)) Then
                Dim previousValue As Address = _address
                _address = value
                ' The fixup runs after _address holds the new value, because FixupAddress reads
                ' the Address property.
                FixupAddress(previousValue)
            End If
        End Set
    End Property
    Private _address As Address


    ''' <summary>
    ''' Get/Set Field related to OutreachOrganizationSite
    ''' </summary>
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property OutreachOrganizationSite() As OutreachOrganizationSite
        Get
            Return _outreachOrganizationSite
        End Get
        Set(value As OutreachOrganizationSite)
            If (Not Object.ReferenceEquals(_outreachOrganizationSite, value)) Then
                Dim previousValue As OutreachOrganizationSite = _outreachOrganizationSite
                _outreachOrganizationSite = value
                FixupOutreachOrganizationSite(previousValue)
            End If
        End Set
    End Property
    Private _outreachOrganizationSite As OutreachOrganizationSite

#End Region


#Region " Double-Link Fixup Methods  "

    ''' <summary>
    ''' Only syncs AddressID, because Address is not given a collection of links to update. Setting
    ''' Address to Nothing leaves AddressID unchanged.
    ''' </summary>
    Private Sub FixupAddress(ByVal previousValue As Address)
        If (Address IsNot Nothing) Then

            If (Not Object.Equals(AddressID, Address.ID)) Then
                ' The AddressID setter then finds Address.ID equal to the value, so it keeps
                ' Address instead of clearing it, and no loop starts.
                AddressID = Address.ID
            End If
        End If
    End Sub

    Private Sub FixupOutreachOrganizationSite(ByVal previousValue As OutreachOrganizationSite)
        ' Detaches this link from the old site's OutreachOrganizationSiteToAddresses when it is
        ' listed there.
        If (Not previousValue Is Nothing AndAlso previousValue.OutreachOrganizationSiteToAddresses.Contains(Me)) Then
            previousValue.OutreachOrganizationSiteToAddresses.Remove(Me)
        End If

        If (OutreachOrganizationSite IsNot Nothing) Then
            If (Not OutreachOrganizationSite.OutreachOrganizationSiteToAddresses.Contains(Me)) Then
                ' Contains guards against a duplicate entry when the new site already holds this
                ' link.
                OutreachOrganizationSite.OutreachOrganizationSiteToAddresses.Add(Me)
            End If

            If (Not Object.Equals(OutreachOrganizationSiteID, OutreachOrganizationSite.ID)) Then
                ' Copying the site's ID goes through the setter. There,
                ' OutreachOrganizationSite.ID already equals the value, so the site is kept.
                OutreachOrganizationSiteID = OutreachOrganizationSite.ID
            End If
        End If
    End Sub

#End Region

End Class
