' Describes one kind of violation (type, descriptions, category, optional review period, active
' flag, tip code) along with its list of penalties, and handles loading and saving it through the
' vendor data service. Each penalty added to ViolationPenalties gets this violation's ID through a
' collection-changed handler, so the object graph stays linked before saving. The display
' properties take their text from the configured violation-type lookup. The shared functions and
' Save each fetch a data service from DataServicesFactory and pass the call straight on.
Imports System.Runtime.Serialization

Public Class Violation
    Inherits ModelBase

#Region "Scalar Properties"
    <DataMember()> _
    Public Overridable Property ctViolationTypeID() As Integer
        Get
            Return _ctViolationTypeID
        End Get
        Set(value As Integer)
            _ctViolationTypeID = value
        End Set
    End Property
    Private _ctViolationTypeID As Integer

    <DataMember()> _
    Public Overridable Property ShortDescription() As String
        Get
            Return _ShortDescription
        End Get
        Set(value As String)
            _ShortDescription = value
        End Set
    End Property
    Private _ShortDescription As String

    <DataMember()> _
    Public Overridable Property Description() As String
        Get
            Return _Description
        End Get
        Set(value As String)
            _Description = value
        End Set
    End Property
    Private _Description As String

    <DataMember()> _
    Public Overridable Property Category() As String
        Get
            Return _Category
        End Get
        Set(value As String)
            _Category = value
        End Set
    End Property
    Private _Category As String

    <DataMember()> _
    Public Overridable Property ReviewPeriod() As Nullable(Of Integer)
        Get
            Return _ReviewPeriod
        End Get
        Set(value As Nullable(Of Integer))
            _ReviewPeriod = value
        End Set
    End Property
    Private _ReviewPeriod As Nullable(Of Integer)

    <DataMember()> _
    Public Overridable Property IsActive() As Boolean
        Get
            Return _IsActive
        End Get
        Set(value As Boolean)
            _IsActive = value
        End Set
    End Property
    Private _IsActive As Boolean

    <DataMember()> _
    Public Overridable Property TipCode() As String
        Get
            Return _TipCode
        End Get
        Set(value As String)
            _TipCode = value
        End Set
    End Property
    Private _TipCode As String

#End Region


#Region "Display Properties"

    ''' <summary>
    ''' Builds a short label from the first letter of the type name and the ID, so type "Fine" with
    ''' ID 7 gives "F007" and ID 1234 gives "F1234". With no type name the label is the ID alone,
    ''' for example "007".
    ''' </summary>
    Public ReadOnly Property IdDisplay() As String
        Get
            ' IsNullOrEmpty also covers the Nothing that ViolationTypeName returns when no lookup
            ' entry matches, so Substring never runs on an empty name.
            Dim BeginChar As String = If(String.IsNullOrEmpty(ViolationTypeName), String.Empty, ViolationTypeName.Substring(0, 1))
            Dim ID As String = String.Empty

            ' Only IDs below 1000 are padded, to three digits, and larger IDs keep their full
            ' width.
            If Me.ID < 1000 Then
                ID = Me.ID.ToString().PadLeft(3, "0"c)
            Else
                ID = Me.ID.ToString()
            End If

            Return BeginChar + ID
        End Get
    End Property

    ''' <summary>
    ''' Looks up the type name in the configured ViolationTypes list by ctViolationTypeID. An ID of
    ''' zero or less skips the lookup and gives an empty string, while a positive ID that matches no
    ''' entry gives Nothing from FirstOrDefault.
    ''' </summary>
    Public ReadOnly Property ViolationTypeName() As String
        Get
            Dim ReturnString As String = String.Empty
            If Me.ctViolationTypeID > 0 Then
                ReturnString = (From _ViolationType As Lookup.ViolationType In Configuration.Current.ViolationTypes Where _ViolationType.ID = Me.ctViolationTypeID Select _ViolationType.Name).FirstOrDefault()
            End If
            Return ReturnString
        End Get
    End Property

#End Region

