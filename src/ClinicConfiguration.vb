' Adds the remaining data-contract settings to the partial class: printer names and trays,
' operation mode flags, open-access and offline alert options, WIC task lookups, and an encrypted
' printer password. Only the byte array PrinterPasswordE is serialized. PrinterPassword decrypts
' it on each read and encrypts on each write through the common data service, caching the plain
' text in m_PrinterPassword.
Imports System.Runtime.Serialization
Imports System.Security.Cryptography

Partial Public Class ClinicConfiguration
	Inherits ModelBase

#Region "Properties"

	<DataMember()>
	Public Property UsesResourceBasedTemplates As Boolean
	<DataMember()>
	Public Property WICTaskStatuses As IList(Of Lookup.WICTaskStatus)
	<DataMember()>
	Public Property WICTaskPriorityLevels As IList(Of Lookup.WICTaskPriorityLevel)
	<DataMember()>
	Public Property CheckPrinterName As String
	<DataMember()>
	Public Property CheckPrinterTray As Integer
	<DataMember()>
	Public Property FarmersMarketPrinterTray As Integer
	<DataMember()>
	Public Property CashValueBenefitsPrinterTray As Integer
	<DataMember()>
	Public Property IsStandardOperation As Boolean
	<DataMember()>
	Public Property Checkoutable As Boolean
	<DataMember()>
	Public Property IsWalkInOperation As Boolean
	<DataMember()>
	Public Property IsOpenAccessOperation As Boolean?
	<DataMember()>
	Public Property IsOpenAccessOperationPercentageBased As Boolean?
	<DataMember()>
	Public Property OfflineClinicCheckInAlertNumberOfDays As Integer?

#End Region

#Region "Constructor(s)"

#End Region

#Region "Methods"

	''' <summary>
	''' Every read calls Decrypt again, even when plain text is cached. With no encrypted bytes it
	''' returns an empty string, not Nothing.
	''' </summary>
	Public Overridable Property PrinterPassword As String
		Get
			'Decrypt on return
			If PrinterPasswordE IsNot Nothing Then
				m_PrinterPassword = DataServicesFactory.GetCommonDataservice.Decrypt(PrinterPasswordE)
				Return m_PrinterPassword
			Else
				Return ""
			End If
		End Get
		Set(value As String)
			'Encrypt before saving
			If Not String.IsNullOrWhiteSpace(value) Then
				' Setting the same text as the cached value skips Encrypt. A blank or whitespace
				' value clears both forms, so the next read returns "".
				If m_PrinterPassword <> value Then
					m_PrinterPassword = value
					PrinterPasswordE = DataServicesFactory.GetCommonDataservice.Encrypt(value)
				End If
			Else
				m_PrinterPassword = Nothing
				PrinterPasswordE = Nothing
			End If
		End Set
	End Property
	Private m_PrinterPassword As String
	'Stored to database encrypted
	<DataMember()>
	Public Property PrinterPasswordE As Byte()

#End Region

End Class
