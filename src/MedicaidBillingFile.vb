' Holds one Medicaid billing file's record counts, reimbursement amounts and record date range as
' a serializable data contract, and derives a resolution status from the receipt code and the
' resolved and unresolved amounts. Persistence and every lookup pass straight through to the
' finance data service that DataServicesFactory returns. Save writes the returned key into the
' inherited ID. The shared getters hand back whatever objects, dates or totals that service
' builds.
Imports System.Runtime.Serialization
Imports Tormevo.Model.Lookup

<DataContract()>
Public Class MedicaidBillingFile
	Inherits ModelBase
#Region "Enum"
	''' <summary>
	''' Each member carries EnumMember so the values serialize by name under the DataContract; the
	''' Status property below is the only code in this class that chooses one.
	''' </summary>
	Public Enum ResolutionStatus
		<EnumMember> Submitted
		<EnumMember> Acknowledged
		<EnumMember> PartiallyResolved
		<EnumMember> Resolved
	End Enum
#End Region
#Region "Properties - Database Fields"
	<DataMember> Public Property StateAgencyID As Integer
		Get
			Return _StateAgencyID
		End Get
		Set(value As Integer)
			_StateAgencyID = value
		End Set
	End Property
	Private _StateAgencyID As Integer

	<DataMember> Public Property lkThirdPartyBillingPartyID As Integer
		Get
			Return _lkThirdPartyBillingPartyID
		End Get
		Set(value As Integer)
			_lkThirdPartyBillingPartyID = value
		End Set
	End Property
	Private _lkThirdPartyBillingPartyID As Integer

	<DataMember> Public Property FileName As String
		Get
			Return _FileName
		End Get
		Set(value As String)
			_FileName = value
		End Set
	End Property
	Private _FileName As String

	<DataMember> Public Property FileDate As Date
		Get
			Return _FileDate
		End Get
		Set(value As Date)
			_FileDate = value
		End Set
	End Property
	Private _FileDate As Date

	''' <summary>
	''' Status only checks whether this is blank or whitespace; the actual code value is never
	''' compared here, so any non-blank text counts the same.
	''' </summary>
	<DataMember> Public Property ReceiptStatusCode As String
		Get
			Return _ReceiptStatusCode
		End Get
		Set(value As String)
			_ReceiptStatusCode = value
		End Set
	End Property
	Private _ReceiptStatusCode As String

	<DataMember> Public Property TotalRecords As Integer
		Get
			Return _TotalRecords
		End Get
		Set(value As Integer)
			_TotalRecords = value
		End Set
	End Property
	Private _TotalRecords As Integer

	<DataMember> Public Property ExceptionRecords As Integer
		Get
			Return _ExceptionRecords
		End Get
		Set(value As Integer)
			_ExceptionRecords = value
		End Set
	End Property
	Private _ExceptionRecords As Integer

	<DataMember> Public Property HoldingRecords As Integer
		Get
			Return _HoldingRecords
		End Get
		Set(value As Integer)
			_HoldingRecords = value
		End Set
	End Property
	Private _HoldingRecords As Integer

	<DataMember> Public Property ResendRecords As Integer
		Get
			Return _ResendRecords
		End Get
		Set(value As Integer)
			_ResendRecords = value
		End Set
	End Property
	Private _ResendRecords As Integer

	''' <summary>
	''' ReimbursementRequested is stored and serialized but not read by any code in this class; only
	''' the resolved and unresolved amounts feed Status.
	''' </summary>
	<DataMember> Public Property ReimbursementRequested As Decimal
		Get
			Return _ReimbursementRequested
		End Get
		Set(value As Decimal)
			_ReimbursementRequested = value
		End Set
	End Property
	Private _ReimbursementRequested As Decimal

	<DataMember> Public Property ReimbursementUnresolved As Decimal
		Get
			Return _ReimbursementUnresolved
		End Get
		Set(value As Decimal)
			_ReimbursementUnresolved = value
		End Set
	End Property
	Private _ReimbursementUnresolved As Decimal

	<DataMember> Public Property ReimbursementResolved As Decimal
		Get
			Return _ReimbursementResolved
		End Get
		Set(value As Decimal)
			_ReimbursementResolved = value
		End Set
	End Property
	Private _ReimbursementResolved As Decimal

	<DataMember> Public Property RecordStartDate As Date
		Get
			Return _RecordStartDate
		End Get
		Set(value As Date)
			_RecordStartDate = value
		End Set
	End Property
	Private _RecordStartDate As Date

	<DataMember> Public Property RecordEndDate As Date
		Get
			Return _RecordEndDate
		End Get
		Set(value As Date)
			_RecordEndDate = value
		End Set
	End Property
	Private _RecordEndDate As Date
#End Region
#Region "Properties - Visible"
	Public ReadOnly Property Status As ResolutionStatus
		Get
			' Branches are tested in order and the first match wins. With ReimbursementResolved at
			' zero, a blank receipt code gives Submitted and any non-blank code gives
			' Acknowledged, whatever ReimbursementUnresolved holds.
			If String.IsNullOrWhiteSpace(Me.ReceiptStatusCode) And Me.ReimbursementResolved = 0 Then
				Return MedicaidBillingFile.ResolutionStatus.Submitted
			ElseIf Not String.IsNullOrWhiteSpace(Me.ReceiptStatusCode) And Me.ReimbursementResolved = 0 Then
				Return MedicaidBillingFile.ResolutionStatus.Acknowledged
			ElseIf Me.ReimbursementUnresolved > 0 Then
				Return MedicaidBillingFile.ResolutionStatus.PartiallyResolved
			Else
				Return MedicaidBillingFile.ResolutionStatus.Resolved
			End If
		End Get
	End Property
#End Region
#Region "Methods"
	Public Sub Save()
		' The service's return value becomes ID, so after Save a caller reads the stored key from
		' this same object.
		Me.ID = DataServicesFactory.GetFinanceDataService().SaveMedicaidBillingFile(Me)
	End Sub
	Public Shared Function GetByID(medicaidBillingFileID As Integer) As MedicaidBillingFile
		Return DataServicesFactory.GetFinanceDataService().GetMedicaidBillingFileByID(medicaidBillingFileID)
	End Function
	Public Shared Function GetInDateRange(startDate As Date, endDate As Date) As List(Of MedicaidBillingFile)
		Return DataServicesFactory.GetFinanceDataService().GetMedicaidBillingFilesInDateRange(startDate, endDate)
	End Function
	Public Shared Function GetFiltered(filter As MedicaidBillingFileFilter) As List(Of MedicaidBillingFile)
		Return DataServicesFactory.GetFinanceDataService().GetMedicaidBillingFilesFiltered(filter)
	End Function
	Public Shared Function GetFileDates() As Dictionary(Of Integer, Date)
		Return DataServicesFactory.GetFinanceDataService().GetMedicaidBillingFileDates()
	End Function
	''' <summary>
	''' Both amount getters take an agency and a participation month and return the service's total
	''' as-is; nothing is cached, so each call goes back to the service.
	''' </summary>
	Public Shared Function GetMedicaidPaidAmount(stateAgencyID As Integer, participationMonthID As Integer) As Decimal
		Return DataServicesFactory.GetFinanceDataService().GetMedicaidPaidAmount(stateAgencyID, participationMonthID)
	End Function
	Public Shared Function GetMedicaidBilledAmount(stateAgencyID As Integer, participationMonthID As Integer) As Decimal
		Return DataServicesFactory.GetFinanceDataService().GetMedicaidBilledAmount(stateAgencyID, participationMonthID)
	End Function
#End Region
End Class
