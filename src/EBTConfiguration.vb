Public Class EBTConfiguration
    ''' <summary>
    ''' Defines whether family "day-specific issuance" can be modified after the initial issuance of any given day,
    ''' e.g., F&amp;V Day can be changed from Thursday to Tuesday after Thursday EBT benefits has been issued by FIS.
    ''' </summary>
    ''' <returns>Boolean indicating if change is allowed after first issuance has occured.</returns>
    ''' <remarks>If the "AllowFamilyIssuanceDayChangesAfterInitialIssuance" app config setting is set and either "Yes" or "True", then true.  Otherwise return false.</remarks>
    Public Shared Function AllowFamilyIssuanceDayChangesAfterInitialIssuance() As Boolean
        ' A missing setting becomes an empty string and so yields False. ToUpper makes the test
        ' case-insensitive, and any value beginning with Y or T counts as enabled, not only "Yes"
        ' and "True".
        Dim appConfigSetting As String =
            If(DataServicesFactory.GetSecurityDataservice.GetConfigurationValue("AllowFamilyIssuanceDayChangesAfterInitialIssuance"), String.Empty).ToUpper
        Return appConfigSetting.StartsWith("Y") OrElse appConfigSetting.StartsWith("T")
    End Function
    ''' <summary>
    ''' The error code stored in EBTAdjustBenefitsFailureLog that indicates that an EBT AdjustBenefits was successfully communicated to FIS.
    ''' </summary>
    ''' <returns>ID of successful AdjustBenefits communication stored in EBTAdjustBenefitsFailureLog.ctEBTErrorCodeID</returns>
    Public Shared Function GetSuccessfulErrorCodeId() As Integer
        Const UpdateEBASuccessEBTErrorID As Integer = 1
        Return UpdateEBASuccessEBTErrorID
    End Function

    ''' <summary>
    ''' Nothing or no codes gives an empty list. Codes absent from
    ''' Configuration.Current.EBTErrorCodes are dropped without error, so the result can be shorter
    ''' than the input.
    ''' </summary>
    Public Shared Function GetEBTErrorCodeIDs(ParamArray errorCodes As String()) As List(Of Integer)
        Dim errorCodeIDs As New List(Of Integer)
        If errorCodes IsNot Nothing AndAlso errorCodes.Any Then
            errorCodeIDs = Configuration.Current.EBTErrorCodes.
                Where(Function(ec) errorCodes.Contains(ec.ErrorCode)).
                Select(Function(ec) ec.ID).
                ToList
        End If
        Return errorCodeIDs
    End Function

#Region "EBT Update EBA"
    Public Shared Function GetNumberOfEBAExpirationDays() As Integer
        Dim EBAExpirationDays As Integer = 32
        Return EBAExpirationDays
    End Function
    ''' <summary>
    ''' A new array is built on every call, so a caller can change the returned array without
    ''' affecting later callers.
    ''' </summary>
    Public Shared Function GetUnrecoverableEBTUpdateEBAErrorCodes() As String()
        Dim errorCodes = {
            "1001",
            "1002",
            "1007",
            "1020",
            "1024",
            "1025",
            "1026",
            "1027",
            "1028",
            "1030",
            "1045",
            "1046",
            "1047",
            "1049"
            }
        Return errorCodes
    End Function
    Public Shared Function GetUnrecoverableEBTUpdateEBAErrorCodeIDs() As List(Of Integer)
        Return GetEBTErrorCodeIDs(GetUnrecoverableEBTUpdateEBAErrorCodes())
    End Function
#End Region

#Region "EBT Adjust Benefits"
    Public Shared Function AdjustBenefitsTimeframeOverlapErrorCode() As String
        Const AdjustBenefitsTimeframeOverlapError As String = "2050"
        Return AdjustBenefitsTimeframeOverlapError
    End Function
    ''' <summary>
    ''' The overlap code comes from AdjustBenefitsTimeframeOverlapErrorCode so this list and that
    ''' constant cannot drift apart.
    ''' </summary>
    Public Shared Function GetUnrecoverableEBTAdjustBenefitsErrorCodes() As String()
        Dim errorCodes = {
            "1004",
            "1020",
            "1021",
            "2002",
            "2006",
            "2046",
            AdjustBenefitsTimeframeOverlapErrorCode()
            }
        Return errorCodes
    End Function
    Public Shared Function GetUnrecoverableEBTAdjustBenefitsErrorCodeIDs() As List(Of Integer)
        Return GetEBTErrorCodeIDs(GetUnrecoverableEBTAdjustBenefitsErrorCodes())
    End Function
#End Region 'EBT Adjust Benefits

#Region "Inventory audit"
    ''' <summary>
    ''' RedemptionReversed is counted as redeemed here, not as a separate outcome.
    ''' </summary>
    Public Shared Function GetRedeemedFoodInstrumentStatusIDs() As Integer()
        Dim redeemStatusIDs As Integer() = {
            FoodInstrumentStatus.ID.Redeemed,
            FoodInstrumentStatus.ID.RedeemedOffline,
            FoodInstrumentStatus.ID.RedemptionReversed
            }
        Return redeemStatusIDs
    End Function
    ''' <summary>
    ''' Expired instruments are grouped with voided ones.
    ''' </summary>
    Public Shared Function GetVoidedFoodInstrumentStatusIDs() As Integer()
        Dim voidStatusIDs As Integer() = {
            FoodInstrumentStatus.ID.Void,
            FoodInstrumentStatus.ID.Expired
            }
        Return voidStatusIDs
    End Function
#End Region
End Class
