' Records a high-risk designation on a vendor, with effective, expiration and resolve dates plus
' assignment and removal comments. The VendorID and Vendor setters and FixupVendor keep this
' record inside the vendor's VendorHighRisks collection and keep the key in step with the vendor
' object. The reasons collection sets each added reason's parent to this record. Lookup, save and
' the batch high-risk update are handed to the vendor data service.
Imports System.ComponentModel.DataAnnotations

Public Class VendorHighRisk
    Inherits ModelBase
#Region "Properties"
    Public Overridable Shadows Property ID As Integer
    Public Overridable Property VendorID As Integer
        Get
            Return _VendorID
        End Get
        Set(ByVal value As Integer)
            ' Changing the ID to a value that differs from the attached Vendor's ID detaches the
            ' Vendor, so the object never contradicts the key. Assigning the current value does
            ' nothing.
            If Not Object.Equals(_VendorID, value) Then
                If Vendor IsNot Nothing AndAlso Not Object.Equals(Vendor.ID, value) Then
                    Vendor = Nothing
                End If
                _VendorID = value
            End If
        End Set
    End Property
    Private _VendorID As Integer
    Public Overridable Property EffectiveDate As Date
    Public Overridable Property ExpirationDate As Date?
    Public Overridable Property AssignmentComment As String
    Public Overridable Property RemovalComment As String
    Public Overridable Property ResolveDate As Date?


    Public Overridable Property Vendor As Vendor
        Get
            Return _Vendor
        End Get
        Set(ByVal value As Vendor)
            ' FixupVendor runs after _Vendor is replaced because it reads the new vendor through
            ' the property. Reassigning the same instance skips the fixup entirely.
            If Not ReferenceEquals(_Vendor, value) Then
                Dim previousValue As Vendor = _Vendor
                _Vendor = value
                FixupVendor(previousValue)
            End If
        End Set
    End Property
    Private _Vendor As Vendor
    Public Overridable Property VendorHighRiskReasons As ICollection(Of VendorHighRiskReason)
        Get
            ' The collection is created lazily with its handler attached, so reasons added before
            ' any setter call are still linked back to this record.
            If _VendorHighRiskReasons Is Nothing Then
                Dim newCollection = New FixupCollection(Of VendorHighRiskReason)()
                AddHandler newCollection.CollectionChanged, AddressOf FixupVendorHighRiskReasons
                _VendorHighRiskReasons = newCollection
            End If
            Return _VendorHighRiskReasons
        End Get
        Set(ByVal value As ICollection(Of VendorHighRiskReason))
            ' The change handler moves from the old collection to the new one, so edits to a
            ' replaced collection no longer touch this record. A plain ICollection that is not a
            ' FixupCollection gets no handler. Items already in the new collection are not
            ' relinked.
            If Not ReferenceEquals(_VendorHighRiskReasons, value) Then
                Dim previousValue = TryCast(_VendorHighRiskReasons, FixupCollection(Of VendorHighRiskReason))
                If previousValue IsNot Nothing Then
                    RemoveHandler previousValue.CollectionChanged, AddressOf FixupVendorHighRiskReasons
                End If
                _VendorHighRiskReasons = value
                Dim newValue = TryCast(value, FixupCollection(Of VendorHighRiskReason))
                If newValue IsNot Nothing Then
                    AddHandler newValue.CollectionChanged, AddressOf FixupVendorHighRiskReasons
                End If
            End If
        End Set
    End Property
    Private _VendorHighRiskReasons As ICollection(Of VendorHighRiskReason)

#End Region

#Region " Navigation Property Fixup "
    Private Sub FixupVendor(ByVal previousValue As Vendor)
        If previousValue IsNot Nothing AndAlso previousValue.VendorHighRisks.Contains(Me) Then
            previousValue.VendorHighRisks.Remove(Me)
        End If

        If Vendor IsNot Nothing Then
            If Not Vendor.VendorHighRisks.Contains(Me) Then
                Vendor.VendorHighRisks.Add(Me)
            End If

            ' This call re-enters the VendorID setter, but Vendor.ID now equals the new value, so
            ' the setter does not clear Vendor.
            If Not Object.Equals(VendorID, Vendor.ID) Then
                VendorID = Vendor.ID
            End If
        End If
    End Sub

    Private Sub FixupVendorHighRiskReasons(ByVal sender As Object, ByVal e As System.Collections.Specialized.NotifyCollectionChangedEventArgs)
        If e.NewItems IsNot Nothing Then
            For Each item As VendorHighRiskReason In e.NewItems
                item.VendorHighRisk = Me
            Next
        End If

        If e.OldItems IsNot Nothing Then
            For Each item As VendorHighRiskReason In e.OldItems
                ' Only reasons that still point here are cleared, so a reason already moved to
                ' another high risk keeps its new parent.
                If ReferenceEquals(item.VendorHighRisk, Me) Then
                    item.VendorHighRisk = Nothing
                End If
            Next
        End If
    End Sub

#End Region

#Region "Methods"

    Public Shared Function GetCurrentHighRisksByVendor(VendorID As Integer) As List(Of VendorHighRisk)
        Dim HighRisks As List(Of VendorHighRisk)

        HighRisks = DataServicesFactory.GetVendorDataservice.GetCurrentHighRisksByVendor(VendorID)

        Return HighRisks
    End Function


    Public Shared Function InsertOrUpdateHighRisk(HighRisk As VendorHighRisk) As VendorHighRisk
        Dim CurrentRisk As VendorHighRisk
        CurrentRisk = DataServicesFactory.GetVendorDataservice.InsertOrUpdateHighRisk(HighRisk)
        Return CurrentRisk
    End Function

    ''' <summary>
    ''' A VendorID of Nothing is accepted and passed to the service unchanged.
    ''' </summary>
    Public Shared Sub VendorBatch_UpdateHighRisk(VendorID As Nullable(Of Integer))
        DataServicesFactory.GetVendorDataservice.VendorBatch_UpdateHighRisk(VendorID)
    End Sub

#End Region

End Class
