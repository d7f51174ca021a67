' Links a VendorOperation to one state by StateID, keeping the VendorOperationID key and the
' VendorOperation reference consistent. Setting the reference moves this row between the parents'
' VendorOperationToStates collections and copies the parent's ID into the key. Setting the key to
' a value that differs from the current parent's ID drops the reference.
Imports System.Runtime.Serialization
<DataContract>
Public Class VendorOperationToState
    Inherits ModelBase

    Private _VendorOperationID As Integer
    Private _VendorOperation As VendorOperation

    <DataMember>
    Public Overridable Property VendorOperationID As Integer
        Set(ByVal value As Integer)
            If Not Object.Equals(_VendorOperationID, value) Then
                If Me.VendorOperation IsNot Nothing AndAlso Not Object.Equals(Me.VendorOperation.ID, value) Then
                    Me.VendorOperation = Nothing
                End If
                _VendorOperationID = value
            End If
        End Set
        Get
            Return _VendorOperationID
        End Get
    End Property

    <DataMember>
    Public Overridable Property StateID As Integer
    <DataMember>
    Public Overridable Property VendorOperation As VendorOperation
        Set(ByVal value As VendorOperation)
            If Not _VendorOperation Is value Then
                Dim previousValue As VendorOperation = _VendorOperation
                _VendorOperation = value
                FixupVendorOperation(previousValue)
            End If
        End Set
        Get
            Return _VendorOperation
        End Get
    End Property

    Private Sub FixupVendorOperation(previousValue As VendorOperation)
        ' The Contains checks stop a loop with the parent's collection handler, which sets
        ' VendorOperation back to this row when it is added. Clearing the reference leaves
        ' VendorOperationID as it was.
        If previousValue IsNot Nothing AndAlso previousValue.VendorOperationToStates.Contains(Me) Then
            previousValue.VendorOperationToStates.Remove(Me)
        End If

        If Me.VendorOperation IsNot Nothing Then
            If Not Me.VendorOperation.VendorOperationToStates.Contains(Me) Then
                Me.VendorOperation.VendorOperationToStates.Add(Me)
            End If

            If Not Object.Equals(VendorOperationID, Me.VendorOperation.ID) Then
                VendorOperationID = Me.VendorOperation.ID
            End If

        End If
    End Sub

End Class
