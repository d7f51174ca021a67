Imports System.Runtime.Serialization
Imports Tormevo.Model.Lookup


''' <summary>
''' The data-contract serializer uses only the DataMember properties; State, LocalAgencies and
''' DisplayName are not sent.
''' </summary>
<Serializable(), DataContract()> Public Class StateAgency
    Inherits ModelBase

#Region " Private Members "


    Private m_StateAgencyName As String
    Private m_SystemTitle As String
    Private m_Logo() As Byte
    Private m_LogoPath As String
    Private m_EmailAddress As String
    Private m_StateID As Integer
    Private m_State As State
    ''' <summary>
    ''' Cache behind the private AgenciesForState, separate from the LocalAgencies collection
    ''' below; the two are not kept in step.
    ''' </summary>
    Private m_LocalAgenciesXXX As List(Of LocalAgency)
    <NonSerialized()> Private m_LocalAgenciesLoaded As Boolean
#End Region


#Region " Constructors "
    ''' <summary>
    ''' Creates a new instance.
    ''' </summary>
    Public Sub New()
        'Do not remove this - left blank intentionally
    End Sub
#End Region

#Region " Public Properties "

    ''' <summary>
    ''' Gets / Sets the State Agency
    ''' </summary>
    <DataMember()> Public Property StateAgencyName As String
        Get
            Return m_StateAgencyName
        End Get
        Set(value As String)
            m_StateAgencyName = value
        End Set
    End Property


    ''' <summary>
    ''' Gets / Sets the System Title
    ''' </summary>
    <DataMember()> Public Property SystemTitle As String
        Get
            Return m_SystemTitle
        End Get
        Set(value As String)
            m_SystemTitle = value
        End Set
    End Property

    ''' <summary>
    ''' Gets / Sets the Logo
    ''' </summary>
    <DataMember()> Public Property Logo As Byte()
        Get
            Return m_Logo
        End Get
        Set(value As Byte())
            m_Logo = value
        End Set
    End Property

    ''' <summary>
    ''' Gets / Sets the Logo Path
    ''' </summary>
    <DataMember()> Public Property LogoPath As String
        Get
            Return m_LogoPath
        End Get
        Set(value As String)
            m_LogoPath = value
        End Set
    End Property

    ''' <summary>
    ''' Gets / Sets the Email Address
    ''' </summary>
    <DataMember()> Public Property EmailAddress As String
        Get
            Return m_EmailAddress
        End Get
        Set(value As String)
            m_EmailAddress = value
        End Set
    End Property


    ''' <summary>
    ''' Gets / Sets the StateID.
    ''' </summary>
    <DataMember()> Public Property StateID As Integer
        Get
            Return m_StateID
        End Get
        Set(value As Integer)
            m_StateID = value
        End Set
    End Property


    Public Property State As State
        Get
            ' Looked up only for a StateID above 0. FirstOrDefault gives Nothing for an
            ' unknown ID, and since Nothing is not cached, the lookup runs again on every
            ' read.
            If m_State Is Nothing AndAlso m_StateID > 0 Then
                m_State = (From _Item In Configuration.Current.AddressStates Where _Item.ID = m_StateID).
                            Select(Function(_Item) _Item).FirstOrDefault()
            End If
            Return m_State
        End Get
        Set(value As State)
            ' Setting Nothing clears the object but keeps m_StateID, so the next read looks
            ' the state up again from the old ID.
            m_State = value
            If Not value Is Nothing Then
                m_StateID = value.ID
            End If
        End Set

    End Property

    Private Property AgenciesForState() As List(Of LocalAgency)
        Get
            If m_LocalAgenciesXXX Is Nothing Then
                ' An unsaved agency (ID 0) gets an empty list without a service call.
                ' Otherwise the list is loaded once and cached.
                If Me.ID = 0 Then
                    m_LocalAgenciesXXX = New List(Of LocalAgency)
                Else
                    m_LocalAgenciesXXX = (Clinic.GetAgenciesForState(Me.ID)).ToList()
                End If
            End If
            Return m_LocalAgenciesXXX
        End Get
        Set(value As List(Of LocalAgency))
            m_LocalAgenciesXXX = value
        End Set
    End Property


#End Region


#Region "Computed Properties "
    ''' <summary>
    ''' Gets concatenated State Agency ID and Agency name.
    ''' </summary>
    ''' <remarks>This is the getter for DisplayName.</remarks>
    Public ReadOnly Property DisplayName() As String
        Get
            ' For ID 12 and name "North" this gives "12 - North". A missing name gives "12 -
            ' ", because & treats Nothing as an empty string.
            Return ID.ToString() & " - " & StateAgencyName
        End Get
    End Property
#End Region

#Region "EF related methods and relationships"

    Private _WICTasks As WICTask
    ''' <summary>
    ''' Indicates a one-to-one reciprocal association between WICTask and StateAgency. 
    ''' </summary>

    <DataMember()> Public Overridable Property WICTasks() As WICTask
        Get
            Return _WICTasks
        End Get
        Set(ByVal value As WICTask)
            _WICTasks = value
        End Set
    End Property

    ''' <summary>
    ''' The collection of Local Agencies associated with the State Agency.
    ''' </summary>
    ''' <remarks>Part of EF.</remarks>
    Private _localAgencies As ICollection(Of LocalAgency)
    ''' <summary>
    ''' Overridable so Entity Framework can override it in its proxies. On first read it creates
    ''' a FixupCollection whose handler sets each added agency's StateAgency to this instance.
    ''' </summary>
    Public Overridable ReadOnly Property LocalAgencies As ICollection(Of LocalAgency)
        Get
            If _localAgencies Is Nothing Then
                Dim localAgenciesInner As New FixupCollection(Of LocalAgency)()
                AddHandler localAgenciesInner.CollectionChanged, AddressOf FixupLocalAgencies
                _localAgencies = localAgenciesInner
            End If
            Return _localAgencies
        End Get
    End Property

    ''' <summary>
    ''' Helper property to ignore the local agencies and the clinic level
    ''' </summary>
    Public ReadOnly Property EBTEnabledClinic() As Clinic
        Get
            ' Or evaluates both sides, so LocalAgencies must not be Nothing here; the getter
            ' above creates the collection when needed. An empty collection is filled once
            ' with the agencies loaded by ID, added through the collection so its fixup
            ' handler stays in place and sets StateAgency.
            If (LocalAgencies Is Nothing Or LocalAgencies.Count = 0) AndAlso Not m_LocalAgenciesLoaded Then
                m_LocalAgenciesLoaded = True
                For Each la As LocalAgency In If(GetAllLocalAgenciesbyState(ID), New List(Of LocalAgency))
                    LocalAgencies.Add(la)
                Next
            End If
            ' Returns the first non-Nothing clinic in collection order, or Nothing when no
            ' agency has one.
            For Each ea As LocalAgency In LocalAgencies
                If Not ea.EBTEnabledClinic Is Nothing Then
                    Return ea.EBTEnabledClinic
                End If
            Next
            Return Nothing
        End Get
    End Property


    ''' <summary>
    ''' Both user fixups copy the user's ID into the matching ID property only when they differ.
    ''' A Nothing user leaves the ID as it is.
    ''' </summary>
    Private Sub FixupCreatedByAppUser(previousValue As AppUser)
        If Me.CreatedByAppUser IsNot Nothing Then
            If Not Object.Equals(Me.CreatedByAppUserID, Me.CreatedByAppUser.ID) Then
                Me.CreatedByAppUserID = Me.CreatedByAppUser.ID
            End If
        End If
    End Sub
    Private Sub FixupLastModifiedByAppUser(previousValue As AppUser)
        If Me.LastModifiedByAppUser IsNot Nothing Then
            If Not Object.Equals(Me.LastModifiedByAppUserID, Me.LastModifiedByAppUser.ID) Then
                Me.LastModifiedByAppUserID = Me.LastModifiedByAppUser.ID
            End If
        End If
    End Sub

    ''' <summary>
    ''' Keeps each LocalAgency's back-reference in step. Added items point here, and removed
    ''' items are cleared only if they still point here, so an agency already moved to another
    ''' state agency is left alone.
    ''' </summary>
    Private Sub FixupLocalAgencies(sender As Object, e As System.Collections.Specialized.NotifyCollectionChangedEventArgs)
        If e.NewItems IsNot Nothing Then

            For Each item As LocalAgency In e.NewItems
                item.StateAgency = Me
            Next
        End If

        If e.OldItems IsNot Nothing Then

            For Each item As LocalAgency In e.OldItems
                If item.StateAgency Is Me Then
                    item.StateAgency = Nothing
                End If
            Next
        End If
    End Sub

