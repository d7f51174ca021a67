Imports System.Collections.Generic
Imports System.Linq
Imports System.Runtime.Serialization
#Region "Search Results"

''' <summary>
''' Represents the results of searching for food instruments.
''' </summary>
<DataContract()>
Partial Public Class IndividualToFoodInstrumentSearchResult

    <DataMember()>
    Public Property IndividualID As Integer

    <DataMember()>
    Public Property FoodInstruments As List(Of FoodInstrument)


    ''' <summary>
    ''' Only the first result's instruments are returned; an empty or Nothing result gives a new
    ''' empty list.
    ''' </summary>
    Public Shared Function SearchForIndividualToFoodInstruments(ByVal Filter As FoodInstrumentSearchFilter) As List(Of FoodInstrument)
        Dim results As List(Of IndividualToFoodInstrumentSearchResult) = DataServicesFactory.GetFoodDataService().SearchForIndividualToFoodInstruments(Filter)
        If results IsNot Nothing AndAlso results.Any() Then
            Return results.First().FoodInstruments
        Else
            Return New List(Of FoodInstrument)()
        End If
    End Function

End Class
#End Region

<DataContract()>
Partial Public Class IndividualIDtoFoodInstrumentID
    <DataMember()> Public Property IndividualID As Integer
    <DataMember()> Public Property FoodInstrumentID As Integer

End Class

#Region "Search Filters"

''' <summary>
''' For restricting the results of searching for Food Instruments
''' </summary>
<DataContract()>
Partial Public Class FoodInstrumentSearchFilter

    <DataMember()>
    Public Property FamilyIDs As List(Of Integer)

    <DataMember()>
    Public Property IndividualIDs As List(Of Integer)

    <DataMember()>
    Public Property ctFICreationStatusIDs As List(Of Integer)

    <DataMember()>
    Public Property IssuedStartDate As Date?

    <DataMember()>
    Public Property IssuedEndDate As Date?

    <DataMember()>
    Public Property UsageStartDate As Date?

    <DataMember()>
    Public Property UsageEndDate As Date?
End Class

