' Describes reference tables from an embedded XML metadata resource, fetches and saves their rows
' through the common data service, and declares lookup types with their ID enumerations and small
' static mappings. ReferenceTable reads named metadata nodes through GetMetaDataItem, and the
' cached properties in the other part of the class call it. Per-table where clauses, hidden
' columns and foreign-key mappings from those nodes decide which SQL filter and which foreign
' tables go with a load. Foreign table names are derived from columns ending in ID and passed with
' the table name to the data service. The Algorithm types supply operator rules and placeholder,
' function and domain IDs, while EBTErrorCode and ComplianceBuyAssessment resolve values against
' Configuration.Current.
Imports Tormevo.Model.Base
Imports Tormevo.Model.Framework
Imports System.Data.Linq
Imports System.Linq.Expressions
Imports Tormevo.Framework.DataServices
Imports System.Data.SqlClient
Imports System.Configuration
Imports System.Xml.Serialization
Imports System.Runtime.Serialization
Imports System.Reflection
Imports System.Data.Metadata.Edm
Imports System.Linq
Imports Tormevo.Model.Document
Imports System.IO


#Region "Reference Table"
Namespace Lookup

	''' <summary>
	''' meta data on the other tables.
	''' </summary>
	Partial Public Class ReferenceTable
		Inherits ModelBase

		''' <summary>
		''' Name of the embedded manifest resource that GetMetaDataItem opens;
		''' GetManifestResourceStream returns Nothing for an unknown name, and the StreamReader then
		''' throws ArgumentNullException.
		''' </summary>
		Public Shared MetadataFileName As String = "ReferenceTableMetadata.xml"
		''' <summary>
		''' Audit and key columns that GetAllForeignTableNamesForTable never treats as foreign keys
		''' and that GetForeignTableRecords drops from lookup rows, except ID, which it keeps;
		''' matching is by exact, case-sensitive name.
		''' </summary>
		Public Shared ExcludedColumns As New List(Of String)(New String() {"ID", "CreatedDate", "CreatedByAppUserID", "LastModifiedDate", "LastModifiedByAppUserID"})
		Public Shared DefaultHiddenColumns As New List(Of String)(New String() {"ID", "CreatedByAppUserID", "LastModifiedByAppUserID", RowGuidString})
		''' <summary>
		''' Used two ways: as the key column GetForeignTableRecords keeps, and as the suffix that
		''' marks a column as a foreign key, e.g. RegionID.
		''' </summary>
		Public Shared IDColumnName As String = "ID"

		Public Property IsStatic As Boolean
		Public Property Name As String
		Public Property Description As String
		Public Property ViewName As String
		Public Property ClassName As String

		''' <summary>
		''' Reads and parses the whole embedded document on every call and returns the first element
		''' anywhere in it with the given name; Single throws when no element matches, so the
		''' caching properties get nothing to store.
		''' </summary>
		Public Shared Function GetMetaDataItem(ByVal NodeName As String) As XElement

			Dim _Stream As Stream = GetType(ReferenceTable).Assembly.GetManifestResourceStream(MetadataFileName)
			Dim _XMLDocument As String
			Using _StreamReader As New StreamReader(_Stream)
				_XMLDocument = _StreamReader.ReadToEnd()
			End Using
			Return XDocument.Parse(_XMLDocument).Descendants(NodeName).Take(1).Single()

		End Function

		''' <summary>
		''' Get all records
		''' </summary>
		Public Shared Function GetReferenceTableData(ByVal schemaInfo As DataTable) As DataSet
			Dim tableName As String = schemaInfo.TableName
			' Looks up this table's WhereClause in the Sql node by exact, case-sensitive Name;
			' with no matching Table element the clause is Nothing and is passed on as such.
			Dim whereClauseAttribute As String = ReferenceTable.SqlClause.Elements("Table").Where(Function(t) t.Attribute("Name").Value = tableName).Select(Function(t) t.Attribute("WhereClause").Value).Take(1).SingleOrDefault()

			' Foreign tables come from the schema rows' COLUMN_NAME values, so schemaInfo must
			' carry that column and be named after the table.
			Dim foreignTableNames As List(Of String) = ReferenceTable.GetAllForeignTableNamesForTable(schemaInfo)

			Return DataServicesFactory.GetCommonDataservice.GetReferenceTableData(tableName, whereClauseAttribute, foreignTableNames)

		End Function

		''' <summary>
		''' Same WhereClause lookup as GetReferenceTableData but with no foreign tables;
		''' GetForeignTableRecords uses it to fill one referenced table.
		''' </summary>
		Public Shared Function GetRecordsForTable(ByVal tableName As String) As DataTable

			Dim whereClauseAttribute As String = ReferenceTable.SqlClause.Elements("Table").Where(Function(t) t.Attribute("Name").Value = tableName).Select(Function(t) t.Attribute("WhereClause").Value).Take(1).SingleOrDefault()


			Return DataServicesFactory.GetCommonDataservice.GetAllRecordsForReferenceTable(tableName, whereClauseAttribute)

		End Function


		Public Shared Function GetForeignTableRecords(ByVal tableName As String) As DataTable

			' Strips a trailing Parent so the name resolves to the base table: RegionParent has 12
			' characters, and removing 6 from index 6 leaves Region. The test is case-sensitive.
			If (tableName.EndsWith("Parent")) Then
				tableName = tableName.Remove(tableName.Length - 6, 6)
			End If

			Dim table As DataTable = ReferenceTable.GetRecordsForTable(tableName)

			' Drops the audit columns but keeps ID so rows can still be matched to foreign key
			' values; columns the table lacks are skipped.
			For Each columnName As String In ReferenceTable.ExcludedColumns
				If (columnName = ReferenceTable.IDColumnName) Then
				ElseIf (table.Columns.Contains(columnName)) Then
					table.Columns.Remove(columnName)
				End If
			Next

			Return table

		End Function

		Public Shared Function GetTableColumnSchemaInformation(ByVal TableName As String) As DataTable
			Return DataServicesFactory.GetCommonDataservice.GetTableSchemaInformation(TableName)
		End Function

		Public Shared Sub PersistReferenceTableData(ByVal dataTable As DataTable)
			DataServicesFactory.GetCommonDataservice.PersistReferenceTableData(dataTable)
		End Sub

		''' <summary>
		''' True unless the LockAdditionAndDeletions node has a Table element for this Name, matched
		''' case-insensitively through ToUpper, whose AllowAdd says false.
		''' </summary>
		Public ReadOnly Property IsAllowAdd As Boolean
			Get

				' SingleOrDefault throws if two Table elements match the same name; no match
				' yields Nothing.
				Dim _AddValue As String = (From x As XElement In LockAdditionAndDeletionList.Elements("Table") Where x.Attribute("Name").Value.ToUpper = Me.Name.ToUpper Select x.Attribute("AllowAdd").Value).SingleOrDefault
				' A missing or empty AllowAdd value means additions are allowed.
				If String.IsNullOrEmpty(_AddValue) Then

					Return True

				End If

				' Boolean.Parse accepts True or False in any letter case; any other text throws
				' FormatException.
				Return Boolean.Parse(_AddValue)

			End Get
		End Property

		''' <summary>
		''' Builds one table name per foreign key column: a RegionID column with no mapping yields
		''' Region, while a mapped column yields the mapping's TargetTable. Duplicates are removed
		''' before returning.
		''' </summary>
		Private Shared Function GetAllForeignTableNamesForTable(schemaInfo As DataTable) As List(Of String)
			Dim columnName, actualTableName As String
			Dim result As New List(Of String)
			For Each column As DataRow In schemaInfo.Rows
				columnName = column("COLUMN_NAME").ToString
				' A column counts as a foreign key when its name ends in ID and it is not in
				' ExcludedColumns, so ID itself and CreatedByAppUserID are skipped.
				If (columnName.EndsWith(IDColumnName) And ExcludedColumns.IndexOf(columnName) < 0) Then
					' Hidden columns are left out only for the FormulaSupplier table; every other
					' table keeps its hidden foreign keys.
					If ((schemaInfo.TableName <> "FormulaSupplier") OrElse (Not IsColumnHidden(schemaInfo.TableName, columnName))) Then
						actualTableName = GetActualForeignTableName(schemaInfo.TableName, columnName)
						If (String.IsNullOrEmpty(actualTableName)) Then
							' With no mapping the table name is the column name minus its
							' two-character ID suffix.
							result.Add(columnName.Remove(columnName.Length - 2, 2))
						Else
							result.Add(actualTableName)
						End If
					End If
				End If
			Next
			' Ensure unique rows
			Return (From name As String In result Distinct).ToList
		End Function

		''' <summary>
		''' True when any HideColumn element names both this table and this column, each compared
		''' case-insensitively.
		''' </summary>
		Private Shared Function IsColumnHidden(TableName As String, ColumnName As String) As Boolean
			Return (From _HideColumn As XElement In (HideColumnsPerTable.Elements("HideColumn")) Where String.Compare(_HideColumn.Attribute("TableName").Value, TableName, True) = 0 AndAlso String.Compare(_HideColumn.Attribute("ColumnName").Value, ColumnName, True) = 0 Select _HideColumn).FirstOrDefault IsNot Nothing
		End Function

		''' <summary>
		''' Returns the TargetTable of the Mapping whose SourceTable and ForeignKeyColumnName both
		''' match, ignoring case, or Nothing when none matches; two matching mappings make
		''' SingleOrDefault throw.
		''' </summary>
		Public Shared Function GetActualForeignTableName(sourceTable As String, columnName As String) As String
			Return (From m In (ReferenceTable.ForeignTableMappings.Elements("Mapping")) Where String.Compare(m.Attribute("SourceTable").Value, sourceTable, True) = 0 And (
								String.Compare(m.Attribute("ForeignKeyColumnName").Value, columnName, True) = 0) Select m.Attribute("TargetTable").Value).SingleOrDefault
		End Function

	End Class

	<Serializable()> _
	Public Class StaffTrainingStatus
		Inherits LookupBase

	End Class

	<Serializable()> _
	Public Class LocalAgencyAndClinicAnalysisReportType
		Inherits LookupBase

	End Class

	<Serializable()> _
	Public Class EBTRedemptionTransactionType
		Inherits LookupBase

	End Class

	<Serializable()> _
	<DataContractAttribute()> _
	Public Class OutreachIndividualCommunicationPreference
		Inherits LookupBase

	End Class

	<Serializable()> _
	<DataContractAttribute()> _
	Public Class OutreachOrganizationSiteType
		Inherits LookupBase

	End Class

	<Serializable()> _
	<DataContractAttribute()> _
	Public Class OutreachOrganizationType
		Inherits LookupBase

	End Class

	<Serializable()> _
	Public Class StaffEventStatus
		Inherits LookupBase

	End Class

	<Serializable()> _
	<DataContractAttribute()> _
	Public Class EBTErrorCode
		Inherits LookupBase

		Private _ErrorCode As String

		<DataMemberAttribute()> _
		Public Property ErrorCode() As String
			Get
				Return _ErrorCode
			End Get
			Set(value As String)
				_ErrorCode = value
			End Set
		End Property

		''' <summary>
		''' Returns the ID of the configured error code equal to errorCode, or 0 when none matches;
		''' SingleOrDefault throws if the code appears twice.
		''' </summary>
		Public Shared Function GetErrorCodeID(ByVal errorCode As String) As Integer

			Return Configuration.Current.EBTErrorCodes.Where(Function(o) o.ErrorCode = errorCode).Select(Function(o) o.ID).SingleOrDefault()

		End Function

		''' <summary>
		''' Reverse of GetErrorCodeID; returns Nothing when no configured code has this ID.
		''' GetErrorCodeName below returns the Name the same way.
		''' </summary>
		Public Shared Function GetErrorCode(ByVal errorCodeID As Integer) As String

			Return Configuration.Current.EBTErrorCodes.Where(Function(o) o.ID = errorCodeID).Select(Function(o) o.ErrorCode).SingleOrDefault()

		End Function

		Public Shared Function GetErrorCodeName(ByVal errorCode As String) As String

			Return Configuration.Current.EBTErrorCodes.Where(Function(o) o.ErrorCode = errorCode).Select(Function(o) o.Name).SingleOrDefault()

		End Function

		''' <summary>
		''' Unlike GetErrorCodeID this uses FirstOrDefault, so a duplicated code returns the first
		''' ID instead of throwing.
		''' </summary>
		Public Shared Function GetEBTErrorCodeID(ByVal errorCode As String) As Integer

			Dim ebtErrorCodeID As Integer = Configuration.Current.EBTErrorCodes.Where(Function(o) o.ErrorCode = errorCode).Select(Function(o) o.ID).FirstOrDefault()

			' Comparing an Integer with Nothing compares it with 0, so an unknown code, or one
			' whose ID is 0, returns 239 instead.
			Return If(ebtErrorCodeID = Nothing, 239, ebtErrorCodeID)

		End Function

	End Class

	<Serializable()> _
	Public Class OnlineApplicantStatus
		Inherits LookupBase

	End Class

	<Serializable()> _
	Public Class AccountingPreTransactionCategory
		Inherits LookupBase

		''' <summary>
		''' Maps IDs 1 to 10 to fixed display labels; any other ID, including 0 and negatives, gives
		''' String.Empty rather than throwing.
		''' </summary>
		Public Shared Function AccountingPreTransactionCategoryByID(ID As Integer) As String

			If (ID = 1) Then

				Return "Other Program Income"

			ElseIf (ID = 2) Then

				Return "Reserves"

			ElseIf (ID = 3) Then

				Return "Encumbrances"

			ElseIf (ID = 4) Then

				Return "Rebate Invoices"

			ElseIf (ID = 5) Then

				Return "EBCI Invoices"

			ElseIf (ID = 6) Then

				Return "Expenses"

			ElseIf (ID = 7) Then

				Return "Revenues"

			ElseIf (ID = 8) Then

				Return "Post-Payment Vendor Collections"

			ElseIf (ID = 9) Then

				Return "Participant Collections"

			ElseIf (ID = 10) Then

				Return "Other Credits"

			Else

				Return String.Empty

			End If

		End Function

	End Class

	<Serializable()> _
	<DataContractAttribute()> _
	Public Class AlgorithmDomain
		Inherits LookupBase

		''' <summary>
		''' Algorithm domain IDs; Algorithm.Validate accepts 1 to 3.
		''' </summary>
		Public Enum Domain
			Budget = 1
			Rebate = 2
			Caseload = 3
		End Enum

	End Class

	<Serializable()> _
	<DataContractAttribute()> _
	Public Class AlgorithmFunction
		Inherits LookupBase

		Private _ParameterCount As Byte

		''' <summary>
		''' Algorithm function IDs that Algorithm.ExecuteFunction evaluates.
		''' </summary>
		Public Enum [Function]
			ROUND = 1
			UPPER = 2
			LOWER = 3
			MAX = 4
			MIN = 5
			COALESCE = 6
		End Enum

		<DataMemberAttribute()> _
		Public Property ParameterCount As Byte
			Get
				Return _ParameterCount
			End Get
			Set(value As Byte)
				_ParameterCount = value
			End Set
		End Property

	End Class

	<Serializable()> _
	<DataContractAttribute()>
	Public Class AlgorithmOperator
		Inherits LookupBase

		''' <summary>
		''' Left for the five binary operators and None for the rest, as GetOperatorAssociativity
		''' assigns them.
		''' </summary>
		Public Enum Associativity

			None

			Left

			Right

		End Enum

		''' <summary>
		''' Members have no explicit values, so they number 0 (Plus) to 8 (Comma) in declaration
		''' order; inserting or reordering members changes those numbers.
		''' </summary>
		Public Enum [Operator]

			Plus

			Minus

			Multiply

			Divide

			[Modulo]

			LeftParenthesis

			RightParenthesis

			Percentage

			Comma

		End Enum

		''' <summary>
		''' Left-associative means equal-rank operators group from the left, e.g. a - b - c as (a -
		''' b) - c; parentheses, Percentage and Comma get None.
		''' </summary>
		Public Shared Function GetOperatorAssociativity(op As [Operator]) As Associativity

			If (op = [Operator].Plus Or
				op = [Operator].Minus Or
				op = [Operator].Multiply Or
				op = [Operator].Divide Or
				op = [Operator].[Modulo]) Then

				Return (Associativity.Left)

			End If

			Return (Associativity.None)

		End Function

		''' <summary>
		''' Multiply, Divide and Modulo rank 2, Plus and Minus 1, and the four special operators 0,
		''' so in a + b * c the multiplication ranks above the addition. A member added to the enum
		''' without a branch here falls through and returns the Integer default 0.
		''' </summary>
		Public Shared Function GetOperatorPrecedence(op As [Operator]) As Integer

			If (op = [Operator].Comma Or
				op = [Operator].LeftParenthesis Or
				op = [Operator].RightParenthesis Or
				op = [Operator].Percentage) Then

				Return (0)

			ElseIf (op = [Operator].Plus Or
					op = [Operator].Minus) Then

				Return (1)

			ElseIf (op = [Operator].Multiply Or
					op = [Operator].Divide Or
					op = [Operator].[Modulo]) Then

				Return (2)

			End If

		End Function

		''' <summary>
		''' IsBinaryOperator and IsSpecialOperator split the nine members between them, with each
		''' member in exactly one of the two sets.
		''' </summary>
		Public Shared Function IsBinaryOperator(op As [Operator]) As Boolean

			Return (op = [Operator].Plus Or
					op = [Operator].Minus Or
					op = [Operator].Multiply Or
					op = [Operator].Divide Or
					op = [Operator].[Modulo])

		End Function

		Public Shared Function IsSpecialOperator(op As [Operator]) As Boolean

			Return (op = [Operator].Comma Or
					op = [Operator].LeftParenthesis Or
					op = [Operator].RightParenthesis Or
					op = [Operator].Percentage)

		End Function

	End Class

	<Serializable()> _
	<DataContractAttribute()> _
	Public Class AlgorithmPlaceholder
		Inherits LookupBase

		Private _ctAlgorithmDomainID As Integer

		<DataMemberAttribute()> _
		Public Property ctAlgorithmDomainID() As Integer
			Get
				Return _ctAlgorithmDomainID
			End Get
			Set(value As Integer)
				_ctAlgorithmDomainID = value
			End Set
		End Property

		''' <summary>
		''' Values run 1 to 35 and then 48; 36 through 47 are unassigned, so casting an Integer in
		''' that gap gives a value with no member name.
		''' </summary>
		Public Enum [Caseload]

			Flag = 1

			Population = 2

			RaceAndEthnicity = 3

			AlternateFundingPercentage = 4

			Recertification = 5

			AlternateFundingMaxParticipation = 6

			AgencyPriorYearAvgParticipation = 7

			Agency2YearAgoAvgParticipation = 8

			Agency3YearAgoAvgParticipation = 9

			AgencyCurrentYearAvgParticipation = 10

			PreviousYearMaxClinicCapacity = 11

			ClinicPriorYearAvgParticipation = 12

			Clinic2YearAgoAvgParticipation = 13

			Clinic3YearAgoAvgParticipation = 14

			ClinicPriorYearMaxParticipation = 15

			AgencyPriorYearMaxParticipation = 16

			ClinicPriorYearCaseloadAssignment = 17

			ClinicCurrentYearMaxParticipation = 18

			AgencyCurrentYearMaxParticipation = 19

			AgencyCurrentYearCaseloadAssignment = 20

			AgencyMostRecentAvg4QParticipation = 21

			AgencyMostRecentAvg4Q1MParticipation = 22

			AgencyMostRecentAvg1HParticipation = 23

			AgencyMostRecentAvg2HParticipation = 24

			AgencyMostRecentAvg2QParticipation = 25

			AgencyMostRecentMax4Q1MParticipation = 26

			AgencyMostRecentMax1HParticipation = 27

			AgencyMostRecentMax4QParticipation = 28

			AgencyMostRecentMax2HParticipation = 29

			''' <summary>
			''' 30 and 48 are the prior and current year values that the NC custom caseload rule
			''' reads.
			''' </summary>
			StatePriorYearMaxParticipationByLocalAgency = 30

			AgencyMostRecentMax2QParticipation = 31

			AgencyMostRecentAvg2QPregnantParticipation = 32

			AgencyMostRecentAvg4QPregnantParticipation = 33

			AgencyMostRecentAvg1To3QPregnantParticipation = 34

			AgencyPriorYearCaseloadAssignment = 35

			StateCurrentYearMaxParticipationByLocalAgency = 48

		End Enum

		''' <summary>
		''' Budget placeholder IDs that BudgetAlgorithm evaluates.
		''' </summary>
		Public Enum [Budget]
			AgencyMostRecentAvgParticipation = 1
			AgencyMostRecentMaxParticipation = 2
			AgencyMostRecentAvg4QParticipation = 3
			AgencyMostRecentAvg4Q1MParticipation = 4
			AgencyMostRecentAvg1HParticipation = 5
			AgencyMostRecentAvg2HParticipation = 6
			AgencyMostRecentAvg2QParticipation = 7
			AgencyMostRecentMax4Q1MParticipation = 8
			AgencyMostRecentMax1HParticipation = 9
			AgencyMostRecentMax4QParticipation = 10
			AgencyMostRecentMax2HParticipation = 11
			AgencyMostRecentMax2QParticipation = 12
			AgencyCurrentTargetCaseload = 13
			AgencyPriorYearTargetCaseload = 14
			AgencyPriorYearNsaAllocation = 15
			AgencyCurrentNsaAllocation = 16
			AgencyPriorYearBfpcAllocation = 17
			AgencyCurrentBfpcAllocation = 18
			AgencyPriorYearFMAllocation = 19
			AgencyCurrentFMAllocation = 20
			''' <summary>
			''' The same placeholder name carries different numbers per domain, 21 here but 48 in
			''' Caseload, so an ID means something only together with its domain.
			''' </summary>
			StateCurrentYearMaxParticipationByLocalAgency = 21
			StatePriorYearMaxParticipationByLocalAgency = 22
		End Enum

		''' <summary>
		''' Rebate placeholder IDs that RebateAlgorithm evaluates. RebateAlgorithm.Execute tests for
		''' 1, 2, 3 and 52 to decide which data to load.
		''' </summary>
		Public Enum [Rebate]
			FIRedemptionAmount = 1
			VendorItemPrice = 2
			PeerGroupItemPrice = 3
			IssuedCanCount = 52
			ContractRebateAmount = 53
			ContractWholesaleAmount = 54
		End Enum

		''' <summary>
		''' Builds a new six-element array on each call, so changes to the returned array do not
		''' carry over; CaseloadAgencyPlaceholders subtracts this set.
		''' </summary>
		Public Shared ReadOnly Property CaseloadClinicPlaceholders As Caseload()
			Get
				Return ({AlgorithmPlaceholder.Caseload.ClinicPriorYearAvgParticipation,
						AlgorithmPlaceholder.Caseload.Clinic2YearAgoAvgParticipation,
						AlgorithmPlaceholder.Caseload.Clinic3YearAgoAvgParticipation,
						AlgorithmPlaceholder.Caseload.ClinicPriorYearMaxParticipation,
						AlgorithmPlaceholder.Caseload.ClinicPriorYearCaseloadAssignment,
						AlgorithmPlaceholder.Caseload.ClinicCurrentYearMaxParticipation})
			End Get
		End Property

		''' <summary>
		''' Except keeps the ascending order of Enum.GetValues, giving 1 to 11, 16, 19 to 35 and 48;
		''' 11 is included because it is not in the clinic list.
		''' </summary>
		Public Shared ReadOnly Property CaseloadAgencyPlaceholders As Caseload()
			Get
				' The agency set is every Caseload value not listed as a clinic placeholder: 36
				' values minus 6 gives 30. A new member counts as agency unless it is added above.
				Return (System.[Enum].GetValues(GetType(AlgorithmPlaceholder.Caseload)).Cast(Of AlgorithmPlaceholder.Caseload)().Except(CaseloadClinicPlaceholders)).ToArray()
			End Get
		End Property

	End Class

	<Serializable()> _
	<DataContractAttribute()> _
	Public Class AlternateFundingSource
		Inherits LookupBase

	End Class

	<Serializable()> _
	<DataContractAttribute()> _
	Public Class CaseAppealReason
		Inherits LookupBase

	End Class

	<Serializable()> _
	<DataContractAttribute()> _
	Public Class CaseAppealStatus
		Inherits LookupBase

	End Class

	<Serializable()> _
	Public Class CaseInvestigationReason
		Inherits LookupBase

	End Class

	<Serializable()> _
	Public Class ComplianceBuyStatus
		Inherits LookupBase

	End Class

	<Serializable()> _
	Public Class ComplianceBuyAssessment
		Inherits LookupBase

		''' <summary>
		''' Cached AssessmentType resolved from AssessmentTypeID; Nothing means not yet resolved.
		''' </summary>
		Private m_AssessmentType As AssessmentType
		Private _AssessmentTypeID As Integer

		<DataMemberAttribute()> _
		Public Property AssessmentTypeID() As Integer
			Get
				Return _AssessmentTypeID
			End Get
			Set(value As Integer)
				_AssessmentTypeID = value
				' Clears the cache so the next AssessmentType read resolves the new ID.
				m_AssessmentType = Nothing
			End Set
		End Property

		Public Property AssessmentType As AssessmentType
			Get
				' An ID of 0 returns Nothing; otherwise Single throws if the ID is missing from
				' Configuration.Current.AssessmentType or listed twice.
				If (m_AssessmentType Is Nothing AndAlso AssessmentTypeID <> 0) Then
					m_AssessmentType = Configuration.Current.AssessmentType.Where(Function(_Item) _Item.ID = AssessmentTypeID).Single()
				End If
				Return (m_AssessmentType)
			End Get
			Set(value As AssessmentType)
				If (value IsNot Nothing) Then
					' Only the ID is stored, and setting it clears the cache, so the next read
					' returns the configuration's instance, not the one passed in.
					Me.AssessmentTypeID = value.ID
				Else
					' Assigning Nothing throws; setting AssessmentTypeID to 0 is the only way to
					' leave the type empty.
					Throw New ArgumentException
				End If
			End Set
		End Property

	End Class

	<Serializable()> _
	<DataContractAttribute()> _
	Public Class Region
		Inherits LookupBase

		Private _Description As String

		<DataMemberAttribute()> _
		Public Property Description() As String
			Get
				Return _Description
			End Get
			Set(value As String)
				_Description = value
			End Set
		End Property

	End Class

	<Serializable()> _
	<DataContractAttribute()> _
	Public Class OrganizationType
		Inherits LookupBase

		Private _Description As String

		<DataMemberAttribute()> _
		Public Property Description() As String
			Get
				Return _Description
			End Get
			Set(value As String)
				_Description = value
			End Set
		End Property

	End Class

	<Serializable()> _
	Public Class DashboardType
		Inherits LookupBase

	End Class

	<Serializable()> _
	Public Class ExpenseReportStatus
		Inherits LookupBase

		''' <summary>
		''' Expense report status IDs: a report is saved as a draft, then submitted, then reviewed.
		''' </summary>
		Public Enum Status
			Draft = 1
			Submitted = 2
			Reviewed = 3
		End Enum

	End Class

	<Serializable()> _
	<DataContractAttribute()> _
	Public Class FtpConfigType
		Inherits LookupBase

	End Class

	<Serializable()> _
	Public Class FundConversionType
		Inherits LookupBase

	End Class

	<Serializable()> _
	Public Class MedicaidBillingDetailStatus
		Inherits LookupBase

		''' <summary>
		''' Medicaid billing detail status IDs, following a detail from the 837 claim file to the
		''' 835 advice.
		''' </summary>
		Public Enum Status
			Pending = 1
			Billed = 2
			Paid = 3
			Denied = 4
		End Enum

	End Class

	<Serializable()> _
	Public Class MedicaidVerificationResponse
		Inherits LookupBase

	End Class

	<Serializable()> _
	Public Class NonAnalysisOpenInvestigationReason
		Inherits LookupBase

	End Class

	<Serializable()> _
	Public Class PendingListAddedReason
		Inherits LookupBase

	End Class

End Namespace

#End Region
