''' <summary>
''' Carries one vendor record for a batch file as a flat set of twenty string properties covering
''' identity, status, authorization dates, group and type codes, contact details, and physical and
''' mailing addresses. The constructor sets every property to String.Empty, so a new record holds no
''' Nothing values until a caller assigns one. Each property is a plain pass-through to its backing
''' field with no parsing, validation, trimming or formatting, so the record holds exactly what the
''' caller supplies.
''' </summary>
Public Class FMNPVendorForBatchFile
    Inherits ModelBase

#Region "Constructors"

    ''' <summary>
    ''' All twenty properties start as String.Empty, so a record with only some fields filled still
    ''' has a non-Nothing string in every other field.
    ''' </summary>
    Sub New()
        WICId = String.Empty
        VendorName = String.Empty
        ' Kept as a string, so the status is stored as given rather than checked against any
        ' lookup.
        VendorStatusID = String.Empty
        ' Both authorization dates are strings, so their format is whatever text the caller
        ' assigns, and no start-before-end check is made.
        VendorAuthorizationStartDate = String.Empty
        VendorAuthorizationEndDate = String.Empty
        ' Group, code and type values are held as text and are not converted to numbers or matched
        ' to known values.
        PeerGroupID = String.Empty
        Above50PctVendorCode = String.Empty
        VendorTypeID = String.Empty
        ' The phone number is stored as given, with no normalization of digits or separators.
        VendorPrimaryPhoneNumber = String.Empty
        VendorContactFirstName = String.Empty
        VendorContactLastName = String.Empty
        ' The email address is not checked for form.
        VendorContactEmailAddress = String.Empty
        ' The physical and mailing addresses are separate sets of four fields each; only a first
        ' street line exists for each.
        VendorPhysicalStreetAddressLine1 = String.Empty
        VendorPhysicalCity = String.Empty
        VendorPhysicalStateAbbreviation = String.Empty
        ' Zip codes are strings, so leading zeros and extended forms keep exactly the text
        ' assigned.
        VendorPhysicalZipCode = String.Empty
        ' Mailing fields are not copied from the physical ones; each set must be filled
        ' separately.
        VendorMailingStreetAddressLine1 = String.Empty
        VendorMailingCity = String.Empty
        VendorMailingStateAbbreviation = String.Empty
        VendorMailingZipCode = String.Empty
    End Sub
