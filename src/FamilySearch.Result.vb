' Holds one row of a family or participant search result, with data-contract members for transport
' and a few derived read-only members for display and sorting. The shared GetSearchResults hands
' every search criterion to the family data service from DataServicesFactory and returns that
' service's list unchanged. Sorting goes through IComparable.CompareTo, which picks its key from
' the shared SortOrder, so that property must be set before a list of results is sorted, and it
' applies to every instance at once. SortParticipantID and SortWicID are computed on first read
' and then cached, so ParticipantID and WicID should be set before either is read.
Imports System.Runtime.Serialization
Imports System.Collections.Generic

<DataContract()> _
Public Class FamilySearch_Result
    Inherits ModelBase
    Implements IComparable

    Public Sub New()
        MyBase.New()
    End Sub

    <DataMember()> _
    Public Property ParticipantID() As String
        Get
            Return m_ParticipantID
        End Get
        Set(ByVal value As String)
            m_ParticipantID = Value

        End Set
    End Property
    ''' <summary>
    ''' Zero-padded copy of ParticipantID used as a string sort key, so that text order matches
    ''' numeric order for IDs of up to ten characters: "1234" becomes "0000001234" and sorts before
    ''' "0000012345". Longer IDs are returned unpadded. Once a nonempty key is stored it is kept, so
    ''' later changes to ParticipantID do not change it. While ParticipantID is empty the key stays
    ''' empty and is rebuilt on a later read.
    ''' </summary>
    Public ReadOnly Property SortParticipantID() As String
        Get
            ' The backing field starts as Nothing, so it is replaced with an empty string here;
            ' the property then never returns Nothing.
            If m_SortParticipantID Is Nothing Then m_SortParticipantID = String.Empty
            If (Not String.IsNullOrEmpty(m_ParticipantID)) AndAlso (String.IsNullOrEmpty(m_SortParticipantID)) Then
                m_SortParticipantID = m_ParticipantID.PadLeft(10, "0"c)
            End If
            Return m_SortParticipantID
        End Get
    End Property
    ''' <summary>
    ''' Built once from the raw WicID and the padded participant key, then reused for every later
    ''' comparison. If WicID or ParticipantID changes afterwards, this key does not follow.
    ''' </summary>
    Public ReadOnly Property SortWicID() As SortableWicID
        Get
            If m_SortWicID Is Nothing Then
                m_SortWicID = New SortableWicID(m_WicId, SortParticipantID)
            End If
            Return m_SortWicID
        End Get
    End Property
    <DataMember()> _
    Public Property Role() As String
        Get
            Return m_Role
        End Get
        Set(ByVal value As String)
            m_Role = Value

        End Set
    End Property

    <DataMember()> _
    Public Property FirstName() As String
        Get
            Return m_FirstName
        End Get
        Set(ByVal value As String)
            m_FirstName = Value
        End Set
    End Property

    <DataMember()> _
    Public Property LastName() As String
        Get
            Return m_LastName
        End Get
        Set(ByVal value As String)
            m_LastName = Value

        End Set
    End Property


    <DataMember()> _
     Public Property MiddleName() As String
        Get
            Return m_MiddleName
        End Get
        Set(ByVal value As String)
            m_MiddleName = Value
        End Set
    End Property

    <DataMember()> _
    Public Property DateOfBirth() As Nullable(Of Date)
        Get
            Return m_DateofBirth
        End Get
        Set(ByVal value As Nullable(Of Date))
            m_DateOfBirth = Value
        End Set
    End Property

    <DataMember()> _
    Public Property FamilyID() As Integer
        Get
            Return m_FamilyID
        End Get
        Set(ByVal value As Integer)
            m_FamilyID = Value

        End Set
    End Property


    <DataMember()>
    Public Property WicID() As String
        Get
            Return m_WicId
        End Get
        Set(ByVal value As String)
            m_WicId = value

        End Set
    End Property

    <DataMember()> _
     Public Property WicCategory() As String
        Get
            Return m_WicCategory
        End Get
        Set(ByVal value As String)
            m_WicCategory = Value

        End Set
    End Property

    <DataMember()> _
    Public Property Status() As String
        Get
            Return m_Status
        End Get
        Set(ByVal value As String)
            m_Status = Value

        End Set
    End Property

    <DataMember()>
    Public Property Agency() As String
        Get
            Return m_LocalAgency
        End Get
        Set(ByVal value As String)
            m_LocalAgency = Value

        End Set
    End Property
    <DataMember()>
    Public Property AgencyAlternateId() As String
        Get
            Return m_AgencyAlternateId
        End Get
        Set(ByVal value As String)
            m_AgencyAlternateId = Value
        End Set
    End Property

    <DataMember()> _
    Public Property Clinic() As String
        Get
            Return m_Clinic
        End Get
        Set(ByVal value As String)
            m_Clinic = value

        End Set
    End Property
    <DataMember()>
    Public Property ClinicAlternateId() As String
        Get
            Return m_ClinicAlternateId
        End Get
        Set(ByVal value As String)
            m_ClinicAlternateId = value
        End Set
    End Property
    <DataMember()>
    Public Property MatchWeight() As Integer
        Get
            Return m_MatchWeight
        End Get
        Set(ByVal value As Integer)
            m_MatchWeight = value
        End Set
    End Property
    ''' <summary>
    ''' Not a data member, so data-contract serialization does not carry the linked Family.
    ''' </summary>
    Public Property Family() As Family
        Get
            Return m_Family
        End Get
        Set(ByVal value As Family)
            m_Family = Value

        End Set
    End Property
    <DataMember()>
    Public Property MedicaidNumber() As String
        Get
            Return m_MedicaidNumber
        End Get
        Set(ByVal value As String)
            m_MedicaidNumber = value
        End Set
    End Property

    <DataMember()>
    Public Property ParentGuardian1Name() As String
        Get
            Return m_ParentGuardian1Name
        End Get
        Set(ByVal value As String)
            m_ParentGuardian1Name = value
        End Set
    End Property


    <DataMember()>
    Public Property CertificationEndDate() As Nullable(Of Date)
        Get
            Return m_CertificationEndDate
        End Get
        Set(ByVal value As Nullable(Of Date))
            m_CertificationEndDate = value
        End Set
    End Property

    ''' <summary>
    ''' Setting this also sets the flag read by IsOnlineApplicant: any nonempty string makes it
    ''' True, and Nothing or an empty string makes it False.
    ''' </summary>
    <DataMember()>
    Public Property OnlineApplicant As String
        Set(value As String)
            m_OnlineApplicant = value
            If String.IsNullOrEmpty(m_OnlineApplicant) Then
                m_IsOnlineApplicant = False
            Else
                m_IsOnlineApplicant = True
            End If
        End Set
        Get
            Return Me.m_OnlineApplicant
        End Get
    End Property

    ''' <summary>
    ''' Changes only through the OnlineApplicant setter and is not serialized itself. After
    ''' deserialization it is correct only because OnlineApplicant is assigned through that setter.
    ''' </summary>
    Public ReadOnly Property IsOnlineApplicant As Boolean
        Get
            Return Me.m_IsOnlineApplicant
        End Get
    End Property

    ''' <summary>
    ''' Joins the alternate ID and the clinic name, so "12" and "North" give "12 - North". A missing
    ''' part is formatted as empty text, leaving the " - " separator in place.
    ''' </summary>
    Public ReadOnly Property ClinicDisplayName As String
        Get
            Return String.Format("{0} - {1}", Me.m_ClinicAlternateId, Me.m_Clinic)
        End Get
    End Property

    ''' <summary>
    ''' Same format as ClinicDisplayName, built from the agency alternate ID and the agency name.
    ''' </summary>
    Public ReadOnly Property AgencyDisplayName As String
        Get
            Return String.Format("{0} - {1}", Me.m_AgencyAlternateId, Me.m_LocalAgency)
        End Get
    End Property

    ''' <summary>
    ''' This and the next two navigation flags are plain settable values and not data members, so
    ''' data-contract serialization does not carry them.
    ''' </summary>
    Public Property CanNavigateToFamilyFolder As Boolean
        Get
            Return m_CanNavigateToFamilyFolder
        End Get
        Set(value As Boolean)
            m_CanNavigateToFamilyFolder = value
        End Set
    End Property

    Public Property CanNavigateToWoman As Boolean
        Get
            Return m_CanNavigateToWoman
        End Get
        Set(value As Boolean)
            m_CanNavigateToWoman = value
        End Set
    End Property

    Public Property CanNavigateToChildOrInfant As Boolean
        Get
            Return m_CanNavigateToChildOrInfant
        End Get
        Set(value As Boolean)
            m_CanNavigateToChildOrInfant = value
        End Set
    End Property

    ''' <summary>
    ''' Passes every criterion unchanged and in the same order to the family data service's
    ''' GetSearchResults. No validation or filtering happens here, so the meaning of the search-type
    ''' flags, the exact-match switches and the location option is decided by that service.
    ''' </summary>
    Public Shared Function GetSearchResults(ByVal IsParentGuardianSearch As Boolean, ByVal IsIndividualSearch As Boolean, ByVal IsCaretakerSearch As Boolean, ByVal IsProxySearch As Boolean,
                                       ByVal FirstName As String, ByVal IsFirstNameExact As Boolean, ByVal LastName As String, ByVal IsLastNameExact As Boolean, ByVal MiddleName As String, ByVal DateOfBirth As Nullable(Of Date), ByVal IsDateOfBirthExact As Boolean,
                                       ByVal ParticipantID As String, ByVal WicCategory As String, ByVal TelephoneNumber As String, ByVal AliasName As String, ByVal FamilyWicID As String, ByVal SSN As String, ByVal MedicaidNumber As String, ByVal SearchLocationOption As Short, ByVal SearchLocationID As Integer, ByVal IsOnlineSearch As Boolean, ByVal EBTCardNumber As String, ByVal ShowActive As Boolean) As IList(Of FamilySearch_Result)
        Dim objFamilyService As IFamilyDataService

        objFamilyService = DataServicesFactory.GetFamilyDataservice()

        Return objFamilyService.GetSearchResults(IsParentGuardianSearch, IsIndividualSearch, IsCaretakerSearch, IsProxySearch, FirstName, IsFirstNameExact, LastName, IsLastNameExact, MiddleName, DateOfBirth, IsDateOfBirthExact,
                                          ParticipantID, WicCategory, TelephoneNumber, AliasName, FamilyWicID, SSN, MedicaidNumber, SearchLocationOption, SearchLocationID, IsOnlineSearch, EBTCardNumber, ShowActive)
    End Function

    ''' <summary>
    ''' The participant ID and name fields start as String.Empty; the other string fields start as
    ''' Nothing until they are set.
    ''' </summary>
    Private m_ParticipantID As String = String.Empty
    ''' <summary>
    ''' Cache behind SortParticipantID; Nothing until that property is first read.
    ''' </summary>
    Private m_SortParticipantID As String
    ''' <summary>
    ''' Cache behind SortWicID; stays Nothing until the first read of SortWicID creates it.
    ''' </summary>
    Private m_SortWicID As SortableWicID = Nothing
    Private m_Role As String
    Private m_FirstName As String = String.Empty
    Private m_LastName As String = String.Empty
    Private m_MiddleName As String = String.Empty
    Private m_DateofBirth As Nullable(Of Date)
    Private m_Clinic As String
    Private m_ClinicAlternateId As String
    Private m_FamilyID As Integer
    Private m_WicCategory As String
    Private m_Status As String
    Private m_LocalAgency As String
    Private m_AgencyAlternateId As String
    Private m_MatchWeight As Integer
    Private m_Family As Family
    Private m_MedicaidNumber As String
    Private m_ParentGuardian1Name As String
    Private m_CertificationEndDate As Nullable(Of Date)
    Private m_OnlineApplicant As String
    Private m_IsOnlineApplicant As Boolean
    Private m_WicId As String
    Private m_CanNavigateToFamilyFolder As Boolean
    Private m_CanNavigateToWoman As Boolean
    Private m_CanNavigateToChildOrInfant As Boolean
    ''' <summary>
    ''' Shared across all instances, so one SortOrder setting governs every comparison of these
    ''' results in the application domain until it is changed again.
    ''' </summary>
    Private Shared m_SortOrder As SortMethod

    Public Shared Property SortOrder As SortMethod
        Get
            Return m_SortOrder
        End Get
        Set(value As SortMethod)
            m_SortOrder = value
        End Set
    End Property

    ''' <summary>
    ''' Reads the shared SortOrder on every call to choose the key. The argument is converted to
    ''' FamilySearch_Result, so anything else fails the conversion. The three name cases use
    ''' String.CompareTo. The participant case uses the zero-padded key, so "99" sorts before "100".
    ''' </summary>
    Public Function CompareTo(obj As Object) As Integer Implements IComparable.CompareTo
        Dim otherSearchResult As FamilySearch_Result = obj
        Select Case SortOrder
            Case SortMethod.FirstName
                Return Me.FirstName.CompareTo(otherSearchResult.FirstName)
            Case SortMethod.LastName
                Return Me.LastName.CompareTo(otherSearchResult.LastName)
            Case SortMethod.MiddleName
                Return Me.MiddleName.CompareTo(otherSearchResult.MiddleName)
            Case SortMethod.ParticipantID
                Return Me.SortParticipantID.CompareTo(otherSearchResult.SortParticipantID)
            Case Else
                ' Any SortOrder value other than the four named cases compares by the cached
                ' SortableWicID.
                Return Me.SortWicID.CompareTo(otherSearchResult.SortWicID)
        End Select
    End Function
End Class
