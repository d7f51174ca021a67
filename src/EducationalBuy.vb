' Holds an educational buy linked to one vendor and one mock participant, and keeps both ends of
' each link in step. Assigning a Vendor or MockParticipant moves this buy between the parents'
' EducationalBuys collections and copies the parent's ID, while assigning a different ID drops a
' loaded parent that no longer matches. Detail rows live in a FixupCollection whose change events
' point each added detail back at this buy. Saving forwards to the vendor data service, with or
' without an explicit server ID.
Imports System.Collections
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Runtime.Serialization
Imports Tormevo.Framework
Imports Tormevo.Framework.Extensions
Imports Tormevo.Framework.Configuration
Imports System.Transactions

<DataContract()> _
Public Class EducationalBuy
    Inherits ModelBase

    <DataMember()> _
    Public Overridable Property VendorID As Integer
        Get
            Return Me._VendorID
        End Get
        Set(value As Integer)
            ' Only a changed ID does anything. A loaded vendor with another ID is dropped first,
            ' which runs FixupVendor and removes this buy from that vendor's EducationalBuys; for
            ' example, setting VendorID from 3 to 7 clears vendor 3 and then stores 7.
            If Not Object.Equals(Me._VendorID, value) Then
                If Me.Vendor IsNot Nothing AndAlso Not Object.Equals(Me.Vendor.ID, value) Then
                    Me.Vendor = Nothing
                End If
                Me._VendorID = value
            End If
        End Set
    End Property
    Private _VendorID As Integer

    ''' <summary> Gets or sets Mock Participant Identifier </summary>
    <DataMember()> _
    Public Overridable Property MockParticipantID As Integer
        Get
            Return Me._MockParticipantID
        End Get
        Set(value As Integer)
            ' Same rule for the mock participant ID and its loaded participant.
            If Not Object.Equals(Me._MockParticipantID, value) Then
                If Me.MockParticipant IsNot Nothing AndAlso Not Object.Equals(Me.MockParticipant.ID, value) Then
                    Me.MockParticipant = Nothing
                End If
                Me._MockParticipantID = value
            End If
        End Set
    End Property
    Private _MockParticipantID As Integer

    ''' <summary> Gets or sets Mock Participant </summary>
    Public Overridable Property MockParticipant() As MockParticipant
        Get
            Return Me._MockParticipant
        End Get
        Set(value As MockParticipant)
            If Not Object.ReferenceEquals(Me._MockParticipant, value) Then
                ' The field is assigned before the fixup runs, so when the fixup sets
                ' MockParticipantID, that setter sees a participant whose ID matches and leaves it
                ' in place.
                Dim previousValue = Me._MockParticipant
                Me._MockParticipant = value
                FixupMockParticipant(previousValue)
            End If
        End Set
    End Property
    Private _MockParticipant As MockParticipant

    ''' <summary> Gets or sets Vendor </summary>
    Public Overridable Property Vendor() As Vendor
        Get
            Return Me._Vendor
        End Get
        Set(value As Vendor)
            If Not Object.ReferenceEquals(Me._Vendor, value) Then
                Dim previousValue = Me._Vendor
                ' _Vendor is assigned before FixupVendor, so the VendorID setter it triggers finds
                ' a matching vendor and does not clear it again.
                Me._Vendor = value
                FixupVendor(previousValue)
            End If
        End Set
    End Property
    Private _Vendor As Vendor

    ''' <summary> Gets or sets educational buy details </summary>
    <DataMember()> _
    Public Overridable Property EducationalBuyDetails() As ICollection(Of EducationalBuyDetail)
        Get
            ' Created on first read with the fixup handler attached, so details added through this
            ' property get their EducationalBuy set.
            If Me._EducationalBuyDetails Is Nothing Then
                Dim newCollection = New FixupCollection(Of EducationalBuyDetail)()
                AddHandler newCollection.CollectionChanged, AddressOf FixupEducationalBuyDetails
                Me._EducationalBuyDetails = newCollection
            End If
            Return Me._EducationalBuyDetails
        End Get
        Set(value As ICollection(Of EducationalBuyDetail))
            If Not Object.ReferenceEquals(Me._EducationalBuyDetails, value) Then
                ' The handler moves from the old collection to the new one. A collection that is
                ' not a FixupCollection gets no handler, and items already inside an assigned
                ' collection are not fixed up, because only later changes raise CollectionChanged.
                Dim oldCollection = TryCast(Me._EducationalBuyDetails, FixupCollection(Of EducationalBuyDetail))
                If oldCollection IsNot Nothing Then
                    RemoveHandler oldCollection.CollectionChanged, AddressOf FixupEducationalBuyDetails
                End If
                Me._EducationalBuyDetails = value
                Dim newCollection = TryCast(value, FixupCollection(Of EducationalBuyDetail))
                If newCollection IsNot Nothing Then
                    AddHandler newCollection.CollectionChanged, AddressOf FixupEducationalBuyDetails
                End If
            End If
        End Set
    End Property
    Private _EducationalBuyDetails As ICollection(Of EducationalBuyDetail)


    ''' <summary> Gets or sets educational buy food instrument details </summary>
    <DataMember()> _
    Public Overridable Property EducationalBuyFoodInstrumentDetails() As ICollection(Of EducationalBuyFoodInstrumentDetail)
        Get
            If Me.m_EducationalBuyFoodInstrumentDetails Is Nothing Then
                ' No handler is attached, so food instrument details are not pointed back at this
                ' buy.
                Me.m_EducationalBuyFoodInstrumentDetails = New FixupCollection(Of EducationalBuyFoodInstrumentDetail)()
            End If
            Return Me.m_EducationalBuyFoodInstrumentDetails
        End Get
        Set(value As ICollection(Of EducationalBuyFoodInstrumentDetail))
            Me.m_EducationalBuyFoodInstrumentDetails = value
        End Set
    End Property
    Private m_EducationalBuyFoodInstrumentDetails As ICollection(Of EducationalBuyFoodInstrumentDetail)


#Region "Save and fetch data"

    ''' <summary> Save the provided educational buy in the db </summary>
    Public Shared Function InsertOrUpdateEducationalBuy(_EducationalBuy As EducationalBuy) As EducationalBuy
        ' Forwards to the overload with a server ID of 1.
        Return InsertOrUpdateEducationalBuy(1, _EducationalBuy)
    End Function

    Public Shared Function InsertOrUpdateEducationalBuy(ServerID As Integer, _EducationalBuy As EducationalBuy) As EducationalBuy
        Dim vendordataservice As IVendorDataService = DataServicesFactory.GetVendorDataservice()
        Return vendordataservice.InsertOrUpdateEducationalBuyByServerID(ServerID, _EducationalBuy)
    End Function

