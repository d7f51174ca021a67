' Records a violation reversed within a vendor appeal, linking the appeal and the violation by ID
' and by reference. Assigning VendorAppeal moves the record between appeals'
' VendorAppealViolationsReverseds lists and copies the ID; assigning VendorViolation only copies
' the violation's ID, with no list on the violation side kept in step. Changing either ID drops a
' loaded object whose ID no longer matches.
Imports System.Runtime.Serialization

Public Class VendorAppealViolationsReversed
    Inherits ModelBase

    ''' <summary>
    ''' Read only by FixupVendorViolation, to decide whether clearing the violation also zeroes
    ''' VendorViolationID.
    ''' </summary>
    Private _settingFK As Boolean
    Private _VendorAppealID As Integer
    Private _VendorViolationID As Integer
    Private _VendorAppeal As VendorAppeal
    Private _VendorViolation As VendorViolation

#Region " Constructors "
    Public Sub New()
        _settingFK = False
    End Sub
#End Region

#Region "Properties"
    <DataMember>
    Public Overridable Property VendorAppealID As Integer
        Get
            Return _VendorAppealID
        End Get
        Set
            If Not Object.Equals(_VendorAppealID, Value) Then
                ' Example: with VendorAppealID 4 and a loaded appeal whose ID is 4, assigning 9
                ' clears VendorAppeal, which removes this record from that appeal's list, then
                ' stores 9.
                If VendorAppeal IsNot Nothing AndAlso Not Object.Equals(VendorAppeal.ID, Value) Then
                    VendorAppeal = Nothing
                End If
                _VendorAppealID = Value
            End If
        End Set
    End Property
    <DataMember>
    Public Overridable Property VendorViolationID As Integer
        Get
            Return _VendorViolationID
        End Get
        Set
            If Not Object.Equals(_VendorViolationID, Value) Then
                ' Example: with VendorViolationID 3 and a loaded violation whose ID is 3,
                ' assigning 8 clears VendorViolation, whose fixup sets the ID to 0 through this
                ' setter, then this call stores 8, so the final value is 8.
                If VendorViolation IsNot Nothing AndAlso Not Object.Equals(VendorViolation.ID, Value) Then
                    VendorViolation = Nothing
                End If
                _VendorViolationID = Value
            End If
        End Set
    End Property
#End Region

#Region "Navigation Properties"

    Public Overridable Property VendorAppeal As VendorAppeal
        Get
            Return _VendorAppeal
        End Get
        Set
            If Not (_VendorAppeal Is Value) Then
                Dim previousValue = _VendorAppeal
                _VendorAppeal = Value
                FixupVendorAppeal(previousValue)
            End If
        End Set
    End Property

    Public Overridable Property VendorViolation As VendorViolation
        Get
            Return _VendorViolation
        End Get
        Set
            If Not (_VendorViolation Is Value) Then
                Dim previousValue = _VendorViolation
                _VendorViolation = Value
                FixupVendorViolation(previousValue)
            End If
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Removes this record from the old appeal's list, adds it to the new one if absent and copies
    ''' the ID; clearing the appeal leaves VendorAppealID as it was.
    ''' </summary>
    Private Sub FixupVendorAppeal(previousValue As VendorAppeal)
        If previousValue IsNot Nothing AndAlso previousValue.VendorAppealViolationsReverseds.Contains(Me) Then
            previousValue.VendorAppealViolationsReverseds.Remove(Me)
        End If

        If VendorAppeal IsNot Nothing Then
            If Not VendorAppeal.VendorAppealViolationsReverseds.Contains(Me) Then
                VendorAppeal.VendorAppealViolationsReverseds.Add(Me)
            End If
            If Not Object.Equals(VendorAppealID, VendorAppeal.ID) Then
                VendorAppealID = VendorAppeal.ID
            End If
        End If
    End Sub

    ''' <summary>
    ''' Unlike the appeal side, clearing the violation sets VendorViolationID to Nothing, which is 0
    ''' for an Integer.
    ''' </summary>
    Private Sub FixupVendorViolation(previousValue As VendorViolation)
        If VendorViolation IsNot Nothing Then
            If Not Object.Equals(VendorViolationID, VendorViolation.ID) Then
                VendorViolationID = VendorViolation.ID
            End If
        ElseIf Not _settingFK Then
            VendorViolationID = Nothing
        End If
    End Sub

#Region "Methods"

    ''' <summary>
    ''' Persistence and loading by appeal ID go to the vendor data service.
    ''' </summary>
    Public Shared Function Save(VendorAppealViolationsReversed As VendorAppealViolationsReversed) As VendorAppealViolationsReversed
        Return DataServicesFactory.GetVendorDataservice.InsertOrUpdateVendorAppealViolationsReversed(VendorAppealViolationsReversed)
    End Function
    Public Shared Function GetVendorAppealViolationsReversed(VendorAppealID As Integer) As IList(Of VendorAppealViolationsReversed)
        Return DataServicesFactory.GetVendorDataservice.GetVendorAppealViolationsReverseds(VendorAppealID)
    End Function

#End Region

End Class
