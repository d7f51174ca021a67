' Collects EBT result codes as compile-time constants in two groups: string codes, mostly four
' digits, and a separate block of Integer IDs. The string codes keep leading zeros, such as
' "0012", which an integer type would drop, so they stay text. The Integer block follows its own
' numbering, so an ID cannot be computed from a string code. The class holds only constants and
' has no behavior.
Namespace Lookup
Public Class EBTErrorCodeConstants
    ''' <summary>
    ''' Const values are copied into each referencing assembly at compile time, so changing a code
    ''' here needs callers in other assemblies to be rebuilt before they see the new value.
    ''' </summary>
    Public Const SuccessfulCommunication As String = "0000"
    Public Const InvalidMissingFileSequenceNumber As String = "0012"
    Public Const ProvidedFileSequenceNumberTransmittedOutOfOrder As String = "0013"
    Public Const InvalidMissingEBTTransactionID As String = "8801"
    Public Const InvalidMissingRedemptionTransactionTypeID As String = "8802"
    Public Const InvalidMissingEBTransactionDateandTime As String = "8803"
    Public Const InvalidMissingVendorID As String = "4038"
    Public Const InvalidMissingVendorTransactionDateandTime As String = "8804"
    Public Const InvalidMissingPeerGroupID As String = "4040"
    Public Const InvalidMissingSettlementDate As String = "8805"
    Public Const InvalidMissingBusinessDate As String = "8806"
    Public Const InvalidMissingForwardingInstitutionID As String = "8807"
    Public Const InvalidMissingReceivingInstitutionID As String = "8808"
    Public Const GeneralProcessingError As String = "0098"
    Public Const InvalidMissingAcquiringInstitutionID As String = "8809"
    Public Const InvalidMissingTerminalID As String = "8810"
    Public Const InvalidMissingEBTCardNumber As String = "1301"
    Public Const CardNumberHasAlreadyBeenIssued As String = "1059"
    Public Const InvalidMissingHouseholdIDNumber As String = "1020"
    Public Const InvalidMissingRequestedAmount As String = "8811"
    Public Const InvalidMissingSettledAmount As String = "8812"
    Public Const InvalidMissingTotalNTEAdjustments As String = "8813"
    Public Const InvalidMissingDiscountAmount As String = "8814"
    Public Const InvalidMissingUPCorPLUCode As String = "8101"
    Public Const InvalidMissingRequestedPurchaseDetailAmount As String = "8815"
    Public Const InvalidMissingUPCCategoryCode As String = "8816"
    Public Const InvalidMissingUPCSubcategoryCode As String = "8817"
    Public Const InvalidMissingRequestedQuantity As String = "8818"
    Public Const InvalidMissingBenefitUnitDescription As String = "8105"
    Public Const InvalidMissingExchangeSize As String = "8106"
    Public Const InvalidMissingPaidAmount As String = "8819"
    Public Const InvalidMissingBenefitCategoryCode As String = "8820"
    Public Const InvalidMissingBenefitSubcategoryCode As String = "8821"
    Public Const InvalidMissingApprovedQuantity As String = "8822"
    Public Const HouseholdIDisnotknowntotheEBTSystem As String = "1004"
    Public Const MissingMonthlyFoodBenefitFunctionParameterObject As String = "2001"
    Public Const EBAisnotactive As String = "2002"
    Public Const UniqueBenefitIDalreadyexiststhusindicatingaDuplicateBenefitAdjustment As String = "2004"
    Public Const BenefittimeframeprovideddoesntmatchtoaCategorySubCategorybalancewithsufficientquantitytoposttheentiredebit As String = "2006"
    Public Const InvalidMissingCreditDebitID As String = "2007"
    Public Const InvalidMissingBenefitStartDate As String = "2008"
    Public Const InvalidMissingBenefitEndDate As String = "2009"
    Public Const InvalidMissingBenefitIssuanceNumber As String = "2010"
    Public Const ProvidedEBTCardNumberisInvalid As String = "2011"
    Public Const InvalidMissingCategoryCode As String = "2013"
    Public Const InvalidMissingSubcategoryCode As String = "2014"
    Public Const InvalidMissingBenefitQuantity As String = "2015"
    ''' <summary>
    ''' The 99999 limit appears only in the name; nothing in this class checks quantities.
    ''' </summary>
    Public Const ResultingFoodBenefitQuantityexceeds99999 As String = "2017"
    Public Const BenefitEndDatecannotprecedetheBenefitStartDate As String = "2019"
    Public Const InvalidMissingBenefitReasonID As String = "2021"
    Public Const InvalidMissingUniqueBenefitID As String = "2022"
    Public Const InvalidMissingClinicID As String = "2044"
    Public Const CategorySubcategorycombinationisnotactive As String = "2046"
    Public Const InvalidMissingVendorOperationalActivationCode As String = "7101"
    Public Const InvalidMissingVendorOperationalActivationEffectiveStartDate As String = "7102"
    Public Const InvalidMissingCardStatusDate As String = "1402"
    Public Const InvalidMissingCardStatusTypeID As String = "1403"
    Public Const InvalidMissingCardStatusReasonID As String = "1404"
    Public Const UnhandledException As String = "0099"
    ''' <summary>
    ''' These two are the only negative codes here; "-999" is still four characters long, but the
    ''' minus sign means a digits-only check will not accept it.
    ''' </summary>
    Public Const ReplacementProcessErrorCode As String = "-999"
    Public Const NoSufficientBenefitstoVoid As String = "-998"
    Public Const LocalAgencyIDisunknowntotheEBTSystem As String = "5003"
    Public Const ClinicIDisunknowntotheEBTSystem As String = "6003"
    Public Const VendorIDwasnotknowntotheEBTSystem As String = "4036"
    Public Const ClinicDisconnected As String = "8909"
    Public Const TemporaryCommunicationProblemToEBT As String = "9971"
    ''' <summary>
    ''' From here the Integer constants form a separate numbering that does not follow the string
    ''' codes: SuccessfulCommunicationID is 1, while SuccessfulCommunication is "0000".
    ''' </summary>
    Public Const SuccessfulCommunicationID As Integer = 1
    Public Const ClinicDisconnectedID As Integer = 234
    Public Const UnhandledExceptionID As Integer = 237
    Public Const CodeNotListedID As Integer = 236
    ''' <summary>
    ''' HouseholdIDAlreadyExistsID and PrimaryCardholderAlreadyExistsID have no string counterpart
    ''' in this class.
    ''' </summary>
    Public Const HouseholdIDAlreadyExistsID As Integer = 25
    Public Const PrimaryCardholderAlreadyExistsID As Integer = 46
    Public Const UniqueBenefitIDAlreadyexistsID As Integer = 65
    ''' <summary>
    ''' Several Integer constants lack the ID suffix, so only the declared type, not the name, sets
    ''' them apart from the string codes.
    ''' </summary>
    Public Const BenefitMismatchDuringReplacement As Integer = 66
    Public Const ReplacementProcessErrorCodeID As Integer = 238
    Public Const TemporaryCommProblemToEBT As Integer = 239
    Public Const InvalidDOB As Integer = 37
    ''' <summary>
    ''' CardHasAlreadyBeenIssued is the Integer 41, while CardNumberHasAlreadyBeenIssued above is
    ''' the string "1059"; the two are not interchangeable, so pick by type.
    ''' </summary>
    Public Const CardHasAlreadyBeenIssued As Integer = 41
    ''' <summary>
    ''' The Integer suffix is needed because VB identifiers ignore case, so a plain EBAIsNotActive
    ''' would clash with EBAisnotactive above.
    ''' </summary>
    Public Const EBAIsNotActiveInteger As Integer = 64
    ''' <summary>
    ''' String codes resume after the Integer block; UnknownInternalError "9999" and
    ''' UnknownErrorCode "9990" are distinct values despite their similar names.
    ''' </summary>
    Public Const UnknownInternalError As String = "9999"
    Public Const CardNumberNotInInventory As String = "1312"
    Public Const VendorObjectIsRequired As String = "4001"
    Public Const InvalidMissingHouseholdStatusID As String = "1005"
    Public Const UnknownErrorCode As String = "9990"
    ''' <summary>
    ''' UnknownCardNumber "1401" sits just below the card-status codes 1402 to 1404 numerically, but
    ''' it is declared separately at the end.
    ''' </summary>
    Public Const UnknownCardNumber As String = "1401"
End Class
End Namespace
