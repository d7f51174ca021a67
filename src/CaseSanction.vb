' Models a sanction recorded against a case file: its dates, the claim amount, and optional IDs
' for status, term and type, which resolve lazily to entries in the configured lookup lists.
' Individuals under the sanction are held in a collection that is created on first read. Save and
' the two individual-status calls go through the family data service, obtained from
' DataServicesFactory each time. Those two calls take no arguments, so the service decides which
' records they affect.
Imports System.Runtime.Serialization

<DataContract> _
Public Class CaseSanction
    Inherits ModelBase

    <DataMember> _
    Public Overridable Property CaseFileID As Integer

    <DataMember> _
    Public Overridable Property SanctionDate As Nullable(Of DateTime)

    <DataMember> _
    Public Overridable Property NotificationDate As Nullable(Of DateTime)

    <DataMember> _
    Public Overridable Property ctSanctionTypeID As Nullable(Of Integer)
    <DataMember> _
    Public Overridable Property ctSanctionTermID As Nullable(Of Integer)
    ''' <summary>
    ''' Unlike the other dates, the estimated term date is kept as a string, so it is not parsed or
    ''' checked here.
    ''' </summary>
    <DataMember> _
    Public Overridable Property EstTermDate As String

    <DataMember> _
    Public Overridable Property TotalClaimAmount As Nullable(Of Decimal)

    <DataMember> _
    Public Overridable Property ClaimDueDate As Nullable(Of DateTime)

    <DataMember> _
    Public Overridable Property lkSanctionStatusID As Nullable(Of Integer)

    <DataMember> _
    Public Overridable Property Active As Nullable(Of Boolean)

    <DataMember> _
    Public Overridable Property CommentThreadID As Nullable(Of Integer)

    Public Property SanctionStatus As Lookup.SanctionStatus
        Get
            ' lkSanctionStatusID is nullable, so a null ID gives a null comparison, which the If
            ' treats as false. An ID of 0 also fails the test, so in both cases the status stays
            ' Nothing. Any other ID must match exactly one configured status or Single throws. For
            ' example, ID 3 with one status whose ID is 3 loads and caches that entry.
            If m_SanctionStatus Is Nothing AndAlso Me.lkSanctionStatusID <> 0 Then
                m_SanctionStatus = (From _Item As Lookup.SanctionStatus In Configuration.Current.SanctionStatuses
                                Where _Item.ID = Me.lkSanctionStatusID).Single
            End If
            Return m_SanctionStatus
        End Get
        Set(value As Lookup.SanctionStatus)
            m_SanctionStatus = value
            ' Nothing cannot be set here, because its ID is read. The cached object is not
            ' reloaded if the ID is later changed directly.
            Me.lkSanctionStatusID = value.ID
        End Set
    End Property
    Private m_SanctionStatus As Lookup.SanctionStatus

    Public Property SanctionTerm As Lookup.SanctionTerm
        Get
            ' Same lazy, cached lookup as SanctionStatus, against the configured sanction terms.
            If m_SanctionTerm Is Nothing AndAlso Me.ctSanctionTermID <> 0 Then
                m_SanctionTerm = (From _Item As Lookup.SanctionTerm In Configuration.Current.SanctionTerms
                                Where _Item.ID = Me.ctSanctionTermID).Single
            End If
            Return m_SanctionTerm
        End Get
        Set(value As Lookup.SanctionTerm)
            m_SanctionTerm = value
            Me.ctSanctionTermID = value.ID
        End Set
    End Property
    Private m_SanctionTerm As Lookup.SanctionTerm

    Public Property SanctionType As Lookup.SanctionType
        Get
            ' Same pattern again, for sanction types. As with term and status, a null ID or 0
            ' means no lookup is done.
            If m_SanctionType Is Nothing AndAlso Me.ctSanctionTypeID <> 0 Then
                m_SanctionType = (From _Item As Lookup.SanctionType In Configuration.Current.SanctionTypes
                                Where _Item.ID = Me.ctSanctionTypeID).Single
            End If
            Return m_SanctionType
        End Get
        Set(value As Lookup.SanctionType)
            m_SanctionType = value
            Me.ctSanctionTypeID = value.ID
        End Set
    End Property
    Private m_SanctionType As Lookup.SanctionType

    Private _SanctionedIndividuals As ICollection(Of SanctionedIndividual)
    <DataMember> _
    Public Overridable Property SanctionedIndividuals As ICollection(Of SanctionedIndividual)
        Get
            ' Created on first read. Unlike CaseInvestigation.CaseInvestigators, no
            ' CollectionChanged handler is attached here.
            If Me._SanctionedIndividuals Is Nothing Then
                Dim newCollection As FixupCollection(Of SanctionedIndividual) = New FixupCollection(Of SanctionedIndividual)()
                Me._SanctionedIndividuals = newCollection
            End If

            Return Me._SanctionedIndividuals
        End Get
        Set(value As ICollection(Of SanctionedIndividual))
            ' Assigning the same collection again is ignored; otherwise the new collection
            ' replaces the old one as given.
            If Not (Object.ReferenceEquals(Me._SanctionedIndividuals, value)) Then
                Dim _oldValue As FixupCollection(Of SanctionedIndividual) = TryCast(Me._SanctionedIndividuals, FixupCollection(Of SanctionedIndividual))

                If (_oldValue IsNot Nothing) Then
                End If

                Me._SanctionedIndividuals = value
                Dim newCollection As FixupCollection(Of SanctionedIndividual) = TryCast(value, FixupCollection(Of SanctionedIndividual))

                If (newCollection IsNot Nothing) Then
                End If
            End If
        End Set
    End Property

    Public Shared Function Save(_CaseSanction As CaseSanction) As Integer
        Dim _FamilyDataService As IFamilyDataService = DataServicesFactory.GetFamilyDataservice
        Return _FamilyDataService.SaveCaseSanction(_CaseSanction)
    End Function

    Public Shared Sub SetIndividualDQTest()
        Dim _FamilyDataService As IFamilyDataService = DataServicesFactory.GetFamilyDataservice
        _FamilyDataService.SetIndividualDQStatus()
    End Sub

    Public Shared Sub RemoveIndividualDQStatus()
        Dim _FamilyDataService As IFamilyDataService = DataServicesFactory.GetFamilyDataservice
        _FamilyDataService.RemoveIndividualDQStatus()
    End Sub

End Class
