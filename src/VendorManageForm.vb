''' <summary>
''' Holds vendor form management records and passes their saves, deletes and lookups to the vendor
''' data service. VendorManageForm carries a form ID, an active flag and a start date with an
''' optional end date, and its shared functions fetch form and status lists filtered by a Boolean
''' selection. SaveFormToServer writes uploaded bytes under a timestamped path through the common
''' data service, then records that path against a vendor authorization. The two further classes
''' hold a selected form's ID and name, and status counts, attestation text and dates, each with its
''' own ID storage.
''' </summary>
Public Class VendorManageForm
    Inherits ModelBase

    Public Overridable Property ctVendorFormID() As Integer
        Get
            Return _ctVendorFormID
        End Get
        Set(ByVal value As Integer)
            _ctVendorFormID = value
        End Set
    End Property
    Private _ctVendorFormID As Integer

    ''' <summary>
    ''' EndDate may be Nothing while StartDate always holds a value, so readers must check HasValue
    ''' before using the end date.
    ''' </summary>
    Public Overridable Property EndDate() As System.Nullable(Of Date)
        Get
            Return _EndDate
        End Get
        Set(ByVal value As System.Nullable(Of Date))
            _EndDate = value
        End Set
    End Property
    Private _EndDate As System.Nullable(Of Date)

    Public Overridable Property StartDate() As Date
        Get
            Return _StartDate
        End Get
        Set(ByVal value As Date)
            _StartDate = value
        End Set
    End Property
    Private _StartDate As Date

    Public Overridable Property IsActive() As Boolean
        Get
            Return _IsActive
        End Get
        Set(ByVal value As Boolean)
            _IsActive = value
        End Set
    End Property
    Private _IsActive As Boolean

    ''' <summary>
    ''' Returns the instance the service gives back; this object's own fields are not touched here.
    ''' </summary>
    Public Function Save() As VendorManageForm
        Return DataServicesFactory.GetVendorDataservice().InsertOrUpdateManageVendorForms(Me)
    End Function

    ''' <summary>
    ''' Returns True whenever the delete call completes without throwing, because the service's own
    ''' result is not read.
    ''' </summary>
    Public Shared Function DeleteManageVendorForm(ByVal ManageVendorFormId As Integer) As Boolean
        DataServicesFactory.GetVendorDataservice().DeleteManageVendorForms(ManageVendorFormId)

        Return True
    End Function

    ''' <summary>
    ''' StatusSelection is passed through unchanged, so any filtering it drives happens in the
    ''' service.
    ''' </summary>
    Public Shared Function GetAllVendorFormSelection(ByVal StatusSelection As Boolean) As List(Of VendorForms)
        Return DataServicesFactory.GetVendorDataservice().GetAllVendorFormSelection(StatusSelection)
    End Function

    Public Shared Function GetManageVendorForm(ByVal StatusSelection As Boolean) As List(Of ManageVendorFormStatus)
        Return DataServicesFactory.GetVendorDataservice().GetManageVendorForms(StatusSelection)
    End Function

    ''' <summary>
    ''' Shared form of Save that takes the record as a parameter.
    ''' </summary>
    Public Shared Function InsertOrUpdateManageVendorForm(ByVal ManageVendorForm As VendorManageForm) As VendorManageForm
        Return DataServicesFactory.GetVendorDataservice().InsertOrUpdateManageVendorForms(ManageVendorForm)
    End Function

    Public Shared Function SaveFormToServer(ByVal theBytes As List(Of Byte), ByVal FileName As String, ByVal FileType As Integer, VendorAuthorizationID As Integer, UserId As Integer) As String

        ' Keeps the caller's file name without its extension as the document name stored with the
        ' record; the saved file itself gets a generated name.
        Dim DocumentName As String = System.IO.Path.GetFileNameWithoutExtension(FileName)

        Dim _dt As DateTime = TormevoDateTime.Now
        ' The folder part is ScannedDocuments, then the year joined to the full month name from
        ' the current culture, then the unpadded day, each followed by a backslash. On the 4th of
        ' March in year Y this gives ScannedDocuments\YMarch\4\.
        Dim NewFileName As String = "ScannedDocuments\" + _dt.Year.ToString() + _dt.ToString("MMMM") + "\" + _dt.Day.ToString() & "\"
        ' Appends the year, then the month, day, hour, minute and second padded to two digits and
        ' the milliseconds padded to three. For example, 09:05:03.007 on that day gives
        ' Y0304090503007, and two uploads in the same millisecond get the same name.
        NewFileName = NewFileName & CStr(_dt.Year) & _dt.Month.ToString().PadLeft(2, "0"c) & _dt.Day.ToString().PadLeft(2, "0"c) & _
        (_dt.Hour.ToString()).PadLeft(2, "0"c) & (_dt.Minute.ToString()).PadLeft(2, "0"c) & (_dt.Second.ToString()).PadLeft(2, "0"c) & (_dt.Millisecond.ToString()).PadLeft(3, "0"c)
        ' Keeps the original extension with its leading dot, or adds nothing if the file name has
        ' no extension.
        NewFileName += IO.Path.GetExtension(FileName)


        ' The path WriteFile returns is the one stored in the attestation record and returned to
        ' the caller, so the write must run before SaveAttestationForm.
        Dim NewFullFilePath As String = DataServicesFactory.GetCommonDataservice.WriteFile(theBytes, NewFileName)

        DataServicesFactory.GetVendorDataservice().SaveAttestationForm(VendorAuthorizationID, NewFullFilePath, DocumentName, FileType, UserId)

        Return NewFullFilePath

    End Function

End Class


Public Class ManageVendorFormStatusSelection
    Inherits ModelBase

    ''' <summary>
    ''' Overrides ID with its own field m_ID, so reads and writes through ID bypass whatever
    ''' ModelBase stores.
    ''' </summary>
    <Runtime.Serialization.DataMember()> _
    Public Overrides Property ID() As Integer
        Get
            Return m_ID
        End Get
        Set
            m_ID = value
        End Set
    End Property
    Private m_ID As Integer

    <Runtime.Serialization.DataMember()> _
    Public Property AppFormID() As Integer
        Get
            Return m_AppFormID
        End Get
        Set
            m_AppFormID = value
        End Set
    End Property
    Private m_AppFormID As Integer

    <Runtime.Serialization.DataMember()> _
    Public Property cntAllItems() As Integer
        Get
            Return m_cntAllItems
        End Get
        Set
            m_cntAllItems = value
        End Set
    End Property
    Private m_cntAllItems As Integer

    <Runtime.Serialization.DataMember()> _
    Public Property cntMV() As Integer
        Get
            Return m_cntMV
        End Get
        Set
            m_cntMV = value
        End Set
    End Property
    Private m_cntMV As Integer

    <Runtime.Serialization.DataMember()> _
    Public Property cntReqItems() As Integer
        Get
            Return m_cntReqItems
        End Get
        Set
            m_cntReqItems = value
        End Set
    End Property
    Private m_cntReqItems As Integer

    <Runtime.Serialization.DataMember()> _
    Public Property cntVenPorApp() As Integer
        Get
            Return m_cntVenPorApp
        End Get
        Set
            m_cntVenPorApp = value
        End Set
    End Property
    Private m_cntVenPorApp As Integer

    <Runtime.Serialization.DataMember()> _
    Public Property cntWIC() As Integer
        Get
            Return m_cntWIC
        End Get
        Set
            m_cntWIC = value
        End Set
    End Property
    Private m_cntWIC As Integer

    <Runtime.Serialization.DataMember()> _
    Public Property DetailID() As Integer
        Get
            Return m_DetailID
        End Get
        Set
            m_DetailID = value
        End Set
    End Property
    Private m_DetailID As Integer

    <Runtime.Serialization.DataMember()> _
    Public Property AttestStmnt() As String
        Get
            Return m_AttestStmnt
        End Get
        Set
            m_AttestStmnt = value
        End Set
    End Property
    Private m_AttestStmnt As String

    <Runtime.Serialization.DataMember()> _
    Public Property Instruction() As String
        Get
            Return m_Instruction
        End Get
        Set
            m_Instruction = value
        End Set
    End Property
    Private m_Instruction As String

    <Runtime.Serialization.DataMember()> _
    Public Property Name() As String
        Get
            Return m_Name
        End Get
        Set
            m_Name = value
        End Set
    End Property
    Private m_Name As String

    ''' <summary>
    ''' StartDate and EndDate carry no DataMember attribute, unlike the other properties here.
    ''' </summary>
    Public Property EndDate() As DateTime
        Get
            Return m_EndDate
        End Get
        Set(ByVal value As DateTime)
            m_EndDate = value
        End Set
    End Property
    Private m_EndDate As DateTime

    Public Property StartDate() As DateTime
        Get
            Return m_StartDate
        End Get
        Set(ByVal value As DateTime)
            m_StartDate = value
        End Set
    End Property
    Private m_StartDate As DateTime

    Public Sub New()
        MyBase.New()

    End Sub


End Class

Public Class VendorFormSelection
    Inherits ModelBase

    ''' <summary>
    ''' Like the status selection class, this overrides ID with a private field of its own.
    ''' </summary>
    <Runtime.Serialization.DataMember()> _
    Public Overrides Property ID() As Integer
        Get
            Return m_ID
        End Get
        Set
            m_ID = value
        End Set
    End Property
    Private m_ID As Integer

    <Runtime.Serialization.DataMember()> _
    Public Property Name() As String
        Get
            Return m_Name
        End Get
        Set
            m_Name = value
        End Set
    End Property
    Private m_Name As String

    Public Sub New()
        MyBase.New()
    End Sub

End Class