#End Region

    Private Sub FixupMockParticipant(previousValue As MockParticipant)
        If previousValue IsNot Nothing AndAlso previousValue.EducationalBuys.Contains(Me) Then
            previousValue.EducationalBuys.Remove(Me)
        End If
        If Me.MockParticipant IsNot Nothing Then
            If Not Me.MockParticipant.EducationalBuys.Contains(Me) Then
                Me.MockParticipant.EducationalBuys.Add(Me)
            End If

            If Not Object.Equals(Me.MockParticipantID, Me.MockParticipant.ID) Then
                Me.MockParticipantID = Me.MockParticipant.ID
            End If
        End If
    End Sub

    ''' <summary>
    ''' FixupVendor has no branch for Nothing, so clearing the vendor leaves VendorID unchanged.
    ''' </summary>
    Private Sub FixupVendor(previousValue As Vendor)
        If previousValue IsNot Nothing AndAlso previousValue.EducationalBuys.Contains(Me) Then
            previousValue.EducationalBuys.Remove(Me)
        End If
        If Me.Vendor IsNot Nothing Then
            If Not Me.Vendor.EducationalBuys.Contains(Me) Then
                Me.Vendor.EducationalBuys.Add(Me)
            End If

            If Not Object.Equals(Me.VendorID, Me.Vendor.ID) Then
                Me.VendorID = Me.Vendor.ID
            End If
        End If
    End Sub

    Private Sub FixupEducationalBuyDetails(sender As Object, e As System.Collections.Specialized.NotifyCollectionChangedEventArgs)

        If e.NewItems IsNot Nothing Then
            For Each addedItem As EducationalBuyDetail In e.NewItems
                addedItem.EducationalBuy = Me
            Next
        End If

        If e.OldItems IsNot Nothing Then
            For Each removedItem As EducationalBuyDetail In e.OldItems
                ' A removed detail is cleared only if it still points at this buy, so a detail
                ' that has already moved to another buy keeps its new parent.
                If removedItem.EducationalBuy Is Me Then
                    removedItem.EducationalBuy = Nothing
                End If
            Next
        End If
    End Sub

End Class