Public Module FoodInstrumentSearchFilterExtensions
    ''' <summary>
    ''' Determines whether or not the FoodInstrumentSearchFilter
    ''' contains info necessary to search.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function AllowSearch(filter As FoodInstrumentSearchFilter) As Boolean
        ' A search needs at least one family or individual ID; statuses or dates alone do not
        ' allow it.
        Return FilterByFamilyIDs(filter) OrElse FilterByIndividualIDs(filter)
    End Function

    ''' <summary>
    ''' Determines whether or not a FooInstrumentSearchFilter should filter 
    ''' by family id
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function FilterByFamilyIDs(filter As FoodInstrumentSearchFilter) As Boolean
        Return (filter IsNot Nothing AndAlso filter.FamilyIDs IsNot Nothing AndAlso filter.FamilyIDs.Any())
    End Function

    ''' <summary>
    ''' Determines whether or not a FooInstrumentSearchFilter should filter 
    ''' by individual id
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function FilterByIndividualIDs(filter As FoodInstrumentSearchFilter) As Boolean
        Return filter IsNot Nothing AndAlso filter.IndividualIDs IsNot Nothing AndAlso filter.IndividualIDs.Any()
    End Function

    ''' <summary>
    ''' Determines if the filter should filter by Creation Status ID
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function FilterByCreationStatusIDs(filter As FoodInstrumentSearchFilter) As Boolean
        Return filter IsNot Nothing AndAlso filter.ctFICreationStatusIDs IsNot Nothing AndAlso filter.ctFICreationStatusIDs.Any()
    End Function

    ''' <summary>
    ''' Determines if the filter has a valid issued start date
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function FilterByIssuedStartDate(filter As FoodInstrumentSearchFilter) As Boolean
        ' Date.MinValue counts as unset, so a default date adds no condition.
        Return filter IsNot Nothing AndAlso filter.IssuedStartDate.HasValue AndAlso filter.IssuedStartDate.Value > Date.MinValue
    End Function

    ''' <summary>
    ''' Determines if the filter has a valid issued end date
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function FilterByIssuedEndDate(filter As FoodInstrumentSearchFilter) As Boolean
        ' Date.MaxValue counts as unset, so an open end adds no condition.
        Return filter IsNot Nothing AndAlso filter.IssuedEndDate.HasValue AndAlso filter.IssuedEndDate.Value < Date.MaxValue
    End Function

    ''' <summary>
    ''' Determines if the filter has a valid usage start date
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function FilterByUsageStartDate(filter As FoodInstrumentSearchFilter) As Boolean
        Return filter IsNot Nothing AndAlso filter.UsageStartDate.HasValue AndAlso filter.UsageStartDate.Value > Date.MinValue
    End Function

    ''' <summary>
    ''' Determines if the filter has a valid usage end date
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function FilterByUsageEndDate(filter As FoodInstrumentSearchFilter) As Boolean
        Return filter IsNot Nothing AndAlso filter.UsageEndDate.HasValue AndAlso filter.UsageEndDate.Value < Date.MaxValue

    End Function

    ''' <summary>
    ''' Creates the SQL query text to search for individuals relating to food
    ''' instruments.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function CreateSQLQueryForIndividuals(filter As FoodInstrumentSearchFilter) As String
        ' Every condition is joined with AND. A Nothing filter gives only the IsDeleted check,
        ' because each FilterBy test returns False for Nothing.
        Dim sqlQuery As String

        ' Construct an XCData so that dependency scans can pick up the dependencies from this SQL as well
        sqlQuery = <![CDATA[
			SELECT	DISTINCT
					P.IndividualID, FoodInstrumentID = FI.ID 
			FROM	FoodInstrument FI
					JOIN ParticipationToFoodInstrument PtoFI ON PtoFI.FoodInstrumentID = FI.ID
					JOIN Participation P ON P.ID = PtoFI.ParticipationID
			]]>.Value

        ' WHERE is always emitted so that every later clause can begin with AND.
        sqlQuery &= "WHERE P.IsDeleted = 0" & vbCrLf

        If FilterByFamilyIDs(filter) Then
            'Using string format because SQL Server has a bug where SQL string parameters can only have 8000 chars in the entire query.
            If (filter.FamilyIDs.Count = 1) Then
                ' One ID uses equality and several use an IN list, e.g. IDs 4 and 9 give "IN
                ' (4,9)".
                sqlQuery &= String.Format("AND FI.FamilyID = {0}" & vbCrLf, filter.FamilyIDs.First())
            Else
                sqlQuery &= String.Format("AND FI.FamilyID IN ({0})" & vbCrLf, String.Join(",", filter.FamilyIDs))
            End If
        End If

        If FilterByIndividualIDs(filter) Then
            'Using string format because SQL Server has a bug where SQL string parameters can only have 8000 chars in the entire query.
            If (filter.IndividualIDs.Count = 1) Then
                sqlQuery &= String.Format("AND P.IndividualID = {0}" & vbCrLf, filter.IndividualIDs.First())
            Else
                sqlQuery &= String.Format("AND P.IndividualID IN ({0})" & vbCrLf, String.Join(",", filter.IndividualIDs))
            End If
        End If

        If FilterByCreationStatusIDs(filter) Then
            'Using string format because SQL Server has a bug where SQL string parameters can only have 8000 chars in the entire query.
            If (filter.ctFICreationStatusIDs.Count = 1) Then
                sqlQuery &= String.Format("AND FI.ctFICreationStatusID = {0}" & vbCrLf, filter.ctFICreationStatusIDs.First())
            Else
                sqlQuery &= String.Format("AND FI.ctFICreationStatusID IN ({0})" & vbCrLf, String.Join(",", filter.ctFICreationStatusIDs))
            End If
        End If

        If FilterByIssuedStartDate(filter) Then
            ' The time part is dropped, so the comparison starts from midnight of the start day.
            sqlQuery &= String.Format("AND '{0}' <= FI.IssuedDate" & vbCrLf, filter.IssuedStartDate.Value.ToString("MM/dd/yyyy"))
        End If

        If FilterByIssuedEndDate(filter) Then
            ' Moves the end to the last millisecond of its day (86,399,999 ms after midnight), so
            ' vouchers issued at any time that day match. The "ff" format prints two fractional
            ' digits, so the bound reads 23:59:59.99.
            sqlQuery &= String.Format("AND FI.IssuedDate <= '{0}'" & vbCrLf, filter.IssuedEndDate.Value.Date.AddMilliseconds(24 * 60 * 60 * 1000 - 1).ToString("MM/dd/yyyy HH:mm:ss.ff"))
        End If

        ' When both usage dates fall on one day, a voucher matches only if that day lies between
        ' its first and last use dates.
        If FilterByUsageStartDate(filter) AndAlso FilterByUsageEndDate(filter) AndAlso filter.UsageStartDate.Value.Date = filter.UsageEndDate.Value.Date Then
            ' If the usage start and end dates are for the same day, get all vouchers that can actually be used
            ' on that day (e.g. First Use Date <= Day AND Day <= Last Use Date)
            sqlQuery &= String.Format("AND FI.FirstUseDate <= '{0}'" & vbCrLf, filter.UsageStartDate.Value.ToString("MM/dd/yyyy"))
            sqlQuery &= String.Format("AND '{0}' <= FI.LastUseDate" & vbCrLf, filter.UsageStartDate.Value.ToString("MM/dd/yyyy"))
        Else
            If FilterByUsageStartDate(filter) Then
                ' With a start date alone, a voucher matches if it can still be used on or after
                ' that day.
                sqlQuery &= String.Format("AND '{0}' <= FI.LastUseDate" & vbCrLf, filter.UsageStartDate.Value.ToString("MM/dd/yyyy"))
            End If

            If FilterByUsageEndDate(filter) Then
                ' With an end date alone, a voucher matches if its first use is no later than the
                ' end of that day. Combined with the start test this keeps vouchers whose use
                ' period overlaps the range.
                sqlQuery &= String.Format("AND FI.FirstUseDate <= '{0}'" & vbCrLf, filter.UsageEndDate.Value.Date.AddMilliseconds(24 * 60 * 60 * 1000 - 1).ToString("MM/dd/yyyy HH:mm:ss.ff"))
            End If
        End If

        Return sqlQuery
    End Function

    ''' <summary>
    ''' Adds to the filter the family.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function WithFamily(filter As FoodInstrumentSearchFilter, family As Family) As FoodInstrumentSearchFilter
        If filter IsNot Nothing AndAlso family IsNot Nothing Then
            ' The list is created on first use. Duplicates are not removed, so adding the same
            ' family twice repeats its ID in the IN list.
            filter.FamilyIDs = If(filter.FamilyIDs, New List(Of Integer))
            filter.FamilyIDs.Add(family.ID)
        End If
        Return filter
    End Function

    ''' <summary>
    ''' Adds to the filter the individual.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function WithIndividual(filter As FoodInstrumentSearchFilter, individual As Individual) As FoodInstrumentSearchFilter
        If filter IsNot Nothing AndAlso individual IsNot Nothing Then
            ' The list is created on first use, and repeated individuals are kept as duplicates.
            filter.IndividualIDs = If(filter.IndividualIDs, New List(Of Integer))
            filter.IndividualIDs.Add(individual.ID)
        End If
        Return filter
    End Function

    ''' <summary>
    ''' Adds to the filter all ctFICreationStatus values 
    ''' that are in an "Issued" state.
    ''' 3 = Issued
    ''' 7 = Used Converted
    ''' 8 = Rotten Converted
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function WithIssuedCreationStatuses(filter As FoodInstrumentSearchFilter) As FoodInstrumentSearchFilter
        If filter IsNot Nothing Then
            filter.ctFICreationStatusIDs = If(filter.ctFICreationStatusIDs, New List(Of Integer))
            ' These status IDs are appended to any already present, so calling this twice repeats
            ' them in the IN list.
            filter.ctFICreationStatusIDs.AddRange({3, 6, 8, 7})
        End If
        Return filter
    End Function

    ''' <summary>
    ''' Adds the FoodInstrument's "Usage Dates" to the filter.  
    ''' "Usage Dates" are dates that voucher is active on.
    ''' If the family has foodinstruments on these dates, 
    ''' they will be returned from SQL.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function WithUsageForToday(filter As FoodInstrumentSearchFilter) As FoodInstrumentSearchFilter
        ' Start and end are set to the same moment so that the same-day branch of the query
        ' applies. A Nothing filter passes through unchanged.
        filter.WithUsageStartingOn(TormevoDateTime.Now).WithUsageEndingOn(TormevoDateTime.Now)
        Return filter
    End Function

    ''' <summary>
    ''' Adds to the filter the starting date that usage starts at.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function WithUsageStartingOn(filter As FoodInstrumentSearchFilter, ByVal StartDate As Date?) As FoodInstrumentSearchFilter
        If filter IsNot Nothing Then
            ' Passing Nothing clears the start bound.
            filter.UsageStartDate = StartDate
        End If
        Return filter
    End Function

    ''' <summary>
    ''' Adds to the filter the date that usage ends.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function WithUsageEndingOn(filter As FoodInstrumentSearchFilter, ByVal EndDate As Date?) As FoodInstrumentSearchFilter
        If filter IsNot Nothing Then
            ' Passing Nothing clears the end bound.
            filter.UsageEndDate = EndDate
        End If
        Return filter
    End Function
End Module


#End Region


#Region "Server Calls"

''' <summary>
''' Shopping List Extensions
''' </summary>
<DataContract()>
Partial Public Class ShoppingListItem

#Region "Properties"

    <DataMember()> Public Property FamilyID As String
    <DataMember()> Public Property GuardName As String
    <DataMember()> Public Property PartName As String
    <DataMember()> Public Property SerialNumber As String
    <DataMember()> Public Property FirstUseDate As Date
    <DataMember()> Public Property LastUseDate As Date
    <DataMember()> Public Property Description As String
    <DataMember()> Public Property Quantity As Decimal
    <DataMember()> Public Property UOM As String
    <DataMember()> Public Property RecordType As Integer
    <DataMember()> Public Property ctunitofmeasure As Integer


#End Region

#Region "Functions"
    Public Shared Function GetShoppingList(FamilyID As integer, FamilyWICID As string, LanguageID As integer) As List(Of ShoppingListItem)
        Return DataServicesFactory.GetFoodDataService().GetEBTShoppingList(FamilyID, FamilyWICID, LanguageID)
    End Function
#End Region

End Class

#End Region
