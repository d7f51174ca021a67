''' <summary>
''' Represents an alert attached to a vendor and hands all persistence to the common data service.
''' Three shared queries differ only in their status filter (active, inactive or both), creation and
''' Save both call SaveAlertVendor, and Update calls UpdateAlertVendor. CreatedBy finds the
''' creator's user name.
''' </summary>
Public Class AlertVendor
  Inherits Alert

  Property VendorID As Integer
  Public Overrides ReadOnly Property CreatedBy As String
    Get
      ' A loaded user is used first. Failing that, a positive ID triggers a security-service
      ' lookup on every read, because the fetched user is never stored back.
      If Me.CreatedByAppUser IsNot Nothing Then
        Return Me.CreatedByAppUser.UserName
      ElseIf Me.CreatedByAppUser Is Nothing AndAlso Me.CreatedByAppUserID > 0 Then
        Return GetAppUserbyID(Me.CreatedByAppUserID).UserName

      End If

      ' With no loaded user and an ID of zero or below, the result is an empty string rather than
      ' Nothing.
      Return String.Empty

    End Get
  End Property
  Public Shared Function GetActiveAlertsforVendor(VendorId As Integer) As List(Of AlertVendor)
    Return DataServicesFactory.GetCommonDataservice().GetAlertsforVendor(VendorId, AlertStatus.ACTIVE)
  End Function
  Public Shared Function GetInActiveAlertsforVendor(VendorId As Integer) As List(Of AlertVendor)
    Return DataServicesFactory.GetCommonDataservice().GetAlertsforVendor(VendorId, AlertStatus.INACTIVE)
  End Function
  Public Shared Function GetAlertsforVendor(VendorId As Integer) As List(Of AlertVendor)
    Return DataServicesFactory.GetCommonDataservice().GetAlertsforVendor(VendorId, AlertStatus.ACTIVEORINACTIVE)
  End Function
  Public Shared Function CreateVendorAlert(NewVendorAlert As AlertVendor) As AlertVendor
    Return DataServicesFactory.GetCommonDataservice().SaveAlertVendor(NewVendorAlert)
  End Function

  ''' <summary>
  ''' Save or Update - with compare to current entity. Replaces 'Save'
  ''' </summary>
  ''' <returns></returns>
  Public Function Save() As AlertVendor
    Return DataServicesFactory.GetCommonDataservice().SaveAlertVendor(Me)
  End Function
  ''' <summary>
  ''' Update current entity.
  ''' </summary>
  ''' <returns></returns>
  Public Function Update() As AlertVendor
    Return DataServicesFactory.GetCommonDataservice().UpdateAlertVendor(Me)
  End Function
  Public Shared Function GetAppUserbyID(id As Integer) As AppUser
    Return DataServicesFactory.GetSecurityDataservice().GetUser(id)
  End Function

End Class