#End Region

#Region " Methods "
    ''' <summary>
    ''' Retrieves all the StateAgencies, Local Agencies and Clinic along with their alternate ids
    ''' </summary>
    ''' <remarks>Regression</remarks>
    Public Shared Function GetAllStateAgencyLocalAgencyClinicNamesAndAlternateIds() As Tuple(Of List(Of StateAgency), List(Of LocalAgency), List(Of Clinic))
        Dim objDB As ICommonDataService = DataServicesFactory.GetCommonDataservice()
        Return objDB.GetAllStateAgencyLocalAgencyClinicNamesAndAlternateIds()
    End Function

    Public Shared Function GetStateAgencyByID(StateAgencyID As Integer) As StateAgency
        Dim objDB As ISecurityDataService = DataServicesFactory.GetSecurityDataservice()
        ' SingleOrDefault gives Nothing for no match and throws if the service returns more
        ' than one agency.
        Return objDB.GetStateAgencyByID(StateAgencyID).SingleOrDefault
    End Function

    Public Shared Function GetAllStateAgencies() As List(Of StateAgency)
        Dim objDB As ISecurityDataService = DataServicesFactory.GetSecurityDataservice()
        ' ID 0 is how this requests the full list from the by-ID service call.
        Return objDB.GetStateAgencyByID(0)
    End Function



    Public Shared Function IsFoodInstrument(stateAgencyID As Integer) As Boolean
        Dim objDB As ISecurityDataService = DataServicesFactory.GetSecurityDataservice()
        Return objDB.IsStateFoodInstrument(stateAgencyID)
    End Function

    Public Shared Function IsFullyRolledOutToEBT(stateAgencyID As Integer, AsOfDate As Date) As Boolean
        Dim objDB As ISecurityDataService = DataServicesFactory.GetSecurityDataservice()
        Return objDB.IsStateFullyEBT(stateAgencyID, AsOfDate)
    End Function
    ''' <summary>
    ''' Any agency that is not a food-instrument agency counts as EBT, with no date involved.
    ''' IsFullyRolledOutToEBT is the separate, date-dependent check.
    ''' </summary>
    Public Shared Function IsEbt(stateAgencyID As Integer) As Boolean
        Return Not IsFoodInstrument(stateAgencyID)
    End Function

    ''' <summary>
    ''' Get all clinics associated with a State
    ''' </summary>
    ''' <remarks>Program Summary</remarks>
    Public Shared Function GetClinicIDs(stateAgencyID As Integer) As List(Of Integer)
        Dim objDB As ISecurityDataService = DataServicesFactory.GetSecurityDataservice()
        Return objDB.GetClinicIDsByState(stateAgencyID)
    End Function

    ''' <summary>
    ''' Add Holidays to a state for a given Year.
    ''' </summary>
    Public Shared Function AddorUpdateStateHolidays(stateAgencyID As Integer, Holidays As List(Of Holiday), Year As Integer) As Boolean
        Dim objDB As ISecurityDataService = DataServicesFactory.GetSecurityDataservice()
        ' Year is passed separately from the holidays; this class does not check the holiday
        ' dates against it.
        Return objDB.AddorUpdateStateHolidays(stateAgencyID, Holidays, Year)
    End Function

    ''' <summary>
    ''' Retrieve allLocalAgenciesbyState.
    ''' </summary>
    Public Shared Function GetAllLocalAgenciesbyState(stateAgencyId As Integer) As List(Of LocalAgency)
        Dim objDB As ISecurityDataService = DataServicesFactory.GetSecurityDataservice()
        Return objDB.GetAllLocalAgenciesbyState(stateAgencyId)
    End Function

#End Region
End Class
