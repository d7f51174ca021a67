' A flat vendor record filled by a search, carrying store, mailing, parent, contact, contract and
' banking fields alongside display strings built from them. Each state name or abbreviation is
' looked up by ID in Configuration.Current.AddressStates on first read and kept in a backing
' field. Sorting goes through CompareTo, which reads the Shared SortOrder, so callers set
' SortOrder before sorting and the choice applies to all instances at once.
Imports Tormevo.Model.Lookup
Imports Tormevo.Framework.Security
Imports Tormevo.Framework.Model.Caching

Public Class VendorSearchResult
    Inherits ModelBase
    Implements IComparable

    Public Property Name As String
    Public Property StoreType As String
    Public Property GeographicAreaName As String
    Public Property Address1 As String
    Public Property Address2 As String
    Public Property City As String
    ''' <summary>
    ''' Unlike the nullable mailing and parent state IDs, this is a plain Integer, so zero stands
    ''' for no state and stops the StateName and StateAbbreviation lookups.
    ''' </summary>
    Public Property StateID As Integer
    Public Property ZipCode As String
    Public Property MailingAddress1 As String
    Public Property MailingAddress2 As String
    Public Property MailingCity As String
    Public Property MailingStateID As Nullable(Of Integer)
    Public Property MailingZipCode As String
    Public Property SNAPID As String
    Public Property LocalAgencyName As String
    Public Property AlternateId As String
    Public Property PeerGroup As String
    Public Property WicID As String
    Public Property Parent As String
    Public Property ParentAddress1 As String
    Public Property ParentAddress2 As String
    Public Property ParentCity As String
    Public Property ParentStateID As Nullable(Of Integer)
    Public Property ParentZipCode As String
    Public Property Status As Integer
    Public Property ctCommunicationPreferenceID As Nullable(Of Integer)
    Public Property GeographicAreaID As Integer
    Public Property IsEligibleForPriceSurveyCascade As Boolean
    Public Property ParentEmailAddress As String

    Public Property ContactTitle As String
    Public Property ContactFirstName As String
    Public Property ContactMiddleName As String
    Public Property ContactLastName As String
    Public Property ContactName As String
    Public Property ContactDateOfBirth As Nullable(Of Date)
    Public Property ContactEmailAddress As String
    Public Property ContactPhone As String
    Public Property DoNotContact As Nullable(Of Boolean)
    Public Property Probationable As Nullable(Of Boolean)
    Public Property StateAgencyID As Nullable(Of Integer)
    Public Property ContractStartDate As Nullable(Of Date)
    Public Property ContractEndDate As Nullable(Of Date)
    Public Property PriceSurveyID As Nullable(Of Integer)
    Public Property ParentID As Nullable(Of Integer)
    Public Property VendorAuthorizationID As Nullable(Of Integer)
    Public Property VendorOperationID As Nullable(Of Integer)
    Public Property PeerGroupAssignmentID As Nullable(Of Integer)
    Public Property PeerGroupID As Nullable(Of Integer)
    Public Property PeerGroupEffectiveDate As Nullable(Of Date)
    Public Property StoreTypeID As Nullable(Of Integer)
    Public Property VendorOwnershipTypeID As Nullable(Of Integer)
    Public Property FirstContractEffectiveDate As Nullable(Of Date)
    Public Property WICSalesMoreThan50Percent As Nullable(Of Boolean)

    Public Property PhoneNumber As String
    Public Property FaxNumber As String
    Public Property FederalTaxID As String
    Public Property BankName As String
    Public Property BankRoutingNumber As String
    Public Property BankAccountNumber As String
    Public Property PastVendorAuthorizationID As Nullable(Of Integer)
    Public Property PastContractStartDate As Nullable(Of Date)
    Public Property PastContractEndDate As Nullable(Of Date)
    Public Property PastVendorAuthorizationStatusID As Nullable(Of Integer)
    Public Property FutureVendorAuthorizationID As Nullable(Of Integer)
    Public Property FutureContractStartDate As Nullable(Of Date)
    Public Property FutureContractEndDate As Nullable(Of Date)
    Public Property FutureVendorAuthorizationStatusID As Nullable(Of Integer)
    Public Property EBTContractEndDate As Nullable(Of Date)
    Public Property ParentFederalTaxID As String
    ''' <summary>
    ''' Both parts must be present: ID 42 with Name "Corner Market" gives "42 - Corner Market",
    ''' while an empty Name or an ID of zero gives Nothing rather than an empty string.
    ''' </summary>
    Public ReadOnly Property IDPlusName As String
        Get
            If Not String.IsNullOrEmpty(Name) AndAlso ID <> 0 Then
                Return String.Concat(ID.ToString(), " - ", Name)
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Blank or whitespace WicID falls back to Name alone; otherwise WicID "A12" yields "Corner
    ''' Market (A12)", and a Nothing Name becomes an empty string inside String.Concat, leaving "
    ''' (A12)".
    ''' </summary>
    Public ReadOnly Property NamePlusWicID As String
        Get
            If String.IsNullOrWhiteSpace(WicID) Then
                Return Name
            Else
                Return String.Concat(Name, " (", WicID, ")")
            End If
        End Get
    End Property

    Public ReadOnly Property LocalAgency As String
        Get
            ' Returns empty only when both parts are empty; if just one is present the separator
            ' still appears, so AlternateId "07" with no name gives "07 - ".
            If String.IsNullOrEmpty(LocalAgencyName) AndAlso String.IsNullOrEmpty(AlternateId) Then
                Return String.Empty
            Else
                Return String.Concat(AlternateId, " - ", LocalAgencyName)
            End If
        End Get
    End Property

    Public ReadOnly Property FullAddress As String
        Get
            ' Reads StateName rather than the field, so building the address can trigger and cache
            ' the state lookup.
            Return New Framework.Formatting.AddressFormat(Address1, City, StateName, ZipCode).FormatSingleLineForText
        End Get
    End Property

    Private m_StateName As String
    Public Property StateName As String
        Get
            ' The lookup runs only while the cached name is empty and StateID is positive. When no
            ' state matches, FirstOrDefault leaves Nothing, so the search repeats on every read. A
            ' name cached earlier stays in place after StateID changes unless the setter
            ' overwrites it.
            If String.IsNullOrEmpty(m_StateName) And StateID > 0 Then m_StateName = (From _Item In Configuration.Current.AddressStates Where _Item.ID = StateID Select _Item.Name).FirstOrDefault()
            Return m_StateName
        End Get
        Set(ByVal value As String)
            m_StateName = value
        End Set
    End Property

    Private m_StateAbbreviation As String
    Public Property StateAbbreviation As String
        Get
            If String.IsNullOrEmpty(m_StateAbbreviation) And StateID > 0 Then m_StateAbbreviation = (From _Item In Configuration.Current.AddressStates Where _Item.ID = StateID Select _Item.Abbreviation).FirstOrDefault()
            Return m_StateAbbreviation
        End Get
        Set(ByVal value As String)
            m_StateAbbreviation = value
        End Set
    End Property

    Private m_MailingStateName As String
    Public Property MailingStateName As String
        Get
            ' A Nothing MailingStateID makes the lifted comparison Nothing, which the If treats as
            ' False, so no lookup happens; the GetValueOrDefault(0) form in the abbreviation
            ' getter reaches the same result.
            If String.IsNullOrEmpty(m_MailingStateName) And (MailingStateID > 0) Then m_MailingStateName = (From _Item In Configuration.Current.AddressStates Where _Item.ID = MailingStateID Select _Item.Name).FirstOrDefault()
            Return m_MailingStateName
        End Get
        Set(ByVal value As String)
            m_MailingStateName = value
        End Set
    End Property

    Private m_MailingStateAbbreviation As String
    Public Property MailingStateAbbreviation As String
        Get
            If String.IsNullOrEmpty(m_MailingStateAbbreviation) And MailingStateID.GetValueOrDefault(0) > 0 Then m_MailingStateAbbreviation = (From _Item In Configuration.Current.AddressStates Where _Item.ID = MailingStateID Select _Item.Abbreviation).FirstOrDefault()
            Return m_MailingStateAbbreviation
        End Get
        Set(ByVal value As String)
            m_MailingStateAbbreviation = value
        End Set
    End Property

    Private m_ParentStateName As String
    Public Property ParentStateName As String
        Get
            If String.IsNullOrEmpty(m_ParentStateName) And (ParentStateID > 0) Then m_ParentStateName = (From _Item In Configuration.Current.AddressStates Where _Item.ID = ParentStateID Select _Item.Name).FirstOrDefault()
            Return m_ParentStateName
        End Get
        Set(ByVal value As String)
            m_ParentStateName = value
        End Set
    End Property

    Private m_ParentMailingStateAbbreviation As String
    Public Property ParentMailingStateAbbreviation As String
        Get
            ' The abbreviation is taken from ParentStateID, the same ID that ParentStateName uses.
            If String.IsNullOrEmpty(m_ParentMailingStateAbbreviation) And ParentStateID.GetValueOrDefault(0) > 0 Then m_ParentMailingStateAbbreviation = (From _Item In Configuration.Current.AddressStates Where _Item.ID = ParentStateID Select _Item.Abbreviation).FirstOrDefault()
            Return m_ParentMailingStateAbbreviation
        End Get
        Set(ByVal value As String)
            m_ParentMailingStateAbbreviation = value
        End Set
    End Property

    Public ReadOnly Property StatusDisplay() As String
        Get
            ' The integer Status is cast straight to the enum, and such a cast does not check the
            ' range, so a value with no matching member still reaches StringValue.
            Dim l_Status = CType(Me.Status, Vendor.VendorAuthorizationStatuses)
            Return l_Status.StringValue
        End Get
    End Property
    ''' <summary>
    ''' A single value serves every instance. Changing it while another caller is sorting changes
    ''' the key that sort compares on. Until it is set, it holds the enum's zero value.
    ''' </summary>
    Private Shared m_SortOrder As VendorSortMethod
    Public Shared Property SortOrder As VendorSortMethod
        Get
            Return m_SortOrder
        End Get
        Set(value As VendorSortMethod)
            m_SortOrder = value
        End Set
    End Property
    Public Property IsReadOnly() As Boolean

    Public Property LocalAgencyID As Integer?

    ''' <summary>
    ''' obj is converted implicitly to VendorSearchResult. An object of another type raises
    ''' InvalidCastException, and Nothing fails when a member is read. If SortOrder matches none of
    ''' the cases, i stays 0 and every pair compares equal, leaving the order unchanged.
    ''' </summary>
    Public Function CompareTo(obj As Object) As Integer Implements System.IComparable.CompareTo
        Dim i As Integer
        Dim OtherVendor As VendorSearchResult = obj

        Select Case SortOrder
            Case VendorSortMethod.WicID
                ' String.CompareTo is culture-sensitive. A Nothing WicID on this instance throws,
                ' while a Nothing on the other side sorts this one after it.
                i = WicID.CompareTo(OtherVendor.WicID)
            Case VendorSortMethod.VendorID
                ' Plain integer comparison: ID 5 against ID 12 gives a negative result, so 5 sorts
                ' first.
                i = ID.CompareTo(OtherVendor.ID)
            Case VendorSortMethod.Name
                ' Culture-sensitive string comparison: "Apple" against "Bakery" is negative, so
                ' Apple comes first. A Nothing Name on this instance throws, as with WicID.
                i = Name.CompareTo(OtherVendor.Name)
        End Select

        Return i
    End Function
End Class
