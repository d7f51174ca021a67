' Holds a serializable line record linking a rebate invoice to a food instrument, UPC, subcategory
' and an optional EBT redemption detail. Shared methods delegate to the finance data service to
' gather purchase details and build invoice detail file text. Other shared methods go to the
' common data service to read, write and delete those files under the "Rebate" folder. FormatAL
' and FormatNC each render one fixed-width text line. GenerateRebateInvoiceDetailFile builds file
' text in chunks, repeating the service call until the continuation object comes back as Nothing.
Imports System.IO
Imports System.Text

<System.Runtime.Serialization.DataContract()>
Public Class RebateInvoiceDetail
    Inherits ModelBase
#Region "Primitive-Type Backing Fields"
    Private _FoodInstrumentID As Integer
    <System.Runtime.Serialization.DataMember()>
    Public Property FoodInstrumentID As Integer
        Get
            Return _FoodInstrumentID
        End Get
        Set(ByVal value As Integer)
            _FoodInstrumentID = value
        End Set
    End Property

    Private _Quantity As Integer
    <System.Runtime.Serialization.DataMember()>
    Public Property Quantity As Integer
        Get
            Return _Quantity
        End Get
        Set(ByVal value As Integer)
            _Quantity = value
        End Set
    End Property

    ''' <summary>
    ''' Nullable, so a detail can exist without an invoice ID.
    ''' </summary>
    Private _RebateInvoiceID As Nullable(Of Integer)
    <System.Runtime.Serialization.DataMember()>
    Public Property RebateInvoiceID() As Nullable(Of Integer)
        Get
            Return _RebateInvoiceID
        End Get
        Set(ByVal value As Nullable(Of Integer))
            _RebateInvoiceID = value
        End Set
    End Property

    Private _FoodSubCategoryID As Integer
    <System.Runtime.Serialization.DataMember()>
    Public Property FoodSubCategoryID As Integer
        Get
            Return _FoodSubCategoryID
        End Get
        Set(ByVal value As Integer)
            _FoodSubCategoryID = value
        End Set
    End Property

    Private _EBTRedemptionTransactionDetailID As Nullable(Of Integer)
    <System.Runtime.Serialization.DataMember()>
    Public Property EBTRedemptionTransactionDetailID As Nullable(Of Integer)
        Get
            Return _EBTRedemptionTransactionDetailID
        End Get
        Set(ByVal value As Nullable(Of Integer))
            _EBTRedemptionTransactionDetailID = value
        End Set
    End Property

    Private _SentDateTime As Nullable(Of DateTime)
    <System.Runtime.Serialization.DataMember()>
    Public Property SentDateTime As Nullable(Of DateTime)
        Get
            Return _SentDateTime
        End Get
        Set(ByVal value As Nullable(Of DateTime))
            _SentDateTime = value
        End Set
    End Property

    Private _UPCID As Integer
    <System.Runtime.Serialization.DataMember()>
    Public Property UPCID As Integer
        Get
            Return _UPCID
        End Get
        Set(ByVal value As Integer)
            _UPCID = value
        End Set
    End Property

    ''' <summary>
    ''' Neither PaidDate nor RebateContractDetailID carries DataMember, so DataContract
    ''' serialization leaves them at their defaults.
    ''' </summary>
    Private _PaidDate As Date
    Public Property PaidDate As Date
        Get
            Return _PaidDate
        End Get
        Set(ByVal value As Date)
            _PaidDate = value
        End Set
    End Property

    Private _RebateContractDetailID As Integer

    Public Property RebateContractDetailID As Integer
        Get
            Return _RebateContractDetailID
        End Get
        Set(ByVal value As Integer)
            _RebateContractDetailID = value
        End Set
    End Property
#End Region


    Public Overrides Function ToString() As String
        ' Adds the ID to the base text so instances can be told apart in logs and debuggers.
        Return MyBase.ToString() & " " & ID
    End Function
    ''' <summary>
    ''' The folder, relative to the common data service's internal file area, that holds the rebate
    ''' invoice detail files.
    ''' </summary>
    Private Const RebateDirectoryName As String = "Rebate"

    Public Shared Function DeleteRebateInvoiceDetailFile(fileName As String, Optional ByRef errorMessage As String = Nothing) As Boolean

        ' Callers pass a bare file name; the "Rebate" folder is prefixed here, matching the read
        ' and write methods.
        Return DataServicesFactory.GetCommonDataservice.DeleteFileInternal(System.IO.Path.Combine(RebateDirectoryName, fileName), errorMessage)

    End Function

    ''' <summary>
    ''' Builds a 170-character line plus a line break: 50 subcategory, 10 clinic ID, 3 count, 8 paid
    ''' date, 8 first-use date, 7 amount, 10 agency ID, 30 county, 30 clinic name, 8 vendor ID and 6
    ''' survey price. subcategoryDesc, clinicAlternateId, localAgencyAlternateId and clinicName are
    ''' trimmed directly and so must not be Nothing. countyName and vendorWicID are coalesced to
    ''' empty first.
    ''' </summary>
    Function FormatAL(ByVal countyName As String, ByVal subcategoryDesc As String, ByVal localAgencyAlternateId As String, ByVal clinicAlternateId As String, ByVal clinicName As String, ByVal firstUseDate As Nullable(Of Date), ByVal paidDate As Nullable(Of Date), ByVal canCount As Decimal, ByVal paidAmount As Nullable(Of Decimal), ByVal vendorWicID As String, ByVal surveyPrice As Decimal) As String
        Dim sb As New StringBuilder

        sb.Append(Left(subcategoryDesc.Trim, 50).PadRight(50)) 'Sub-Category
        ' Left truncates to 10 characters before zero padding, so "123" becomes "0000000123".
        sb.Append(Left(clinicAlternateId.Trim, 10).PadLeft(10, "0"c)) 'Clinic ID
        ' The count is formatted to at least three digits and only the last three are kept: 7
        ' gives "007" and 1234 gives "234".
        sb.Append(Microsoft.VisualBasic.Right(canCount.ToString("000"), 3))
        ' A missing date becomes eight spaces so later columns stay aligned.
        sb.Append(If(paidDate.HasValue, paidDate.Value.ToString("yyyyMMdd"), "        ")) 'Date Paid
        sb.Append(If(firstUseDate.HasValue, firstUseDate.Value.ToString("yyyyMMdd"), "        "))
        ' Nothing becomes 0, giving "   0.00". Longer values keep only their rightmost seven
        ' characters, so 12345.67 gives "2345.67".
        sb.Append(Microsoft.VisualBasic.Right(paidAmount.GetValueOrDefault.ToString("0.00"), 7).PadLeft(7))
        sb.Append(Left(localAgencyAlternateId.Trim, 10).PadLeft(10))
        sb.Append(Left(If(countyName, String.Empty).Trim, 30).PadLeft(30))
        sb.Append(Left(clinicName.Trim, 30).PadLeft(30))
        ' Unlike the name fields, the vendor ID keeps its last eight characters rather than its
        ' first.
        sb.Append(Microsoft.VisualBasic.Right(If(vendorWicID, String.Empty).Trim, 8).PadLeft(8))
        sb.Append(Microsoft.VisualBasic.Right(surveyPrice.ToString("0.00"), 6).PadLeft(6))
        sb.AppendLine()
        Return sb.ToString
    End Function
    ''' <summary>
    ''' Builds a 144-character line plus a line break: 3 agency ID, 3 spaces, 3 formula code, 50
    ''' products, 2 quantity, 8 first-use date, 8 redemption date, 6 payment, 10 serial number, 50
    ''' contract name and a trailing space. Dates here use MMddyyyy, not the yyyyMMdd of FormatAL.
    ''' </summary>
    Function FormatNC(ByVal agencyAlternateId As String, ByVal formulaCode As Integer, ByVal subcategoryDesc As String, ByVal canCount As Integer, ByVal firstUseDate As Nullable(Of Date), ByVal paidDate As Nullable(Of Date), ByVal paidAmount As Nullable(Of Decimal), ByVal serialNumber As Decimal, ByVal contractName As String) As String
        Dim sb As New StringBuilder

        sb.Append(Left(agencyAlternateId.Trim, 3).PadRight(3))  'Local Agency
        sb.Append("  ")
        sb.Append(" ")
        ' Formula code 5 becomes "005"; codes over three digits keep their last three.
        sb.Append(Microsoft.VisualBasic.Right(formulaCode.ToString("000"), 3)) 'Formula Code
        sb.Append(Left(subcategoryDesc.Trim, 50).PadRight(50)) 'Food Products
        ' Quantity 5 becomes " 5"; 123 keeps only "23".
        sb.Append(Microsoft.VisualBasic.Right(canCount.ToString, 2).PadLeft(2)) 'Quantity
        sb.Append(If(firstUseDate.HasValue, firstUseDate.Value.ToString("MMddyyyy"), "        ")) 'First Use
        sb.Append(If(paidDate.HasValue, paidDate.Value.ToString("MMddyyyy"), "        ")) 'REDEMPTION DATE
        ' A Nothing amount gives an empty string and so six spaces. A value uses default decimal
        ' formatting without fixed decimals, so 12.5 becomes "  12.5".
        sb.Append(Microsoft.VisualBasic.Right(paidAmount.ToString, 6).PadLeft(6)) 'Payment
        ' Serial 42 becomes "0000000042".
        sb.Append(Microsoft.VisualBasic.Right(serialNumber.ToString("0000000000"), 10)) 'Serial Number
        sb.Append(Left(contractName.Trim, 50).PadRight(50)) 'Contract Name
        sb.Append(" ")
        sb.AppendLine()
        Return sb.ToString
    End Function

    Public Shared Function GenerateandUpdateRebateInvoiceDetail() As Boolean
        Dim financeService = DataServicesFactory.GetFinanceDataService
        ' All generation and updating happens in the finance data service; only its success flag
        ' comes back.
        Return financeService.GenerateAndUpdateRebateInvoiceDetail()
    End Function

    Public Shared Function GetAlreadySavedRebateInvoicePurchaseDetails(RebateInvoiceID As Integer) As List(Of RebateInvoicePurchaseDetail)
        Dim financeService = DataServicesFactory.GetFinanceDataService
        Return financeService.GetRebateInvoicePurchaseDetailsThatIsAlreadySaved(RebateInvoiceID)


    End Function

    Public Shared Function GetRebateInvoicePurchaseDetails(LastInvoiceDate As Nullable(Of Date), redemptiondate As DateTime, FormulaSupplierID As Integer, IsEBTEnabled As Boolean, ContractId As String) As List(Of RebateInvoicePurchaseDetail)
        Dim financeService = DataServicesFactory.GetFinanceDataService
        Return financeService.GetRebateInvoicePurchaseDetail(LastInvoiceDate, redemptiondate, FormulaSupplierID, IsEBTEnabled, ContractId)

    End Function

    ''' <summary>
    ''' Each pass asks the service for the next chunk and appends it. Do...Loop Until tests after
    ''' the call, so at least one call is always made. A failed pass returns False at once,
    ''' discarding the chunks built so far and leaving fileContents unassigned, with errorMessage as
    ''' left by the service.
    ''' </summary>
    Public Shared Function GenerateRebateInvoiceDetailFile(LastInvoiceDate As Nullable(Of Date), LastRedemptionDate As DateTime, IsEBT As Boolean, FormulaSupplierID As Integer, ContractId As String, RebateInvoiceID As Integer, ByRef fileContents As String, ByRef errorMessage As String, Optional IsBatchProcess As Boolean = True) As Boolean

        Dim sb As New StringBuilder
        Dim finDS = DataServicesFactory.GetFinanceDataService
        ' Starts as Nothing and is handed to every call. The loop stops after the first pass in
        ' which it is still Nothing once the call returns.
        Dim uShowDetails As Object = Nothing
        Do
            ' Reset each pass so a call that leaves it untouched cannot append the previous chunk
            ' again.
            Dim sTemp As String = String.Empty
            If (Not finDS.GenerateRebateInvoiceDetailFile(LastInvoiceDate, LastRedemptionDate, IsEBT, FormulaSupplierID, ContractId, RebateInvoiceID, uShowDetails, sTemp, errorMessage, IsBatchProcess)) Then
                Return False
            Else
                sb.Append(sTemp)
            End If

        Loop Until uShowDetails Is Nothing 'exit the loop if the returned shows details is nothing

        fileContents = sb.ToString 'set output
        Return True 'return code indicating success
    End Function

    Public Shared Function ReadRebateInvoiceDetailFile(fileName As String, ByRef fileContents As String, ByRef errorMessage As String) As Boolean

        ' The relative path under "Rebate" is resolved by the common data service.
        Return DataServicesFactory.GetCommonDataservice.ReadAllTextInternal(System.IO.Path.Combine(RebateDirectoryName, fileName), fileContents, errorMessage)

    End Function

    Public Shared Function WriteRebateInvoiceDetailFile(ByRef fileName As String, fileContents As String, ByRef errorMessage As String) As Boolean

        ' fileName is ByRef and is rewritten before writing, so afterwards the caller holds the
        ' combined path, e.g. "inv.txt" becomes "Rebate\inv.txt" on Windows.
        fileName = System.IO.Path.Combine(RebateDirectoryName, fileName)
        Return DataServicesFactory.GetCommonDataservice.WriteAllTextInternal(fileName, fileContents, errorMessage)

    End Function
End Class
