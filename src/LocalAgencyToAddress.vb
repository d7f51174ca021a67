' Links a local agency to an address and flags whether that address is for mail and whether the
' link is active. Every property is a plain field. Nothing keeps AddressID equal to Address.ID or
' LocalAgencyID in step with LocalAgency, so callers set both sides. Address is a DataMember and
' travels with the record; LocalAgency does not.
Imports System.Runtime.Serialization

<DataContract()>
<Serializable()>
Partial Public Class LocalAgencyToAddress
    Inherits ModelBase

    Private _LocalAgencyID As Int32
    <DataMember()>
    Public Property LocalAgencyID() As Int32
        Get
            Return _LocalAgencyID
        End Get
        Set(value As Int32)
            _LocalAgencyID = value
        End Set
    End Property

    Private _AddressID As Int32
    <DataMember()>
    Public Property AddressID() As Int32
        Get
            Return _AddressID
        End Get
        Set(value As Int32)
            _AddressID = value
        End Set
    End Property

    Private _IsMailingAddress As Boolean
    <DataMember()>
    Public Property IsMailingAddress() As Boolean
        Get
            Return _IsMailingAddress
        End Get
        Set(value As Boolean)
            _IsMailingAddress = value
        End Set
    End Property

    Private _IsActive As Boolean
    <DataMember()>
    Public Property IsActive() As Boolean
        Get
            Return _IsActive
        End Get
        Set(value As Boolean)
            _IsActive = value
        End Set
    End Property

    Private m_Address As Address
    <DataMember()>
    Public Property Address() As Address
        Get
            Return m_Address
        End Get
        Set(value As Address)
            m_Address = value
        End Set
    End Property

    ''' <summary>
    ''' Without DataMember, a data-contract round trip brings this back as Nothing, leaving only
    ''' LocalAgencyID.
    ''' </summary>
    Private m_LocalAgency As LocalAgency
    Public Property LocalAgency() As LocalAgency
        Get
            Return m_LocalAgency
        End Get
        Set(value As LocalAgency)
            m_LocalAgency = value
        End Set
    End Property
End Class
