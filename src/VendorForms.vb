' Holds plain property classes for vendor forms: PDF form records, shared printable-document
' details, form status with counters, and a simple form list. None contains logic. Other code
' fills these classes and reads them. VendorPDFForms lists come from the vendor data service
' through VendorDocuments.GetVendorFormByID. VendorPDFForms and VendorPrintableDocsSharedInfo are
' also carried inside VendorMonitoringVisitInformation.
#Region "Vendor Documents"
<Serializable> _
    Public Class VendorPDFForms
    Public Property ID As Integer
    Public Property AppFormID As Integer
    Public Property DetailID As Integer
    Public Property AttestStmnt As String
    Public Property Instruction As String
    Public Property Name As String
    ''' <summary>
    ''' ShowAttestation and ShowInstructions are strings, not Booleans, so callers must compare
    ''' their text.
    ''' </summary>
    Public Property ShowAttestation As String
    Public Property ShowInstructions As String
    ''' <summary>
    ''' EndDate can be Nothing, but StartDate always has a value, which is Date.MinValue when it is
    ''' never set.
    ''' </summary>
    Public Property EndDate As Date?
    Public Property StartDate As Date
End Class

<Serializable> _
Public Class VendorPrintableDocsSharedInfo
    Public Property VenID As Integer
    Public Property VenOpID As Integer
    Public Property CatHeading As String
    Public Property FoodPermit As String
    Public Property LocalAgeID As String
    Public Property NumReg As String
    Public Property PeerGrp As String
    Public Property RptName As String
    Public Property SqFt As String
    Public Property Stat As String
    Public Property Store As String
    Public Property VenAddr As String
    Public Property VenName As String
    Public Property VenState As String
    Public Property VenWICID As String
End Class

''' <summary>
''' Repeats the VendorPDFForms form fields and adds the cnt counters, audit user names and IsActive.
''' Unlike the two classes above, it has no Serializable attribute.
''' </summary>
Public Class ManageVendorFormStatus
    Public Property ID As Integer
    Public Property AppFormID As Integer
    Public Property cntAllItems As Integer
    Public Property cntMV As Integer
    Public Property cntReqItems As Integer
    Public Property cntVenPorApp As Integer
    Public Property cntWIC As Integer

    Public Property DetailID As Integer
    Public Property AttestStmnt As String
    Public Property CreatedBy As String
    Public Property Instruction As String
    Public Property LastModifiedBy As String
    Public Property Name As String
    Public Property ShowStatement As String
    Public Property IsActive As Boolean
    Public Property EndDate As Date?
    Public Property StartDate As Date

End Class

Public Class VendorForms
    Public Property ID As Integer
    Public Property DisplayOrder As Integer
    Public Property Name As String
    Public Property IsActive As Boolean
End Class
#End Region
