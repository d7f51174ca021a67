''' <summary>
'''  Model Class for OutreachOrganizationToAddress.
''' </summary>
<System.Runtime.Serialization.DataContract()>
Public Class OutreachOrganizationToAddress
    Inherits ModelBase


#Region "Properties"

    ''' <summary>
    ''' Gets or sets the Outreach Organization ID
    ''' </summary>
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property OutreachOrganizationID() As Integer
        Get
            Return _outreachOrganizationID
        End Get
        Set(value As Integer)
            ' Object.Equals on boxed integers makes reassigning the current ID a no-op.
            If (Not Object.Equals(_outreachOrganizationID, value)) Then
                ' A loaded organization with a different ID is cleared. For example, organization
                ' 4 loaded and ID set to 5 clears it. Clearing it runs the fixup, which removes
                ' this link from organization 4's OutreachOrganizationToAddresses.
                If (OutreachOrganization IsNot Nothing AndAlso Not Object.Equals(OutreachOrganization.ID, value)) Then
                    OutreachOrganization = Nothing
                End If
                ' Stored after any clearing, so the ID always ends up as the value given.
                _outreachOrganizationID = value
            End If
        End Set
    End Property
    Private _outreachOrganizationID As Integer


    ''' <summary>
    ''' Gets or sets the Address ID
    ''' </summary>
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property AddressID() As Integer

    ''' <summary>
    ''' Get/Set Field related to Address
    ''' </summary>
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property Address() As Address
        Get
            Return _address
        End Get
        Set(value As Address)
            ' A changed reference triggers FixupAddress. Reassigning the same instance skips it.
            If (Not Object.ReferenceEquals(_address, value)) Then
                Dim previousValue As Address = _address
                _address = value
                FixupAddress(previousValue)
            End If
        End Set
    End Property
    Private _address As Address

    ''' <summary>
    ''' Get/Set Field related to OutreachOrganization
    ''' </summary>
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property OutreachOrganization() As OutreachOrganization
        Get
            Return _outreachOrganization
        End Get
        Set(value As OutreachOrganization)
            If (Not Object.ReferenceEquals(_outreachOrganization, value)) Then
                Dim previousValue As OutreachOrganization = _outreachOrganization
                _outreachOrganization = value
                FixupOutreachOrganization(previousValue)
            End If
        End Set
    End Property
    Private _outreachOrganization As OutreachOrganization
#End Region


#Region " Double-Link Fixup Methods  "

    ''' <summary>
    ''' Setting Address to Nothing leaves AddressID as it was.
    ''' </summary>
    Private Sub FixupAddress(ByVal previousValue As Address)
        If (Address IsNot Nothing) Then

            If (Not Object.Equals(AddressID, Address.ID)) Then
                ' AddressID is an auto-implemented property, so this assignment just stores the
                ' ID. Unlike OutreachOrganizationID, it does not check or clear Address.
                AddressID = Address.ID
            End If
        End If
    End Sub

    ''' <summary>
    ''' Keeps both sides of the organization link in step: the old organization loses this entry and
    ''' the new one gains it.
    ''' </summary>
    Private Sub FixupOutreachOrganization(ByVal previousValue As OutreachOrganization)
        If (Not previousValue Is Nothing AndAlso previousValue.OutreachOrganizationToAddresses.Contains(Me)) Then
            previousValue.OutreachOrganizationToAddresses.Remove(Me)
        End If

        If (OutreachOrganization IsNot Nothing) Then
            If (Not OutreachOrganization.OutreachOrganizationToAddresses.Contains(Me)) Then
                ' The Contains check prevents a second copy when the organization already lists
                ' this link.
                OutreachOrganization.OutreachOrganizationToAddresses.Add(Me)
            End If

            If (Not Object.Equals(OutreachOrganizationID, OutreachOrganization.ID)) Then
                ' Goes through the OutreachOrganizationID setter. OutreachOrganization.ID matches
                ' the value there, so the organization is not cleared again.
                OutreachOrganizationID = OutreachOrganization.ID
            End If
        End If
    End Sub

#End Region

End Class
