' Template for vendor communications that owns two child collections, VendorCommunications and
' Communications, and keeps each child's back-reference matching its membership. Each collection
' is created on first read as a FixupCollection with a CollectionChanged handler attached.
' Replacing a collection moves that handler from the old FixupCollection to the new one. The
' handlers point added items at this template and clear removed items that still point here.
' Together with VendorCommunication's setters this forms a two-way link: adding to the collection
' sets the child's template, and setting a child's template adds it to the collection.
Imports System.Collections.Specialized

Public Class VendorCommunicationTemplate
    Inherits ModelBase

    Public Overridable Property ctVendorCommunicationTemplateTypeID As Integer

    Public Overridable Property Name As String

    Public Overridable Property Description As String

    Public Overridable Property Location As String

    ''' <summary>
    ''' Both flags are nullable, so an unset value stays distinct from False.
    ''' </summary>
    Public Overridable Property PrintOnly As Nullable(Of Boolean)

    Public Overridable Property IsActive As Nullable(Of Boolean)

    Public Overridable Property VendorCommunications As ICollection(Of VendorCommunication)
        Get
            ' Created on first read, so the getter never returns Nothing unless Nothing was
            ' assigned through the setter.
            If _VendorCommunications Is Nothing Then
                Dim newCollection As New FixupCollection(Of VendorCommunication)
                AddHandler newCollection.CollectionChanged, AddressOf FixupVendorCommunications
                _VendorCommunications = newCollection
            End If
            Return _VendorCommunications
        End Get
        Set(value As ICollection(Of VendorCommunication))
            ' Reassigning the collection already held returns early, so the handler is never
            ' attached twice.
            If _VendorCommunications IsNot value Then
                Dim previousValue As FixupCollection(Of VendorCommunication) = TryCast(_VendorCommunications, FixupCollection(Of VendorCommunication))
                If previousValue IsNot Nothing Then
                    RemoveHandler previousValue.CollectionChanged, AddressOf FixupVendorCommunications
                End If
                _VendorCommunications = value
                ' A plain ICollection that is not a FixupCollection is stored but not watched, so
                ' adds and removes on it leave back-references untouched.
                Dim newValue As FixupCollection(Of VendorCommunication) = TryCast(value, FixupCollection(Of VendorCommunication))
                If newValue IsNot Nothing Then
                    AddHandler newValue.CollectionChanged, AddressOf FixupVendorCommunications
                End If
            End If
        End Set
    End Property
    Private _VendorCommunications As ICollection(Of VendorCommunication)

    Public Overridable Property Communications As ICollection(Of Communication)
        Get
            If _Communications Is Nothing Then
                Dim newCollection As New FixupCollection(Of Communication)
                AddHandler newCollection.CollectionChanged, AddressOf FixupCommunications
                _Communications = newCollection
            End If
            Return _Communications
        End Get
        Set(value As ICollection(Of Communication))
            If _Communications IsNot value Then
                Dim previousValue As FixupCollection(Of Communication) = TryCast(_Communications, FixupCollection(Of Communication))
                If previousValue IsNot Nothing Then
                    RemoveHandler previousValue.CollectionChanged, AddressOf FixupCommunications
                End If
                _Communications = value
                Dim newValue As FixupCollection(Of Communication) = TryCast(value, FixupCollection(Of Communication))
                If newValue IsNot Nothing Then
                    AddHandler newValue.CollectionChanged, AddressOf FixupCommunications
                End If
            End If
        End Set
    End Property
    Private _Communications As ICollection(Of Communication)

    Private Sub FixupVendorCommunications(ByVal sender As Object, ByVal e As NotifyCollectionChangedEventArgs)
        If e.NewItems IsNot Nothing Then
            For Each item As VendorCommunication In e.NewItems
                ' An item already pointing here stops at its setter's IsNot check. An item
                ' pointing at another template is taken out of that template's collection by
                ' VendorCommunication's fixup, which also sets its TemplateID.
                item.VendorCommunicationTemplate = Me
            Next
        End If

        If e.OldItems IsNot Nothing Then
            For Each item As VendorCommunication In e.OldItems
                ' Only items still pointing here are cleared, so an item that has already moved to
                ' another template keeps its new link.
                If item.VendorCommunicationTemplate Is Me Then
                    item.VendorCommunicationTemplate = Nothing
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Same rules as FixupVendorCommunications, applied to Communication items.
    ''' </summary>
    Private Sub FixupCommunications(ByVal sender As Object, ByVal e As NotifyCollectionChangedEventArgs)
        If e.NewItems IsNot Nothing Then
            For Each item As Communication In e.NewItems
                item.VendorCommunicationTemplate = Me
            Next
        End If

        If e.OldItems IsNot Nothing Then
            For Each item As Communication In e.OldItems
                If item.VendorCommunicationTemplate Is Me Then
                    item.VendorCommunicationTemplate = Nothing
                End If
            Next
        End If
    End Sub

End Class
