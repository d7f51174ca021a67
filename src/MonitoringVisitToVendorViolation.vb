' Links one monitoring visit to one vendor violation and keeps both ends of the link consistent.
' Setting an ID drops an object reference whose ID no longer matches. Setting an object reference
' removes this link from the previous owner's collection, adds it to the new owner's and copies
' that owner's ID. Reference-equality and Contains checks stop the calls between this class and
' MonitoringVisit's collection handler from repeating.
Imports System.Runtime.Serialization

<DataContract()>
Public Class MonitoringVisitToVendorViolation
    Inherits ModelBase

    Private _MonitoringVisitID As Integer
    Private _VendorViolationID As Integer
    Private _MonitoringVisit As MonitoringVisit
    Private _VendorViolation As VendorViolation

#Region "Scalar Properties"

    <DataMember()>
    Public Overridable Property MonitoringVisitID As Integer
        Get
            Return _MonitoringVisitID
        End Get
        Set(value As Integer)
            ' Example: with MonitoringVisit holding ID 7, setting 9 first clears the reference,
            ' which removes this link from that visit's collection, and then stores 9. Setting 7
            ' instead keeps the reference.
            If Not Equals(_MonitoringVisitID, value) Then
                If MonitoringVisit IsNot Nothing AndAlso Not Equals(MonitoringVisit.ID, value) Then
                    MonitoringVisit = Nothing
                End If
                _MonitoringVisitID = value
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property VendorViolationID As Integer
        Get
            Return _VendorViolationID
        End Get
        Set(value As Integer)
            If Not Equals(_VendorViolationID, value) Then
                If VendorViolation IsNot Nothing AndAlso Not Equals(VendorViolation.ID, value) Then
                    VendorViolation = Nothing
                End If
                _VendorViolationID = value
            End If
        End Set
    End Property

#End Region

#Region "Navigation Properties"

    <DataMember()>
    Public Overridable Property MonitoringVisit As MonitoringVisit
        Get
            Return _MonitoringVisit
        End Get
        Set(value As MonitoringVisit)
            ' Example: assigning visit A runs the fixup, which adds this link to A's collection.
            ' A's handler then sets this property to A again, which the reference check turns into
            ' a no-op, and the ID is then synced to A's ID.
            If Not ReferenceEquals(_MonitoringVisit, value) Then
                Dim previousValue = _MonitoringVisit
                _MonitoringVisit = value
                FixupMonitoringVisit(previousValue)
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property VendorViolation As VendorViolation
        Get
            Return _VendorViolation
        End Get
        Set(value As VendorViolation)
            If Not ReferenceEquals(_VendorViolation, value) Then
                Dim previousValue = _VendorViolation
                _VendorViolation = value
                FixupVendorViolation(previousValue)
            End If
        End Set
    End Property

#End Region

#Region "Association Fixup"

    Private Sub FixupMonitoringVisit(previousValue As MonitoringVisit)
        If previousValue IsNot Nothing AndAlso previousValue.MonitoringVisitToVendorViolations.Contains(Me) Then
            previousValue.MonitoringVisitToVendorViolations.Remove(Me)
        End If

        If MonitoringVisit IsNot Nothing Then
            If Not MonitoringVisit.MonitoringVisitToVendorViolations.Contains(Me) Then
                MonitoringVisit.MonitoringVisitToVendorViolations.Add(Me)
            End If

            ' The ID setter sees matching IDs here, so it does not clear the reference just
            ' assigned.
            If Not Equals(MonitoringVisitID, MonitoringVisit.ID) Then
                MonitoringVisitID = MonitoringVisit.ID
            End If
        End If
    End Sub

    ''' <summary>
    ''' Mirrors FixupMonitoringVisit on the violation side, using the violation's
    ''' MonitoringVisitToVendorViolations collection and syncing VendorViolationID.
    ''' </summary>
    Private Sub FixupVendorViolation(previousValue As VendorViolation)
        If previousValue IsNot Nothing AndAlso previousValue.MonitoringVisitToVendorViolations.Contains(Me) Then
            previousValue.MonitoringVisitToVendorViolations.Remove(Me)
        End If

        If VendorViolation IsNot Nothing Then
            If Not VendorViolation.MonitoringVisitToVendorViolations.Contains(Me) Then
                VendorViolation.MonitoringVisitToVendorViolations.Add(Me)
            End If

            If Not Equals(VendorViolationID, VendorViolation.ID) Then
                VendorViolationID = VendorViolation.ID
            End If
        End If
    End Sub

#End Region

End Class
