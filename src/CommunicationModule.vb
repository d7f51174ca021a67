' Sends the mail merge of a queued communication and its template to the data service for the
' matching functional area, and returns the merged text as a string. Each method is a stateless
' pass-through that asks the factory for its service on every call. The vendor and outreach
' variants call no service and return Nothing, so callers must handle a null result.
Imports Tormevo.Common.WebServices
Imports System.Web

Public Class CommunicationModule
	Inherits ModelBase

	Public Shared Function ManageCommunicationQueueMailMerge(CommunicationQueue As CommunicationQueue, CommunicationTemplate As CommunicationTemplate) As String
		Return DataServicesFactory.GetAppointmentDataService().ManageCommunicationQueueMailMerge(CommunicationQueue, CommunicationTemplate)
	End Function
	''' <summary>
	''' Unlike the other merges, this one also forwards a secondary contact's first name, last name
	''' and phone number to the family data service.
	''' </summary>
	Public Shared Function FamilyCommunicationMailMerge(CommunicationQueue As CommunicationQueue, CommunicationTemplate As CommunicationTemplate, SecondaryFirstName As String, SecondaryLastName As String, SecondaryPhoneNumber As String) As String
		Return DataServicesFactory.GetFamilyDataservice().FamilyCommunicationMailMerge(CommunicationQueue, CommunicationTemplate, SecondaryFirstName, SecondaryLastName, SecondaryPhoneNumber)
	End Function
	Public Shared Function FinanceCommunicationMailMerge(CommunicationQueue As CommunicationQueue, CommunicationTemplate As CommunicationTemplate) As String
		Return DataServicesFactory.GetFinanceDataService().FinanceCommunicationMailMerge(CommunicationQueue, CommunicationTemplate)
	End Function
	Public Shared Function FoodCommunicationMailMerge(CommunicationQueue As CommunicationQueue, CommunicationTemplate As CommunicationTemplate) As String
		Return DataServicesFactory.GetFoodDataService().FoodCommunicationMailMerge(CommunicationQueue, CommunicationTemplate)
	End Function
	Public Shared Function OperationsCommunicationMailMerge(CommunicationQueue As CommunicationQueue, CommunicationTemplate As CommunicationTemplate) As String
		Return DataServicesFactory.GetCommonDataservice().OperationsCommunicationMailMerge(CommunicationQueue, CommunicationTemplate)
	End Function
	''' <summary>
	''' Returns Nothing for any inputs and never touches a data service.
	''' </summary>
	Public Shared Function VendorCommunicationMailMerge(CommunicationQueue As CommunicationQueue, CommunicationTemplate As CommunicationTemplate) As String
		Return Nothing 'DO NOT CREATE COMMUNICATIONS IN ASPNET_DB THIS IS HANDLED GLOBALLY
	End Function

	Public Shared Function OutreachCommunicationMailMerge(CommunicationQueue As CommunicationQueue, CommunicationTemplate As CommunicationTemplate) As String
		Return Nothing 'DO NOT CREATE COMMUNICATIONS IN ASPNET_DB THIS IS HANDLED GLOBALLY
	End Function
End Class
