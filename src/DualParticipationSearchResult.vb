' Holds one flat search row that lays two matched participation records side by side, with suffix
' 1 and suffix 2 properties, and splits that row into two DualParticipationDetail objects. Each
' shared search method sends its filter to the matching family data service query. When rows come
' back, ConstructDualParticipationDetails turns each row into a tuple of its two details. When no
' rows come back, the method returns Nothing instead of an empty list. Each detail is built lazily
' on first request and cached in a private field, so the first call fixes its contents.
Imports System.Runtime.Serialization

''' <summary>
''' Under data contract rules only members marked DataMember are carried, so the two cached detail
''' fields below are not part of the contract and start as Nothing again after such a
''' deserialization.
''' </summary>
<DataContract>
<Serializable>
Public Class DualParticipationSearchResult
    ''' <summary>
    ''' Cache for the first record's detail, filled by the first GetDualParticipation1Details call;
    ''' setting suffix 1 properties after that call does not change the cached object.
    ''' </summary>
    Private m_DualParticipationDetail1 As DualParticipationDetail
    Private m_DualParticipationDetail2 As DualParticipationDetail

    ''' <summary>
    ''' Properties ending in 1 describe the first record of the pair and are copied one to one into
    ''' the first detail.
    ''' </summary>
    <DataMember>
    Public Property IndividualID1() As Integer

    <DataMember>
    Public Property LocalAgencyID1() As Integer

    <DataMember>
    Public Property LocalAgencyName1() As String

    <DataMember>
    Public Property ClinicID1() As Integer

    <DataMember>
    Public Property ClinicName1() As String

    <DataMember>
    Public Property ParticipantID1() As String

    <DataMember>
    Public Property ParticipantName1() As String

    <DataMember>
    Public Property FamilyWicID1() As String

    <DataMember>
    Public Property ParentGuardianName1() As String

    <DataMember>
    Public Property WICCategory1() As String

    <DataMember>
    Public Property CertificationStartDate1() As Nullable(Of Date)

    <DataMember>
    Public Property CertificationEffectiveDate1() As Nullable(Of Date)

    <DataMember>
    Public Property CertificationEndDate1() As Nullable(Of Date)

    <DataMember>
    Public Property Gender1() As String

    ''' <summary>
    ''' Unlike the certification dates, the date of birth is a plain Date, so a row that never sets
    ''' it holds the Date default value rather than Nothing.
    ''' </summary>
    <DataMember>
    Public Property DateofBirth1() As Date

    <DataMember>
    Public Property BirthWeight1() As Nullable(Of Decimal)

    <DataMember>
    Public Property AuthorizedRepresentativeName1() As String

    <DataMember>
    Public Property AuthorizedRepresentativeStreetAddress1() As String

    <DataMember>
    Public Property AuthorizedRepresentativeCityStateZip1() As String

    <DataMember>
    Public Property FoodInstrumentSerialNumber1() As Nullable(Of Decimal)

    <DataMember>
    Public Property FoodInstrumentIssuedDate1() As Nullable(Of Date)

    <DataMember>
    Public Property FoodInstrumentPaidDate1() As Nullable(Of Date)

    <DataMember>
    Public Property ParticipationMonth1() As String

    <DataMember>
    Public Property Source1() As String

    <DataMember>
    Public Property IsOtherState1() As Boolean

    <DataMember>
    Public Property ClinicAlternateID1() As String


    ''' <summary>
    ''' Properties ending in 2 describe the second record; here LocalAgencyID2 and ClinicID2 are
    ''' nullable while their side 1 counterparts are not, so the second record may carry no agency
    ''' or clinic.
    ''' </summary>
    <DataMember>
    Public Property IndividualID2() As Integer

    <DataMember>
    Public Property LocalAgencyID2() As Nullable(Of Integer)

    <DataMember>
    Public Property LocalAgencyName2() As String

    <DataMember>
    Public Property ClinicID2() As Nullable(Of Integer)

    <DataMember>
    Public Property ClinicName2() As String

    <DataMember>
    Public Property ParticipantID2() As String

    <DataMember>
    Public Property ParticipantName2() As String

    <DataMember>
    Public Property FamilyWicID2() As String

    <DataMember>
    Public Property ParentGuardianName2() As String

    <DataMember>
    Public Property WICCategory2() As String

    <DataMember>
    Public Property CertificationStartDate2() As Nullable(Of Date)

    <DataMember>
    Public Property CertificationEffectiveDate2() As Nullable(Of Date)

    <DataMember>
    Public Property CertificationEndDate2() As Nullable(Of Date)

    <DataMember>
    Public Property Gender2() As String

    <DataMember>
    Public Property DateofBirth2() As Date

    <DataMember>
    Public Property BirthWeight2() As Nullable(Of Decimal)

    <DataMember>
    Public Property AuthorizedRepresentativeName2() As String

    <DataMember>
    Public Property AuthorizedRepresentativeStreetAddress2() As String

    <DataMember>
    Public Property AuthorizedRepresentativeCityStateZip2() As String

    <DataMember>
    Public Property FoodInstrumentSerialNumber2() As Nullable(Of Decimal)

    <DataMember>
    Public Property FoodInstrumentIssuedDate2() As Nullable(Of Date)

    <DataMember>
    Public Property FoodInstrumentPaidDate2() As Nullable(Of Date)

    <DataMember>
    Public Property ParticipationMonth2() As String

    <DataMember>
    Public Property Source2() As String

    <DataMember>
    Public Property IsOtherState2() As Boolean

    <DataMember>
    Public Property ClinicAlternateID2() As String

    ''' <summary>
    ''' Builds the first detail once by copying every suffix 1 property, then returns that same
    ''' instance on every later call, so all callers share one object and see any edits made to it.
    ''' </summary>
    Public Function GetDualParticipation1Details() As DualParticipationDetail
        If m_DualParticipationDetail1 Is Nothing Then
            m_DualParticipationDetail1 = New DualParticipationDetail()
            With m_DualParticipationDetail1
                .IndividualID = Me.IndividualID1
                .LocalAgencyID = Me.LocalAgencyID1
                .LocalAgencyName = Me.LocalAgencyName1
                .ClinicID = Me.ClinicID1
                .ClinicName = Me.ClinicName1
                .ParticipantID = Me.ParticipantID1
                .ParticipantName = Me.ParticipantName1
                .FamilyWicID = Me.FamilyWicID1
                .ParentGuardianName = Me.ParentGuardianName1
                .WICCategory = Me.WICCategory1
                .CertificationStartDate = Me.CertificationStartDate1
                .CertificationEffectiveDate = Me.CertificationEffectiveDate1
                .CertificationEndDate = Me.CertificationEndDate1
                .Gender = Me.Gender1
                .DateofBirth = Me.DateofBirth1
                .BirthWeight = Me.BirthWeight1
                .AuthorizedRepresentativeName = Me.AuthorizedRepresentativeName1
                .AuthorizedRepresentativeStreetAddress = Me.AuthorizedRepresentativeStreetAddress1
                .AuthorizedRepresentativeCityStateZip = Me.AuthorizedRepresentativeCityStateZip1
                .FoodInstrumentSerialNumber = Me.FoodInstrumentSerialNumber1
                .FoodInstrumentIssuedDate = Me.FoodInstrumentIssuedDate1
                .FoodInstrumentPaidDate = Me.FoodInstrumentPaidDate1
                .ParticipationMonth = Me.ParticipationMonth1
                .Source = Me.Source1
                .IsOtherState = Me.IsOtherState1
                .ClinicAlternateID = Me.ClinicAlternateID1
            End With
        End If
        Return m_DualParticipationDetail1
    End Function

    ''' <summary>
    ''' Mirrors GetDualParticipation1Details for the suffix 2 properties, with its own cache field,
    ''' so the two details are independent objects.
    ''' </summary>
    Public Function GetDualParticipation2Details() As DualParticipationDetail
        If m_DualParticipationDetail2 Is Nothing Then
            m_DualParticipationDetail2 = New DualParticipationDetail()
            With m_DualParticipationDetail2
                .IndividualID = Me.IndividualID2
                ' The nullable agency and clinic IDs pass through unchanged here, whereas side 1
                ' always supplies a plain Integer.
                .LocalAgencyID = Me.LocalAgencyID2
                .LocalAgencyName = Me.LocalAgencyName2
                .ClinicID = Me.ClinicID2
                .ClinicName = Me.ClinicName2
                .ParticipantID = Me.ParticipantID2
                .ParticipantName = Me.ParticipantName2
                .FamilyWicID = Me.FamilyWicID2
                .ParentGuardianName = Me.ParentGuardianName2
                .WICCategory = Me.WICCategory2
                .CertificationStartDate = Me.CertificationStartDate2
                .CertificationEffectiveDate = Me.CertificationEffectiveDate2
                .CertificationEndDate = Me.CertificationEndDate2
                .Gender = Me.Gender2
                .DateofBirth = Me.DateofBirth2
                .BirthWeight = Me.BirthWeight2
                .AuthorizedRepresentativeName = Me.AuthorizedRepresentativeName2
                .AuthorizedRepresentativeStreetAddress = Me.AuthorizedRepresentativeStreetAddress2
                .AuthorizedRepresentativeCityStateZip = Me.AuthorizedRepresentativeCityStateZip2
                .FoodInstrumentSerialNumber = Me.FoodInstrumentSerialNumber2
                .FoodInstrumentIssuedDate = Me.FoodInstrumentIssuedDate2
                .FoodInstrumentPaidDate = Me.FoodInstrumentPaidDate2
                .ParticipationMonth = Me.ParticipationMonth2
                .Source = Me.Source2
                .IsOtherState = Me.IsOtherState2
                .ClinicAlternateID = Me.ClinicAlternateID2
            End With
        End If
        Return m_DualParticipationDetail2
    End Function

    ''' <summary>
    ''' Delegates the query to the family data service and converts the rows into tuples; callers
    ''' must test for Nothing, because a null or empty result yields Nothing rather than an empty
    ''' list.
    ''' </summary>
    Public Shared Function SearchDualEnrollments(SearchFilter As DualParticipationSearchFilter) As List(Of System.Tuple(Of DualParticipationDetail, DualParticipationDetail))
        Dim LocalAgencyMemberList As List(Of DualParticipationSearchResult) = DataServicesFactory.GetFamilyDataservice.SearchDualEnrollments(SearchFilter)
        If LocalAgencyMemberList IsNot Nothing AndAlso LocalAgencyMemberList.Any Then
            Return ConstructDualParticipationDetails(LocalAgencyMemberList)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Same flow as SearchDualEnrollments, but the rows come from the data service's
    ''' individual-based query.
    ''' </summary>
    Public Shared Function SearchDualIndividuals(SearchFilter As DualParticipationSearchFilter) As List(Of System.Tuple(Of DualParticipationDetail, DualParticipationDetail))
        Dim LocalAgencyMemberList As List(Of DualParticipationSearchResult) = DataServicesFactory.GetFamilyDataservice.SearchDualIndividuals(SearchFilter)
        If LocalAgencyMemberList IsNot Nothing AndAlso LocalAgencyMemberList.Any Then
            Return ConstructDualParticipationDetails(LocalAgencyMemberList)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Same flow, using the data service's participation query; Nothing again stands for no
    ''' matches.
    ''' </summary>
    Public Shared Function SearchDualParticipations(SearchFilter As DualParticipationSearchFilter) As List(Of System.Tuple(Of DualParticipationDetail, DualParticipationDetail))
        Dim LocalAgencyMemberList As List(Of DualParticipationSearchResult) = DataServicesFactory.GetFamilyDataservice.SearchDualParticipations(SearchFilter)
        If LocalAgencyMemberList IsNot Nothing AndAlso LocalAgencyMemberList.Any Then
            Return ConstructDualParticipationDetails(LocalAgencyMemberList)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Same flow, using the data service's redemption query.
    ''' </summary>
    Public Shared Function SearchDualRedemptions(SearchFilter As DualParticipationSearchFilter) As List(Of System.Tuple(Of DualParticipationDetail, DualParticipationDetail))
        Dim LocalAgencyMemberList As List(Of DualParticipationSearchResult) = DataServicesFactory.GetFamilyDataservice.SearchDualRedemptions(SearchFilter)
        If LocalAgencyMemberList IsNot Nothing AndAlso LocalAgencyMemberList.Any Then
            Return ConstructDualParticipationDetails(LocalAgencyMemberList)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Takes the separate ArbitraryParticipationSearchFilter type, but its rows feed the same tuple
    ''' conversion, so the result shape matches the dual searches.
    ''' </summary>
    Public Shared Function SearchArbitraryParticipants(SearchFilter As ArbitraryParticipationSearchFilter) As List(Of System.Tuple(Of DualParticipationDetail, DualParticipationDetail))
        Dim LocalAgencyMemberList As List(Of DualParticipationSearchResult) = DataServicesFactory.GetFamilyDataservice.SearchArbitraryParticipations(SearchFilter)
        If LocalAgencyMemberList IsNot Nothing AndAlso LocalAgencyMemberList.Any Then
            Return ConstructDualParticipationDetails(LocalAgencyMemberList)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Produces one tuple per row, in input order, with Item1 holding the first record and Item2
    ''' the second; for example, three rows give three tuples. Calling the two getters also fills
    ''' each row's detail caches as a side effect.
    ''' </summary>
    Private Shared Function ConstructDualParticipationDetails(SearchResults As List(Of DualParticipationSearchResult)) As List(Of System.Tuple(Of DualParticipationDetail, DualParticipationDetail))
        Dim ListOfParticipationDetails As New List(Of System.Tuple(Of DualParticipationDetail, DualParticipationDetail))
        For Each SearchResult As DualParticipationSearchResult In SearchResults
            ListOfParticipationDetails.Add(New System.Tuple(Of DualParticipationDetail, DualParticipationDetail)(SearchResult.GetDualParticipation1Details, SearchResult.GetDualParticipation2Details))
        Next
        Return ListOfParticipationDetails
    End Function

    ''' <summary>
    ''' Returns only the rows whose pair has no matching disassociation record, using a single batch
    ''' lookup instead of one query per row.
    ''' </summary>
    Private Shared Function ExcludeDisassociateParticipants(SearchResults As List(Of DualParticipationSearchResult)) As List(Of DualParticipationSearchResult)
        Dim individualIds As New List(Of Integer)
        ' Only rows whose first record is not from another state contribute IDs. For example, row
        ' A (IsOtherState1 False, IDs 10 and 20) and row B (IsOtherState1 True, IDs 30 and 40)
        ' give the list 10, 20.
        individualIds.AddRange(SearchResults.Where(Function(_Item) Not _Item.IsOtherState1).[Select](Function(_Item) _Item.[IndividualID1]))
        ' Adds the second ID of those same rows, still selected by IsOtherState1. No
        ' de-duplication is done, so an individual appearing in several rows is listed more than
        ' once.
        individualIds.AddRange(SearchResults.Where(Function(_Item) Not _Item.IsOtherState1).[Select](Function(_Item) _Item.[IndividualID2]))
        ' All disassociation records for the collected IDs are fetched once here and then matched
        ' in memory for each row below.
        Dim disassociateParticipantsDetails As IList(Of DisassociateParticipant) = DisassociateParticipant.GetAllDisassociateParticipantsByIndividualIDs(individualIds)
        Dim ListAfterExcludingDisassociateParticipants As New List(Of DualParticipationSearchResult)
        For Each resultItem As DualParticipationSearchResult In SearchResults
            Dim participantDetails As DisassociateParticipant = Nothing
            ' The kind of link searched depends on whether the second record belongs to another
            ' state: that case matches the other-state participant field, and otherwise the code
            ' matches the in-state disassociated individual field.
            If resultItem.IsOtherState2 Then
                'State 2 - Only one record needs to be retrieved. IndividualID1 will be the home state row.
                participantDetails = disassociateParticipantsDetails.Where(Function(_Item) _Item.IndividualID = resultItem.IndividualID1 AndAlso _Item.DisassociateOtherStateParticipantID = resultItem.IndividualID2).FirstOrDefault
            Else
                'State 1/home state
                '    Case 1: Will be the first in the sort order. 
                '    Case 2: Will be the second in the order, if the first is DISASSOCIATED. So will check for second record
                participantDetails = disassociateParticipantsDetails.Where(Function(_Item) (_Item.IndividualID = resultItem.IndividualID1 AndAlso _Item.DisassociateIndividualID = resultItem.IndividualID2) OrElse (_Item.IndividualID = resultItem.IndividualID2 AndAlso _Item.DisassociateIndividualID = resultItem.IndividualID1)).FirstOrDefault
            End If
            ' A row is kept only when no matching record exists. For example, a home-state row
            ' with IDs 10 and 20 is dropped if any record links 10 to 20 or 20 to 10.
            If participantDetails Is Nothing Then
                ListAfterExcludingDisassociateParticipants.Add(resultItem)
            End If
        Next
        ' Returns a new list in the original row order and leaves the input list unchanged.
        Return ListAfterExcludingDisassociateParticipants
    End Function

End Class
