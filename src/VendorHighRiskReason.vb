' Links a reason code to a vendor high-risk record, with audit fields for creation and last
' change. Assigning VendorHighRisk moves this reason between high-risk records'
' VendorHighRiskReasons lists and copies the record's ID, while assigning a different
' VendorHighRiskID drops a loaded record that no longer matches. Shared methods load reasons by
' high-risk ID and save a batch through the vendor data service.
Partial Public Class VendorHighRiskReason
    Inherits ModelBase

    Private _VendorHighRiskID As Integer
    Private _VendorHighRisk As VendorHighRisk

#Region "Properties"
    Public Overridable Property ID As Integer
    Public Overridable Property VendorHighRiskID As Integer
        Get
            Return _VendorHighRiskID
        End Get
        Set
            ' Example: with VendorHighRiskID 2 and a loaded record whose ID is 2, assigning 6
            ' clears VendorHighRisk, removing this reason from its list, then stores 6.
            If Not Object.Equals(_VendorHighRiskID, Value) Then
                If VendorHighRisk IsNot Nothing AndAlso Not Object.Equals(VendorHighRisk.ID, Value) Then
                    VendorHighRisk = Nothing
                End If
                _VendorHighRiskID = Value
            End If
        End Set
    End Property
    Public Overridable Property lkVendorHighRiskReasonID As Integer
    Public Overridable Property CreatedDate As DateTime
    Public Overridable Property CreatedByAppUserID As Integer
    Public Overridable Property LastModifiedDate As DateTime
    Public Overridable Property LastModifiedByAppUserID As Integer
#End Region

#Region "Navigation Properties"

    Public Overridable Property VendorHighRisk As VendorHighRisk
        Get
            Return _VendorHighRisk
        End Get
        Set
            ' Acts only on a change of reference; the field is set before the fixup so it sees the
            ' new record while receiving the old one.
            If Not (_VendorHighRisk Is Value) Then
                Dim previousValue = _VendorHighRisk
                _VendorHighRisk = Value
                FixupVendorHighRisk(previousValue)
            End If
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Detaches from the old record, then attaches to the new one if absent; clearing
    ''' VendorHighRisk leaves VendorHighRiskID unchanged.
    ''' </summary>
    Private Sub FixupVendorHighRisk(previousValue As VendorHighRisk)
        If previousValue IsNot Nothing AndAlso previousValue.VendorHighRiskReasons.Contains(Me) Then
            previousValue.VendorHighRiskReasons.Remove(Me)
        End If

        If VendorHighRisk IsNot Nothing Then
            If Not VendorHighRisk.VendorHighRiskReasons.Contains(Me) Then
                VendorHighRisk.VendorHighRiskReasons.Add(Me)
            End If
            If Not Object.Equals(VendorHighRiskID, VendorHighRisk.ID) Then
                VendorHighRiskID = VendorHighRisk.ID
            End If
        End If
    End Sub

#Region "Methods"

    Public Shared Function GetHighRiskReasonsByHighRiskID(HighRiskID As Integer) As List(Of VendorHighRiskReason)
        Return DataServicesFactory.GetVendorDataservice.GetHighRiskReasonsByHighRiskID(HighRiskID)
    End Function

    ''' <summary>
    ''' Sends the whole list in one call and returns the list the service gives back.
    ''' </summary>
    Public Shared Function InsertOrUpdateHighRiskReasons(HighRiskReasons As IList(Of VendorHighRiskReason)) As IList(Of VendorHighRiskReason)
        Return DataServicesFactory.GetVendorDataservice.InsertOrUpdateHighRiskReasons(HighRiskReasons)
    End Function

#End Region

End Class
