''' <summary>
''' Holds one row of county aid amounts read from a string array, with 4Month and 8Month figures for
''' each category plus an encumbrance date and amount. The breastfeeding parts stay private and are
''' exposed only as totals combined with their RTC counterparts. ValidateRecordData reports whether
''' the row carries any positive amount.
''' </summary>
Public Class AidtoCountyRecord
    Private ReadOnly Property NsaBreastFeeding4Month As Decimal
    Private ReadOnly Property NsaBreastFeeding8Month As Decimal
    Private ReadOnly Property NsaBreastFeedingRTC4Month As Decimal
    Private ReadOnly Property NsaBreastFeedingRTC8Month As Decimal
    Public ReadOnly Property FileImportFinanceBillingCode As String
    Public ReadOnly Property FileImportStateFiscalYear As Integer
    Public ReadOnly Property NsaClientServices4Month As Decimal
    Public ReadOnly Property NsaClientServices8Month As Decimal
    Public ReadOnly Property NsaNutritionEducation4Month As Decimal
    Public ReadOnly Property NsaNutritionEducation8Month As Decimal
    ''' <summary>
    ''' Sums the regular and RTC breastfeeding amounts for the period; for example, 100 and 25 give
    ''' 125.
    ''' </summary>
    Public ReadOnly Property NsaBreastFeedingTotal4Month As Decimal
        Get
            Return NsaBreastFeeding4Month + NsaBreastFeedingRTC4Month
        End Get
    End Property
    Public ReadOnly Property NsaBreastFeedingTotal8Month As Decimal
        Get
            Return NsaBreastFeeding8Month + NsaBreastFeedingRTC8Month
        End Get
    End Property
    Public ReadOnly Property NsaAdmin4Month As Decimal
    Public ReadOnly Property NsaAdmin8Month As Decimal
    Public ReadOnly Property EncumbranceReportingDate As Date
    Public ReadOnly EncumbranceAmount As Decimal
    ''' <summary>
    ''' The constructor does not set these IDs, so they stay 0 until a caller assigns them.
    ''' </summary>
    Public XRoadsLocalAgencyID As Integer
    Public XRoadsStateAgencyID As Integer
    ''' <summary>
    ''' Reads fields by fixed index, so the array needs at least 14 entries or an
    ''' IndexOutOfRangeException is thrown. The strings are implicitly converted to Integer or
    ''' Decimal, and non-numeric text throws an InvalidCastException.
    ''' </summary>
    Public Sub New(ByVal record As String())
        FileImportFinanceBillingCode = record(0).Trim
        FileImportStateFiscalYear = record(1)
        NsaClientServices4Month = record(2)
        NsaClientServices8Month = record(3)
        NsaNutritionEducation4Month = record(4)
        NsaNutritionEducation8Month = record(5)
        NsaBreastFeeding4Month = record(6)
        NsaBreastFeeding8Month = record(7)
        NsaAdmin4Month = record(8)
        NsaAdmin8Month = record(9)
        NsaBreastFeedingRTC4Month = record(10)
        NsaBreastFeedingRTC8Month = record(11)
        ' Date.Parse uses the current culture, and unparseable text throws a FormatException.
        EncumbranceReportingDate = Date.Parse(record(12))
        EncumbranceAmount = record(13)
    End Sub
    Public Function ValidateRecordData() As Boolean
        ' Returns True when any of the eleven amounts is positive and False only when all are zero
        ' or negative. For example, all zeros except an RTC 8Month amount of 5 gives True.
        Return Not (EncumbranceAmount <= 0 AndAlso
         NsaAdmin4Month <= 0 AndAlso
         NsaBreastFeeding4Month <= 0 AndAlso
         NsaClientServices4Month <= 0 AndAlso
         NsaNutritionEducation4Month <= 0 AndAlso
         NsaBreastFeedingRTC4Month <= 0 AndAlso
         NsaAdmin8Month <= 0 AndAlso
         NsaBreastFeeding8Month <= 0 AndAlso
         NsaClientServices8Month <= 0 AndAlso
         NsaNutritionEducation8Month <= 0) OrElse NsaBreastFeedingRTC8Month > 0
    End Function
End Class
