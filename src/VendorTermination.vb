' Models the termination of a vendor as a serializable data contract tied to one Vendor and to
' scanned documents. Setting Vendor runs FixupVendor, which moves this termination between
' vendors' VendorTerminations and copies the vendor's ID into VendorID. Setting VendorID drops a
' Vendor whose ID differs. The shared AddOrUpdateVendorTermination saves through the vendor data
' service, stores the returned ID, and may then push the vendor to EBT on a background task.
Imports System.Collections.Specialized
Imports System.Data.Entity
Imports System.Runtime.Serialization

<DataContract()>
Public Class VendorTermination
    Inherits ModelBase

    <DataMember()>
    Public Overridable Property VendorID As Integer
        Get
            Return _vendorID
        End Get
        Set(value As Integer)
            ' A new key that differs from the loaded Vendor's ID sets Vendor to Nothing. That
            ' fixup only removes this termination from the old vendor's list, so the key and the
            ' navigation cannot disagree after this setter.
            If Not Object.Equals(_vendorID, value) Then
                If Me.Vendor IsNot Nothing AndAlso Not Object.Equals(Me.Vendor.ID, value) Then
                    Me.Vendor = Nothing
                End If
                _vendorID = value
            End If
        End Set
    End Property
    Private _vendorID As Integer

    <DataMember()>
    Public Overridable Property lkVendorTerminationReasonID As Integer
    <DataMember()>
    Public Overridable Property EffectiveTerminationDate As Date
    <DataMember()>
    Public Overridable Property Comment As String
    <DataMember()>
    Public Overridable Property ScannedDocumentLink As Integer?

    <DataMember()>
    Public Property ScannedDocuments As IList(Of VendorTerminationToScannedDocument)
        Get
            ' A plain list created on first read. The setter stores a copy made by ToList, so
            ' later changes to the list passed in are not seen here, and no fixup handler is
            ' attached.
            If m_ScannedDocuments Is Nothing Then
                m_ScannedDocuments = New List(Of VendorTerminationToScannedDocument)
            End If
            Return m_ScannedDocuments
        End Get
        Set(value As IList(Of VendorTerminationToScannedDocument))
            m_ScannedDocuments = value.ToList
        End Set
    End Property
    Private m_ScannedDocuments As IList(Of VendorTerminationToScannedDocument)

    Public Overridable Property Vendor As Vendor
        Get
            Return _vendor
        End Get
        Set(value As Vendor)
            If Not Object.ReferenceEquals(_vendor, value) Then
                Dim previousValue As Vendor = _vendor
                _vendor = value
                FixupVendor(previousValue)
            End If
        End Set
    End Property
    Private _vendor As Vendor

    <DataMember()>
    Public Overridable Property VendorTerminationToScannedDocuments As ICollection(Of VendorTerminationToScannedDocument)
        Get
            ' Lazily created FixupCollection whose handler points added links back at this
            ' termination and clears removed links that still point here. The setter moves the
            ' handler to a replacement collection only when that collection is also a
            ' FixupCollection.
            If _vendorTerminationToScannedDocuments Is Nothing Then
                Dim newCollection = New FixupCollection(Of VendorTerminationToScannedDocument)()
                AddHandler newCollection.CollectionChanged, AddressOf FixupVendorTerminationToScannedDocuments
                _vendorTerminationToScannedDocuments = newCollection
            End If

            Return _vendorTerminationToScannedDocuments

        End Get
        Set
            If Not Object.ReferenceEquals(_vendorTerminationToScannedDocuments, Value) Then
                Dim oldCollection = TryCast(_vendorTerminationToScannedDocuments, FixupCollection(Of VendorTerminationToScannedDocument))
                If oldCollection IsNot Nothing Then
                    RemoveHandler oldCollection.CollectionChanged, AddressOf FixupVendorTerminationToScannedDocuments
                End If

                _vendorTerminationToScannedDocuments = Value
                Dim newCollection = TryCast(Value, FixupCollection(Of VendorTerminationToScannedDocument))
                If newCollection IsNot Nothing Then
                    AddHandler newCollection.CollectionChanged, AddressOf FixupVendorTerminationToScannedDocuments
                End If
            End If
        End Set
    End Property
    Private _vendorTerminationToScannedDocuments As ICollection(Of VendorTerminationToScannedDocument)

    ''' <summary>
    ''' Removes this termination from the previous vendor's VendorTerminations, then adds it to the
    ''' new vendor's list and aligns VendorID. Each step is skipped when that vendor's
    ''' VendorTerminations is Nothing. In that case VendorID is not updated either.
    ''' </summary>
    Private Sub FixupVendor(previousValue As Vendor)
        If previousValue IsNot Nothing AndAlso previousValue.VendorTerminations IsNot Nothing AndAlso previousValue.VendorTerminations.Contains(Me) Then
            previousValue.VendorTerminations.Remove(Me)
        End If

        If Me.Vendor IsNot Nothing AndAlso Vendor.VendorTerminations IsNot Nothing Then
            If Not Me.Vendor.VendorTerminations.Contains(Me) Then
                Me.Vendor.VendorTerminations.Add(Me)
            End If

            If Not Object.Equals(Me.VendorID, Me.Vendor.ID) Then
                Me.VendorID = Me.Vendor.ID
            End If
        End If
    End Sub

    Private Sub FixupVendorTerminationToScannedDocuments(ByVal sender As Object, ByVal e As NotifyCollectionChangedEventArgs)
        If e.NewItems IsNot Nothing Then
            For Each item As VendorTerminationToScannedDocument In e.NewItems
                ' Only the object reference is set; the link's VendorTerminationID is not touched.
                item.VendorTermination = Me
            Next
        End If

        If e.OldItems IsNot Nothing Then
            For Each item As VendorTerminationToScannedDocument In e.OldItems
                If ReferenceEquals(item.VendorTermination, Me) Then
                    item.VendorTermination = Nothing
                End If
            Next
        End If
    End Sub

    Private Sub AddorUpdateVendorInEBTAsynchronously(ByVal IsDisconnected As Boolean)
        ' Runs only for a saved record, with ID above 0, whose EffectiveTerminationDate is earlier
        ' than TormevoDate.Today plus one day. For example, if Today is midnight of a given day,
        ' any time on that day or before qualifies and the next day does not.
        If ID > 0 AndAlso EffectiveTerminationDate < TormevoDate.Today.AddDays(1) Then
            ' The task is started and not awaited, so the caller neither waits for the EBT update
            ' nor sees its exceptions. The lambda reads VendorID when it runs, not when it is
            ' scheduled.
            System.Threading.Tasks.Task.Factory.StartNew(Sub()
                                                             ' Send Vendor to EBT as active or disconnected
                                                             ' EBT sorts out dates
                                                             Dim req As EBTUpdateVendorRequest = New EBTUpdateVendorRequest()
                                                             req.VendorID = Me.VendorID
                                                             req.IsDisconnected = IsDisconnected
                                                             req.AllowInactive = True
                                                             DataServicesFactory.GetVendorDataservice().CreateOrUpdateVendorInEBT(req)
                                                         End Sub)
        End If
    End Sub


    Public Shared Function AddOrUpdateVendorTermination(VendorTermination As VendorTermination, IsDisconnected As Boolean) As Integer
        Dim termination As VendorTermination = VendorTermination
        ' The ID returned by the service is written onto this same object before the EBT step, so
        ' a newly inserted termination passes that step's ID check. The value returned is that
        ' stored ID.
        termination.ID = DataServicesFactory.GetVendorDataservice.AddOrUpdateVendorTermination(VendorTermination)
        termination.AddorUpdateVendorInEBTAsynchronously(IsDisconnected)
        Return termination.ID
    End Function

    Public Shared Function GetVendorTermination(VendorTerminationID As Integer) As VendorTermination
        Return DataServicesFactory.GetVendorDataservice.GetVendorTermination(VendorTerminationID)
    End Function

    ''' <summary>
    ''' Sets the back-reference and appends to ScannedDocuments, the plain list, not
    ''' VendorTerminationToScannedDocuments. VendorTerminationID is left unchanged.
    ''' </summary>
    Public Sub AddScannedDocument(scannedDoc As VendorTerminationToScannedDocument)
        scannedDoc.VendorTermination = Me
        Me.ScannedDocuments.Add(scannedDoc)
    End Sub

End Class
