' Serializable row describing one vendor for a mass communication. It holds identity values (ID,
' WicID, Name, Parent) and several descriptive strings: area, store type, peer group, local agency
' and status. It also holds delivery flags for email and print, an email address, two postal
' addresses, an attention line and a free-form string dictionary. Every property is a plain
' get/set wrapper over its backing field with no checks. Each one is a DataMember, so the whole
' item is serialized together.
Imports System.Runtime.Serialization
<DataContract()>
Public Class MassVendorCommunicationItem

    Private m_ID As Integer

    <DataMember()>
    Public Property ID As Integer
        Get
            Return Me.m_ID
        End Get
        Set(value As Integer)
            Me.m_ID = value
        End Set
    End Property

    ''' <summary>
    ''' Kept as text rather than a number, unlike ID, so the value is held exactly as given.
    ''' </summary>
    Private m_WicID As String

    <DataMember()>
    Public Property WicID As String
        Get
            Return Me.m_WicID
        End Get
        Set(value As String)
            Me.m_WicID = value
        End Set
    End Property

    Private m_Name As String

    <DataMember()>
    Public Property Name As String
        Get
            Return Me.m_Name
        End Get
        Set(value As String)
            Me.m_Name = value
        End Set
    End Property

    ''' <summary>
    ''' Holds only a name string. The parent's postal address lives separately in ParentAddress.
    ''' </summary>
    Private m_Parent As String

    <DataMember()>
    Public Property Parent As String
        Get
            Return Me.m_Parent
        End Get
        Set(value As String)
            Me.m_Parent = value
        End Set
    End Property

    Private m_CommunicationPreference As String

    <DataMember()>
    Public Property CommunicationPreference As String
        Get
            Return Me.m_CommunicationPreference
        End Get
        Set(value As String)
            Me.m_CommunicationPreference = value
        End Set
    End Property


    Private m_GeographicArea As String

    <DataMember()>
    Public Property GeographicArea As String
        Get
            Return Me.m_GeographicArea
        End Get
        Set(value As String)
            Me.m_GeographicArea = value
        End Set
    End Property

    Private m_StoreType As String

    <DataMember()>
    Public Property StoreType As String
        Get
            Return Me.m_StoreType
        End Get
        Set(value As String)
            Me.m_StoreType = value
        End Set
    End Property

    Private m_PeerGroup As String

    <DataMember()>
    Public Property PeerGroup As String
        Get
            Return Me.m_PeerGroup
        End Get
        Set(value As String)
            Me.m_PeerGroup = value
        End Set
    End Property

    Private m_LocalAgency As String

    <DataMember()>
    Public Property LocalAgency As String
        Get
            Return Me.m_LocalAgency
        End Get
        Set(value As String)
            Me.m_LocalAgency = value
        End Set
    End Property

    Private m_VendorStatus As String

    <DataMember()>
    Public Property VendorStatus As String
        Get
            Return Me.m_VendorStatus
        End Get
        Set(value As String)
            Me.m_VendorStatus = value
        End Set
    End Property

    ''' <summary>
    ''' Email, EmailEnabled and Print are independent flags. No setter keeps them consistent with
    ''' each other or with EmailAddress, so callers must do that.
    ''' </summary>
    Private m_Email As Boolean

    <DataMember()>
    Public Property Email As Boolean
        Get
            Return Me.m_Email
        End Get
        Set(value As Boolean)
            Me.m_Email = value
        End Set
    End Property

    Private m_EmailEnabled As Boolean

    <DataMember()>
    Public Property EmailEnabled As Boolean
        Get
            Return Me.m_EmailEnabled
        End Get
        Set(value As Boolean)
            Me.m_EmailEnabled = value
        End Set
    End Property

    ''' <summary>
    ''' Not checked against Email or EmailEnabled, so it may be Nothing even when Email is True.
    ''' </summary>
    Private m_EmailAddress As String

    <DataMember()>
    Public Property EmailAddress As String
        Get
            Return Me.m_EmailAddress
        End Get
        Set(value As String)
            Me.m_EmailAddress = value
        End Set
    End Property

    Private m_Print As Boolean

    <DataMember()>
    Public Property Print As Boolean
        Get
            Return Me.m_Print
        End Get
        Set(value As Boolean)
            Me.m_Print = value
        End Set
    End Property

    ''' <summary>
    ''' Two separate addresses are held, one for the parent and one for this item. Neither falls
    ''' back to the other when it is unset.
    ''' </summary>
    Private m_ParentAddress As Address

    <DataMember()>
    Public Property ParentAddress As Address
        Get
            Return Me.m_ParentAddress
        End Get
        Set(value As Address)
            Me.m_ParentAddress = value
        End Set
    End Property

    Private m_Address As Address

    <DataMember()>
    Public Property Address As Address
        Get
            Return Me.m_Address
        End Get
        Set(value As Address)
            Me.m_Address = value
        End Set
    End Property


    Private m_Attn As String

    <DataMember()>
    Public Property Attn As String
        Get
            Return Me.m_Attn
        End Get
        Set(value As String)
            Me.m_Attn = value
        End Set
    End Property

    ''' <summary>
    ''' Starts as an empty dictionary, so a newly constructed item never returns Nothing here.
    ''' Deserialization does not run field initializers, though, and the setter accepts Nothing. A
    ''' deserialized item can therefore hold Nothing when the payload lacks this member.
    ''' </summary>
    Private m_DataDictionary As New Dictionary(Of String, String)

    ''' <summary>
    ''' Setting this replaces the whole dictionary object; keys are not merged.
    ''' </summary>
    <DataMember()>
    Public Property DataDictionary As Dictionary(Of String, String)
        Get
            Return Me.m_DataDictionary
        End Get
        Set(value As Dictionary(Of String, String))
            Me.m_DataDictionary = value
        End Set
    End Property

End Class
