' Carries the personal, identity, foster care, WIC category and demographic details entered for an
' applicant as auto-implemented DataContract properties, with no logic of its own.
Imports System.Runtime.Serialization

<DataContract()>
Public Class NewApplicant
	Inherits ModelBase

	#Region " DEPRECATED Properties "

	''' <summary>
	''' ClinicID property
	''' </summary>
	<DataMember()>
	Public Property ClinicID As Integer

	''' <summary>
	''' FamilyID  property.
	''' </summary>
	''' <returns>FamilyID as Integer.</returns>
	<DataMember()>
	Public Property FamilyID As Integer

	#End Region

	#Region "Properites"
	<DataMember()>
	Public Property FirstName As String

	<DataMember()>
	Public Property MiddleName As String

	<DataMember()>
	Public Property LastName As String

	<DataMember()>
	Public Property Suffix As String

	<DataMember()>
	Public Property IdentityDocumentID As Integer

	''' <summary>
	''' DateOfBirth is not nullable, so an unset value is Date's default rather than Nothing, unlike
	''' FosterCareEntryDate.
	''' </summary>
	<DataMember()>
	Public Property DateOfBirth As Date

	<DataMember()>
	Public Property SSN As String

	<DataMember()>
	Public Property GenderValue As String

	''' <summary>
	''' IsFosterChild and ProofOfFosterCareID are independent, and no check here ties them together.
	''' </summary>
	<DataMember()>
	Public Property IsFosterChild As Boolean

	<DataMember()>
	Public Property ProofOfFosterCareID As Integer

	<DataMember()>
	Public Property FosterCareEntryDate As Date?

       <DataMember()>
       Public Property IsChild As Boolean

	<DataMember()>
	Public Property WICCategory As String

	''' <summary>
	''' WICCategory and WICCategoryID are separate auto properties, and nothing here keeps the name
	''' and the ID in step.
	''' </summary>
	<DataMember()>
	Public Property WICCategoryID As Integer

	<DataMember()>
	Public Property DuplicateSearchSaveStatus As String

	<DataMember()>
	Public Property AliasName As String

	<DataMember()>
	Public Property MaidenName As String

	<DataMember()>
	Public Property MaritalStatusID As Integer

	<DataMember()>
	Public Property EducationID As Integer

#End Region

End Class