#Region "Navigation Properties"

    ''' <summary>
    ''' The getter creates the collection lazily and hooks FixupViolationPenalties to it, so the
    ''' first read always returns a live FixupCollection and never Nothing.
    ''' </summary>
    Public Overridable Property ViolationPenalties() As ICollection(Of ViolationPenalty)
        Get
            If _ViolationPenalties Is Nothing Then
                Dim newCollection = New FixupCollection(Of ViolationPenalty)()
                AddHandler newCollection.CollectionChanged, AddressOf FixupViolationPenalties
                _ViolationPenalties = newCollection
            End If
            Return _ViolationPenalties
        End Get
        Set(value As ICollection(Of ViolationPenalty))
            ' The setter moves the handler from the old collection to the new one so that only one
            ' collection stamps IDs. A collection that is not a FixupCollection gets no handler,
            ' so penalties added to it keep their own ViolationID.
            If Not ReferenceEquals(_ViolationPenalties, value) Then
                Dim previousCollection = TryCast(_ViolationPenalties, FixupCollection(Of ViolationPenalty))
                If previousCollection IsNot Nothing Then
                    RemoveHandler previousCollection.CollectionChanged, AddressOf FixupViolationPenalties
                End If
                _ViolationPenalties = value
                Dim collection = TryCast(value, FixupCollection(Of ViolationPenalty))
                If collection IsNot Nothing Then
                    AddHandler collection.CollectionChanged, AddressOf FixupViolationPenalties
                End If
            End If
        End Set
    End Property
    Private _ViolationPenalties As ICollection(Of ViolationPenalty)

    ''' <summary>
    ''' Runs on each change to the penalty collection and copies this violation's current ID into
    ''' every added penalty. A penalty added while ID is still 0 is stamped 0 and is not updated
    ''' when ID changes later.
    ''' </summary>
    Private Sub FixupViolationPenalties(sender As Object, e As System.Collections.Specialized.NotifyCollectionChangedEventArgs)
        If e.NewItems IsNot Nothing Then
            For Each item As ViolationPenalty In e.NewItems
                item.ViolationID = ID
            Next
        End If

        If e.OldItems IsNot Nothing Then
            For Each item As ViolationPenalty In e.OldItems
            Next
        End If
    End Sub

#End Region

#Region "Custom Functions"
    Public Shared Function GetViolationPenalties(ViolationID As Integer) As List(Of ViolationPenalty)
        ' Each shared helper gets a fresh data service from the factory and returns that service's
        ' result unchanged.
        Dim iDataService = DataServicesFactory.GetVendorDataservice
        Return iDataService.GetViolationPenalties(ViolationID)
    End Function

    Public Shared Function GetViolation(ViolationId As Integer) As Violation
        Dim iDataService = DataServicesFactory.GetVendorDataservice
        Return iDataService.GetViolation(ViolationId)
    End Function

    Public Shared Function GetAllViolations() As List(Of Violation)
        Dim iDataService = DataServicesFactory.GetVendorDataservice
        Return iDataService.GetViolations(False) '// Get ALL sanctions, active and inactive
    End Function

    Public Shared Function GetViolations() As List(Of Violation)
        Dim iDataService = DataServicesFactory.GetVendorDataservice
        Return iDataService.GetViolations(True) '// Only get active sanctions
    End Function

    Public Shared Function GetIsViolationUsed(ViolationId As Integer) As Boolean
        Dim iDataService = DataServicesFactory.GetVendorDataservice
        Return iDataService.GetIsViolationUsed(ViolationId)

    End Function

    Public Shared Sub SoftDeleteViolation(ViolationId As Integer)
        Dim iDataService = DataServicesFactory.GetVendorDataservice
        iDataService.SoftDeleteViolation(ViolationId)

    End Sub

    Public Shared Function GetNextViolationID() As Integer
        Dim iDataService = DataServicesFactory.GetVendorDataservice
        Return iDataService.GetNextViolationID()
    End Function

    ''' <summary>
    ''' Saves through InsertOrUpdateViolation and returns the ID of the object the service gives
    ''' back, so a new violation's assigned ID reaches the caller.
    ''' </summary>
    Function Save() As Integer
        ' For type ID 3 the penalties are cleared before saving. Setting the property to Nothing
        ' also unhooks the old collection, and the next read creates a new empty one.
        If (ctViolationTypeID = 3) Then
            ViolationPenalties = Nothing
        End If

        Dim newViolation As New Model.Violation
        newViolation = DataServicesFactory.GetVendorDataservice.InsertOrUpdateViolation(Me)
        Return newViolation.ID
    End Function

#End Region

End Class