#End Region

    '''<summary> The FMNP WicID</summary>
    Public Property WICId As String
        Get
            Return _WICId
        End Get
        Set(value As String)
            ' Every setter accepts Nothing, which replaces the empty-string default set by the
            ' constructor.
            _WICId = value
        End Set
    End Property
    Private _WICId As String

    '''<summary> The FMNP VendorName</summary>
    Public Property VendorName As String
        Get
            Return _VendorName
        End Get
        Set(value As String)
            _VendorName = value
        End Set
    End Property
    Private _VendorName As String

    '''<summary> The FMNP VendorStatusID</summary>
    Public Property VendorStatusID As String
        Get
            Return _VendorStatusID
        End Get
        Set(value As String)
            _VendorStatusID = value
        End Set
    End Property
    Private _VendorStatusID As String

    '''<summary> The FMNP VendorAuthorizationStartDate</summary>
    Public Property VendorAuthorizationStartDate As String
        Get
            Return _VendorAuthorizationStartDate
        End Get
        Set(value As String)
            _VendorAuthorizationStartDate = value
        End Set
    End Property
    Private _VendorAuthorizationStartDate As String

    '''<summary> The FMNP VendorAuthorizationEndDate</summary>
    Public Property VendorAuthorizationEndDate As String
        Get
            Return _VendorAuthorizationEndDate
        End Get
        Set(value As String)
            _VendorAuthorizationEndDate = value
        End Set
    End Property
    Private _VendorAuthorizationEndDate As String


    '''<summary> The FMNP PeerGroupID</summary>
    Public Property PeerGroupID As String
        Get
            Return _PeerGroupID
        End Get
        Set(value As String)
            _PeerGroupID = value
        End Set
    End Property
    Private _PeerGroupID As String

    '''<summary> The FMNP Above50PctVendorCode</summary>
    Public Property Above50PctVendorCode As String
        Get
            Return _Above50PctVendorCode
        End Get
        Set(value As String)
            _Above50PctVendorCode = value
        End Set
    End Property
    Private _Above50PctVendorCode As String

    '''<summary> The FMNP VendorTypeID</summary>
    Public Property VendorTypeID As String
        Get
            Return _VendorTypeID
        End Get
        Set(value As String)
            _VendorTypeID = value
        End Set
    End Property
    Private _VendorTypeID As String

    '''<summary> The FMNP VendorPrimaryPhoneNumber</summary>
    Public Property VendorPrimaryPhoneNumber As String
        Get
            Return _VendorPrimaryPhoneNumber
        End Get
        Set(value As String)
            _VendorPrimaryPhoneNumber = value
        End Set
    End Property
    Private _VendorPrimaryPhoneNumber As String

    '''<summary> The FMNP VendorContactFirstName</summary>
    Public Property VendorContactFirstName As String
        Get
            Return _VendorContactFirstName
        End Get
        Set(value As String)
            _VendorContactFirstName = value
        End Set
    End Property
    Private _VendorContactFirstName As String

    '''<summary> The FMNP VendorContactLastName</summary>
    Public Property VendorContactLastName As String
        Get
            Return _VendorContactLastName
        End Get
        Set(value As String)
            _VendorContactLastName = value
        End Set
    End Property
    Private _VendorContactLastName As String

    '''<summary> The FMNP VendorContactEmailAddress</summary>
    Public Property VendorContactEmailAddress As String
        Get
            Return _VendorContactEmailAddress
        End Get
        Set(value As String)
            _VendorContactEmailAddress = value
        End Set
    End Property
    Private _VendorContactEmailAddress As String

    '''<summary> The FMNP VendorPhysicalStreetAddressLine1</summary>
    Public Property VendorPhysicalStreetAddressLine1 As String
        Get
            Return _VendorPhysicalStreetAddressLine1
        End Get
        Set(value As String)
            _VendorPhysicalStreetAddressLine1 = value
        End Set
    End Property
    Private _VendorPhysicalStreetAddressLine1 As String

    '''<summary> The FMNP VendorPhysicalCity</summary>
    Public Property VendorPhysicalCity As String
        Get
            Return _VendorPhysicalCity
        End Get
        Set(value As String)
            _VendorPhysicalCity = value
        End Set
    End Property
    Private _VendorPhysicalCity As String

    '''<summary> The FMNP VendorPhysicalStateAbbreviation</summary>
    Public Property VendorPhysicalStateAbbreviation As String
        Get
            Return _VendorPhysicalStateAbbreviation
        End Get
        Set(value As String)
            _VendorPhysicalStateAbbreviation = value
        End Set
    End Property
    Private _VendorPhysicalStateAbbreviation As String

    '''<summary> The FMNP VendorPhysicalZipCode</summary>
    Public Property VendorPhysicalZipCode As String
        Get
            Return _VendorPhysicalZipCode
        End Get
        Set(value As String)
            _VendorPhysicalZipCode = value
        End Set
    End Property
    Private _VendorPhysicalZipCode As String

    '''<summary> The FMNP VendorMailingStreetAddressLine1</summary>
    Public Property VendorMailingStreetAddressLine1 As String
        Get
            Return _VendorMailingStreetAddressLine1
        End Get
        Set(value As String)
            _VendorMailingStreetAddressLine1 = value
        End Set
    End Property
    Private _VendorMailingStreetAddressLine1 As String

    '''<summary> The FMNP VendorMailingCity</summary>
    Public Property VendorMailingCity As String
        Get
            Return _VendorMailingCity
        End Get
        Set(value As String)
            _VendorMailingCity = value
        End Set
    End Property
    Private _VendorMailingCity As String

    '''<summary> The FMNP VendorMailingStateAbbreviation</summary>
    Public Property VendorMailingStateAbbreviation As String
        Get
            Return _VendorMailingStateAbbreviation
        End Get
        Set(value As String)
            _VendorMailingStateAbbreviation = value
        End Set
    End Property
    Private _VendorMailingStateAbbreviation As String

    '''<summary> The FMNP VendorMailingZipCode</summary>
    Public Property VendorMailingZipCode As String
        Get
            Return _VendorMailingZipCode
        End Get
        Set(value As String)
            _VendorMailingZipCode = value
        End Set
    End Property
    Private _VendorMailingZipCode As String

End Class
