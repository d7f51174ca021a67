Imports System.Runtime.Serialization
Imports Tormevo.Common.WebServices.Contracts

''' <summary>
''' One bank transfer with its balances. The nullable amounts let a value that has not been
''' recorded stay distinct from zero.
''' </summary>
Public Class BankTransfer
	Inherits ModelBase
#Region "Properties"
	''' <summary>
	''' This is overridden so that ID carries DataMember on this type. It is a plain get and set
	''' of _ID.
	''' </summary>
	<DataMember()>
	Public Overrides Property ID As Integer
		Get
			Return _ID
		End Get
		Set(Value As Integer)
			_ID = Value
		End Set
	End Property

	<DataMember()> Public Property BankTransferDate As Date
	<DataMember()> Public Property StartingBalanceAmount As Decimal
	<DataMember()> Public Property EstimatedAmount As Decimal
	''' <summary>
	''' RequestedAmount, TransferredAmount, RedeemedAmount, ACHPayment and AdjustedBalanceAmount
	''' may all be Nothing. Check for Nothing before doing arithmetic with them.
	''' </summary>
	<DataMember()> Public Property RequestedAmount As Decimal?
	<DataMember()> Public Property TransferredAmount As Decimal?
	<DataMember()> Public Property RedeemedAmount As Decimal?
	<DataMember()> Public Property ACHPayment As Decimal?

	<DataMember()> Public Property AdjustedBalanceAmount As Decimal?

	<DataMember()> Public Property Comments As String

#End Region

#Region "Shared Methods"

	''' <summary>
	''' Returns a list of all bank transfers based on dates.
	''' </summary>
	''' <returns></returns>
	Public Shared Function GetAllBankTransfersBasedOnDates(StartingDate As Date?, EndingDate As Date?) As List(Of BankTransfer)
		' Both dates are nullable and passed through unchanged. Nothing reaches the service as
		' Nothing.
		Dim service As IFinanceDataService = DataServicesFactory.GetFinanceDataService
		Return service.GetAllBankTransfersBasedOnDates(StartingDate, EndingDate)
	End Function
	''' <summary>
	''' Returns a list of all FM bank transfers based on dates.
	''' </summary>
	''' <returns></returns>
	Public Shared Function GetAllFMBankTransfersBasedOnDates(StartingDate As Date?, EndingDate As Date?) As List(Of FarmersMarketBankTransfer)
		Dim service As IFinanceDataService = DataServicesFactory.GetFinanceDataService
		Return service.GetAllFMBankTransfersBasedOnDates(StartingDate, EndingDate)
	End Function

	''' <summary>
	''' Saves a bankTransfer object to the database
	''' </summary>
	''' <param name="bankTransfers">The bankTransfer object to persist</param>
	Public Shared Sub SaveBankTransfer(bankTransfers As List(Of BankTransfer))
		Dim service As IFinanceDataService = DataServicesFactory.GetFinanceDataService
		service.SaveBankTransfer(bankTransfers)
	End Sub
	''' <summary>
	''' Saves a bankTransfer object to the database
	''' </summary>
	''' <param name="bankTransfers">The bankTransfer object to persist</param>
	Public Shared Sub SaveFMBankTransfer(bankTransfers As List(Of FarmersMarketBankTransfer))
		Dim service As IFinanceDataService = DataServicesFactory.GetFinanceDataService
		service.SaveFMBankTransfer(bankTransfers)
	End Sub
	''' <summary>
	''' Returns the estimated rebate payment day of the month.
	''' </summary>
	Public Shared Function CalculateEstimatedRebateInvoicePaymentDayOfMonth() As Integer
		Dim EstimateRebatePaymentDay As Integer
		EstimateRebatePaymentDay = DataServicesFactory.GetFinanceDataService.CalculateEstimatedRebateInvoicePaymentDayOfMonth
		' A zero from the service is treated as no estimate, and day 15 is used instead. This
		' method therefore never returns 0. For example, a service result of 0 returns 15, and
		' a result of 20 returns 20.
		If EstimateRebatePaymentDay = 0 Then EstimateRebatePaymentDay = 15
		Return EstimateRebatePaymentDay
	End Function
#End Region

End Class
''' <summary>
''' This adds no members. Its own type routes farmers market transfers to the separate FM
''' service calls.
''' </summary>
Public Class FarmersMarketBankTransfer
	Inherits BankTransfer

#Region "Properties"


#End Region

#Region "Shared Methods"


#End Region
End Class
