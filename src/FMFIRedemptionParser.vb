''' <summary>
''' a simple parser to read different farmers market redemption file formats
''' </summary>
Public Class FMFIRedemptionParser
    ''' <summary>
    ''' Fixed-width layout: a 1-character record code, two 10-character serials, two yyyyMMdd dates,
    ''' a 6-character amount, a 2-character rejection code, two 6-character amounts, a 4-character
    ''' vendor and a 4-character stamp, a 3-character program, a 2-character clinic and two
    ''' 6-character IDs, then at least one status character. A line therefore needs at least 83
    ''' characters to match.
    ''' </summary>
    Private Const SolutanRegEx As String = "^(?<RecordCode>.{1})(?<FISerialNumber>.{10})(?<OriginalFISerNum>.{10})(?<PaidDate>.{8})(?<ProcessedDate>.{8})(?<PaidOrReturnedAmount>.{6})(?<RejectionCode>.{2})(?<EstAmt>.{6})(?<MaxAmt>.{6})(?<VendorNum>.{4})(?<StampID>.{4})(?<ProgramNum>.{3})(?<ClinicID>.{2})(?<FoodInstrumentTypeID>.{6})(?<WicID>.{6})(?<WicStatus>.+)$"
    ''' <summary>
    ''' Same layout as SolutanRegEx except that the vendor and stamp fields are 5 characters each.
    ''' This shifts every later field by two and raises the minimum matching length to 85.
    ''' </summary>
    Private Const DocumentedRegEx As String = "^(?<RecordCode>.{1})(?<FISerialNumber>.{10})(?<OriginalFISerNum>.{10})(?<PaidDate>.{8})(?<ProcessedDate>.{8})(?<PaidOrReturnedAmount>.{6})(?<RejectionCode>.{2})(?<EstAmt>.{6})(?<MaxAmt>.{6})(?<VendorNum>.{5})(?<StampID>.{5})(?<ProgramNum>.{3})(?<ClinicID>.{2})(?<FoodInstrumentTypeID>.{6})(?<WicID>.{6})(?<WicStatus>.+)$"
    Public Enum ParseType
        Unknown = 0
        SolutranExisting = 1
        ECD029 = 2
    End Enum

    Public Enum RecordTypeEnum
        Unknown = 0
        Header
        Detail
    End Enum
    Public Property ParsingType As ParseType
    Public Property RecordTypeCode As String
    ''' <summary>
    ''' Worked out on each read from RecordTypeCode, which ParseText upper-cases. Any other code is
    ''' Unknown, including the empty code of a line that did not match.
    ''' </summary>
    Public ReadOnly Property RecordType As RecordTypeEnum
        Get
            Select Case RecordTypeCode
                Case "D"
                    Return RecordTypeEnum.Detail
                Case "H"
                    Return RecordTypeEnum.Header
            End Select

            Return RecordTypeEnum.Unknown

        End Get

    End Property
    Public Property SerialNumber As Integer
    Public Property OriginalSerialNumber As Integer
    Public Property PaidDate As Date
    Public Property ProcessedDate As Date
    Public Property PaidOrReturnedAmt As Decimal
    Public Property RejectionCode As String
    ''' <summary>
    ''' Holds the stamp field after integer parsing, so leading zeros are dropped ("0042" becomes
    ''' "42") and a non-numeric stamp becomes "0".
    ''' </summary>
    Public Property StampNumber As String
    Public Property ProgramNumber As String
    Public Property ClinicID As String
    Public Property FoodTypeID As Integer


    Dim TextToParse As String
    Dim RegExPattern As String

    Public Sub New(text As String)
        TextToParse = text
    End Sub
    ''' <summary>
    ''' Picks the pattern for the given layout and parses at once; callers read RecordType and the
    ''' field properties afterward.
    ''' </summary>
    Public Sub Parse(Optional ByVal PType As ParseType = ParseType.Unknown)
        Select Case PType
            Case ParseType.Unknown

            Case ParseType.SolutranExisting
                RegExPattern = SolutanRegEx
            Case ParseType.ECD029
                RegExPattern = DocumentedRegEx
        End Select

        ParseText()
    End Sub
    ''' <summary>
    ''' Fields are filled only for detail records; header and non-matching lines leave them at their
    ''' defaults. A failed match gives empty group values, so RecordTypeCode becomes empty and
    ''' RecordType is Unknown.
    ''' </summary>
    Private Sub ParseText()
        Dim re As New System.Text.RegularExpressions.Regex(RegExPattern)
        Dim ma As System.Text.RegularExpressions.Match
        ma = re.Match(TextToParse)
        RecordTypeCode = ma.Groups("RecordCode").Value.ToUpper
        If RecordType = RecordTypeEnum.Detail Then
            Me.SerialNumber = ReadInteger(ma, "FISerialNumber")
            Me.OriginalSerialNumber = ReadInteger(ma, "OriginalFISerNum")
            Me.PaidDate = GetDate_yyyyMMdd(ma.Groups("PaidDate").Value)
            Me.ProcessedDate = GetDate_yyyyMMdd(ma.Groups("ProcessedDate").Value)
            Me.PaidOrReturnedAmt = GetDec_NNNNdd(ma.Groups("PaidOrReturnedAmount").Value)
            Me.RejectionCode = ma.Groups("RejectionCode").Value
            Me.StampNumber = ReadInteger(ma, "StampID").ToString()
            Me.ProgramNumber = ma.Groups("ProgramNum").Value
            Me.ClinicID = ma.Groups("ClinicID").Value
            Me.FoodTypeID = ReadInteger(ma, "FoodInstrumentTypeID")

        End If
    End Sub
    ''' <summary>
    ''' Returns the group parsed as an integer, or 0 when the text is empty, non-numeric or outside
    ''' Integer range. TryParse leaves i at 0 on failure, so both branches return the same fallback.
    ''' </summary>
    Private Function ReadInteger(ma As System.Text.RegularExpressions.Match, Key As String) As Integer
        Dim i As Integer = 0
        If Integer.TryParse(ma.Groups(Key).Value, i) Then
            Return i
        Else
            Return i
        End If

    End Function

    ''' <summary>
    ''' Treats the last two characters as cents: "001250" splits into "0012" and "50", giving 12.50.
    ''' Returns 0 when the joined text does not parse.
    ''' </summary>
    Private Function GetDec_NNNNdd(text As String) As Decimal
        Dim DecPart As String = Right(text, 2)
        Dim IntPart As String = text.Substring(0, text.Length - 2)
        Dim d As Decimal = Nothing
        Decimal.TryParse(IntPart & "." & DecPart, d)
        Return d
    End Function

    ''' <summary>
    ''' Returns the default Date value when the text is not a valid yyyyMMdd date, such as a blank
    ''' field.
    ''' </summary>
    Private Function GetDate_yyyyMMdd(text As String) As Date
        Dim d As Date
        Date.TryParseExact(text, "yyyyMMdd", Nothing, System.Globalization.DateTimeStyles.None, d)
        Return d
    End Function
    ''' <summary>
    ''' Builds an unsaved reconciliation exception from the parsed detail fields. ProcessFile uses
    ''' it both to look up the instrument and as the record the checks save. Its PaidDate is taken
    ''' from the record's processed date, not its paid date.
    ''' </summary>
    Public Function GetPartialReconciliationException() As FarmersMarketFoodInstrumentReconciliationException
        Dim partialFMFIReconciliationException As New FarmersMarketFoodInstrumentReconciliationException


        partialFMFIReconciliationException.PresentedSerialNumber = SerialNumber.ToString()
        partialFMFIReconciliationException.PresentedVendorWicId = StampNumber
        partialFMFIReconciliationException.PaidDate = Me.ProcessedDate
        partialFMFIReconciliationException.ExceptionDate = Tormevo.Model.TormevoDate.Today.Date
        partialFMFIReconciliationException.PresentedFoodInstrumentTypeId = Me.FoodTypeID.ToString()
        partialFMFIReconciliationException.FMRejectedReasonID = GetRejectionID(RejectionCode)
        ' Code "00" counts as paid, so both amounts take the record amount. Any other code keeps
        ' the amount only as presented and pays zero, so the paid-amount checks in
        ' ProcessFMRedemptionFile do not fire. Example: "05" with 12.50 gives presentment 12.50
        ' and paid 0.
        If Me.RejectionCode = "00" Then
            partialFMFIReconciliationException.PresentmentAmount = Me.PaidOrReturnedAmt
            partialFMFIReconciliationException.PaidAmount = Me.PaidOrReturnedAmt
        Else
            partialFMFIReconciliationException.PaidAmount = Decimal.Zero
            partialFMFIReconciliationException.PresentmentAmount = Me.PaidOrReturnedAmt
        End If

        Return partialFMFIReconciliationException

    End Function
    ''' <summary>
    ''' Maps the rejection code to an active configured reason ID. A blank code, or one with no
    ''' active match, yields 1; a match with ID 2 yields Nothing; any other match yields its ID.
    ''' ProcessFile writes a rejection only for a value above zero, and MarkFmfiAsRedeemed treats
    ''' Nothing as no rejection.
    ''' </summary>
    Private Function GetRejectionID(RejectionCode As String) As Integer?

        If String.IsNullOrWhiteSpace(RejectionCode) Then
            Return 1
        Else
            Dim CRejectReason = Configuration.Current.FMRejectedReasons.Where(Function(_RR) (_RR.IsActive = True AndAlso _RR.Code = RejectionCode)).FirstOrDefault()

            If CRejectReason Is Nothing Then
                Return 1
            Else
                If CRejectReason.ID = 2 Then
                    Return Nothing
                End If
                Return CRejectReason.ID
            End If
        End If


    End Function

End Class
