Imports System.IO
Imports System.Runtime.Serialization
Imports Tormevo.Framework

''' <summary>
''' One vendor line of a report. In memory its fields are kept trimmed. They are padded to fixed
''' widths only while the record is written to a text file or saved, then trimmed again.
''' </summary>
<DataContract()> _
Public Class TIPReportDetail
    Inherits Tormevo.Model.ModelBase

    ''' <summary>
    ''' Key of the parent report. No text or CSV record carries it; FixupTIPReport copies the
    ''' report's ID here whenever the TIPReport property is set to a report.
    ''' </summary>
    <DataMember()> _
    Public Property TIPReportID As Integer

    ''' <summary>
    ''' Two characters at offset 0 of a text record. After any read, Validate compares it with the
    ''' agency code the caller expects.
    ''' </summary>
    <DataMember()> _
    Public Property AgencyCode As String
    ''' <summary>
    ''' Four characters at offset 2. Validate also checks it against the caller's fiscal year after
    ''' a read.
    ''' </summary>
    <DataMember()> _
    Public Property FiscalYear As String
    ''' <summary>
    ''' Twelve characters at offset 6. Pad space-fills it on the right; a longer value loses its
    ''' characters past the twelfth.
    ''' </summary>
    <DataMember()> _
    Public Property WICID As String
    ''' <summary>
    ''' One character at offset 18. Trim leaves an empty value empty, and Pad writes it as a single
    ''' space.
    ''' </summary>
    <DataMember()> _
    Public Property NewVendor As String
    ''' <summary>
    ''' One character at offset 19. Unlike most flags it never writes as a space, because Trim
    ''' always gives it a value.
    ''' </summary>
    <DataMember()> _
    Public Property Training As String
    ''' <summary>
    ''' One character at offset 20; an empty value writes as a space.
    ''' </summary>
    <DataMember()> _
    Public Property TypeOfVendor As String
    ''' <summary>
    ''' One character at offset 21. Trim defaults it the same way as Training, so it is never blank
    ''' when padded.
    ''' </summary>
    <DataMember()> _
    Public Property RiskDesignation As String
    ''' <summary>
    ''' Seven characters at offset 22. It is the only text field that Pad zero-fills on the left.
    ''' Trim strips only spaces, so leading zeros read from a file are kept.
    ''' </summary>
    <DataMember()> _
    Public Property FNSNumber As String
    ''' <summary>
    ''' Fifty characters at offset 29, the widest field in the record.
    ''' </summary>
    <DataMember()> _
    Public Property VendorName As String
    ''' <summary>
    ''' Eight characters at offset 79, kept as text and space-filled on the right, not zero-filled.
    ''' </summary>
    <DataMember()> _
    Public Property StreetNumber As String
    ''' <summary>
    ''' Forty characters at offset 87.
    ''' </summary>
    <DataMember()> _
    Public Property StreetName As String
    ''' <summary>
    ''' Forty characters at offset 127.
    ''' </summary>
    <DataMember()> _
    Public Property AdditionalAddress As String
    ''' <summary>
    ''' Thirty characters at offset 167.
    ''' </summary>
    <DataMember()> _
    Public Property City As String
    ''' <summary>
    ''' Two characters at offset 197.
    ''' </summary>
    <DataMember()> _
    Public Property State As String
    ''' <summary>
    ''' Five characters at offset 199, left-aligned. A short value such as "123" is written as "123"
    ''' plus two spaces.
    ''' </summary>
    <DataMember()> _
    Public Property Zip As String
    ''' <summary>
    ''' Four characters at offset 204.
    ''' </summary>
    <DataMember()> _
    Public Property ZipPlusFour As String
    ''' <summary>
    ''' Fifteen characters at offset 208. It is held as text but reformatted through Decimal, so in
    ''' memory it normally has two decimals and no leading zeros.
    ''' </summary>
    <DataMember()> _
    Public Property AnnualWICRedemption As String
    ''' <summary>
    ''' Two characters at offset 223. It is held as a whole number without a leading zero, for
    ''' example "5", and zero-filled only while padded.
    ''' </summary>
    <DataMember()> _
    Public Property RedemptionMonths As String
    ''' <summary>
    ''' The 24 one-character indicators A through X sit in consecutive columns at offsets 225 to 248
    ''' in the same order as declared. They get no defaults.
    ''' </summary>
    <DataMember()> _
    Public Property RedemptionIndicatorA As String
    <DataMember()> _
    Public Property RedemptionIndicatorB As String
    <DataMember()> _
    Public Property RedemptionIndicatorC As String
    <DataMember()> _
    Public Property RedemptionIndicatorD As String
    <DataMember()> _
    Public Property VolumeIndicatorE As String
    <DataMember()> _
    Public Property VolumeIndicatorF As String
    <DataMember()> _
    Public Property VolumeIndicatorG As String
    <DataMember()> _
    Public Property VolumeIndicatorH As String
    <DataMember()> _
    Public Property VolumeIndicatorI As String
    <DataMember()> _
    Public Property VolumeIndicatorJ As String
    <DataMember()> _
    Public Property VolumeIndicatorK As String
    <DataMember()> _
    Public Property ParticipantIndicatorL As String
    <DataMember()> _
    Public Property ParticipantIndicatorM As String
    <DataMember()> _
    Public Property ParticipantIndicatorN As String
    <DataMember()> _
    Public Property ParticipantIndicatorO As String
    <DataMember()> _
    Public Property ParticipantIndicatorP As String
    <DataMember()> _
    Public Property OtherIndicatorQ As String
    <DataMember()> _
    Public Property OtherIndicatorR As String
    <DataMember()> _
    Public Property OtherIndicatorS As String
    <DataMember()> _
    Public Property OtherIndicatorT As String
    <DataMember()> _
    Public Property OtherIndicatorU As String
    <DataMember()> _
    Public Property OtherIndicatorV As String
    <DataMember()> _
    Public Property OtherIndicatorW As String
    <DataMember()> _
    Public Property OtherIndicatorX As String
    ''' <summary>
    ''' Two-character count at offset 249. A zero or non-numeric value is blanked by Trim, so it is
    ''' written as spaces rather than "00".
    ''' </summary>
    <DataMember()> _
    Public Property NumberOfRoutineMonitoringVisits As String
    ''' <summary>
    ''' One character at offset 251.
    ''' </summary>
    <DataMember()> _
    Public Property ComplianceInvestigations As String
    ''' <summary>
    ''' One character at offset 252.
    ''' </summary>
    <DataMember()> _
    Public Property InvestigationsNotByState As String
    ''' <summary>
    ''' Two-character count at offset 253, blanked by Trim the same way as the monitoring visit
    ''' count.
    ''' </summary>
    <DataMember()> _
    Public Property NumberOfComplianceBuys As String
    ''' <summary>
    ''' Two-character count at offset 255, with the same zero and non-numeric rule.
    ''' </summary>
    <DataMember()> _
    Public Property NumberOfInventoryAudits As String
    ''' <summary>
    ''' The nine one-character reason flags occupy offsets 257 to 265 in declaration order.
    ''' </summary>
    <DataMember()> _
    Public Property ReasonForSanctionsT As String
    <DataMember()> _
    Public Property ReasonForSanctionsA As String
    <DataMember()> _
    Public Property ReasonForSanctionsI As String
    <DataMember()> _
    Public Property ReasonForSanctionsO As String
    <DataMember()> _
    Public Property ReasonForSanctionsR As String
    <DataMember()> _
    Public Property ReasonForSanctionsF As String
    <DataMember()> _
    Public Property ReasonForSanctionsC As String
    <DataMember()> _
    Public Property ReasonForSanctionsU As String
    <DataMember()> _
    Public Property ReasonForSanctionsFSP As String
    ''' <summary>
    ''' The five one-character sanction type flags occupy offsets 266 to 270.
    ''' </summary>
    <DataMember()> _
    Public Property TypeOfSanctionD As String
    <DataMember()> _
    Public Property TypeOfSanctionC As String
    <DataMember()> _
    Public Property TypeOfSanctionF As String
    <DataMember()> _
    Public Property TypeOfSanctionS As String
    <DataMember()> _
    Public Property TypeOfSanctionNorW As String
    ''' <summary>
    ''' One character at offset 271.
    ''' </summary>
    <DataMember()> _
    Public Property AdministrativeReview As String
    ''' <summary>
    ''' One character at offset 272.
    ''' </summary>
    <DataMember()> _
    Public Property VendorAgreement As String
    ''' <summary>
    ''' Eight characters at offset 273. Trim removes slashes and may prepend a zero, so "1/2/2023"
    ''' is kept as "01022023".
    ''' </summary>
    <DataMember()> _
    Public Property DateReferredToFSP As String
    ''' <summary>
    ''' The last character of a record, at offset 281. A 281-character line has no character here,
    ''' so the field ends up empty.
    ''' </summary>
    <DataMember()> _
    Public Property StateAgencyViolationV As String

    ''' <summary>
    ''' Navigation to the parent report, also serialized as a data member. The setter keeps
    ''' TIPReportID in step through FixupTIPReport.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property TIPReport() As TIPReport
        Get
            ' Returns the backing field directly; reading the property never triggers the fixup.
            Return _TIPReport
        End Get
        Set(ByVal value As TIPReport)
            ' Compares by reference, so assigning the same report again skips the fixup.
            If Not (_TIPReport Is value) Then
                ' Captured before the field changes, so the fixup is told which report was
                ' replaced.
                Dim previousValue As TIPReport = _TIPReport
                ' The new report is stored before the fixup runs, because FixupTIPReport reads it
                ' back through the property.
                _TIPReport = value
                FixupTIPReport(previousValue)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Backing store for TIPReport. It is only written by the property setter, so the fixup cannot
    ''' be bypassed from outside the class.
    ''' </summary>
    Private _TIPReport As TIPReport

    ''' <summary>
    ''' Copies the report's ID into TIPReportID whenever a report is set. Setting the report to
    ''' Nothing leaves TIPReportID unchanged.
    ''' </summary>
    Private Sub FixupTIPReport(ByVal previousValue As TIPReport)
        ' With no report assigned there is no ID to copy, so TIPReportID keeps whatever value it
        ' already had.
        If (Not (Me.TIPReport) Is Nothing) Then
            ' The write is skipped when the IDs already match, so re-linking the same record
            ' leaves TIPReportID untouched.
            If ((Not Object.Equals(Me.TIPReportID, Me.TIPReport.ID))) Then
                Me.TIPReportID = Me.TIPReport.ID
            End If
        End If
    End Sub

    ''' <summary>
    ''' Normalizes every field in place. Nothing becomes an empty string, surrounding spaces are
    ''' removed, two flags get defaults, and the amount, the months and the counts are reformatted.
    ''' Pad, WriteCSV, ReadTXT, WriteTXT and Save all depend on it.
    ''' </summary>
    Private Sub Trim()
        ' Coalescing with String.Empty before calling Trim means a Nothing field never throws
        ' here, and every field handled this way leaves as a non-null string.
        Me.AgencyCode = If(Me.AgencyCode, String.Empty).Trim
        Me.FiscalYear = If(Me.FiscalYear, String.Empty).Trim
        Me.WICID = If(Me.WICID, String.Empty).Trim
        Me.NewVendor = If(Me.NewVendor, String.Empty).Trim
        Me.Training = If(Me.Training, String.Empty).Trim
        ' Training is never left blank. An empty value defaults to "N", and RiskDesignation below
        ' follows the same rule.
        If String.IsNullOrEmpty(Me.Training) Then Me.Training = "N"
        Me.TypeOfVendor = If(Me.TypeOfVendor, String.Empty).Trim
        Me.RiskDesignation = If(Me.RiskDesignation, String.Empty).Trim
        If String.IsNullOrEmpty(Me.RiskDesignation) Then Me.RiskDesignation = "N"
        ' Only spaces are stripped, so a value read from text as "0001234" stays "0001234" in
        ' memory.
        Me.FNSNumber = If(Me.FNSNumber, String.Empty).Trim
        Me.VendorName = If(Me.VendorName, String.Empty).Trim
        Me.StreetNumber = If(Me.StreetNumber, String.Empty).Trim
        Me.StreetName = If(Me.StreetName, String.Empty).Trim
        Me.AdditionalAddress = If(Me.AdditionalAddress, String.Empty).Trim
        Me.City = If(Me.City, String.Empty).Trim
        Me.State = If(Me.State, String.Empty).Trim
        Me.Zip = If(Me.Zip, String.Empty).Trim
        Me.ZipPlusFour = If(Me.ZipPlusFour, String.Empty).Trim
        ' Trimming first means an all-space amount, such as the fifteen spaces of a blank text
        ' column, counts as empty and receives the "0.00" default.
        Me.AnnualWICRedemption = If(Me.AnnualWICRedemption, String.Empty).Trim
        ' An empty amount becomes "0.00" so CDec has something to parse and the field never writes
        ' as blank.
        If String.IsNullOrEmpty(Me.AnnualWICRedemption) Then Me.AnnualWICRedemption = "0.00"
        ' Catch blocks are empty, so a failed conversion never stops normalization of the
        ' remaining fields.
        Try
            ' Formats to two decimals, so "1234.5" becomes "1234.50". CDec uses the current
            ' culture. If the text does not parse, the error is swallowed and the trimmed text is
            ' kept as is, so Pad zero-fills whatever was there.
            Me.AnnualWICRedemption = CDec(Me.AnnualWICRedemption).ToString("0.00")
        Catch
        End Try


        ' Trimmed before the empty check, so "  " read from a text record is treated as missing
        ' and defaulted.
        Me.RedemptionMonths = If(Me.RedemptionMonths, String.Empty).Trim
        ' Empty becomes "00", which CDec then reformats to "0". Pad turns it back into "00".
        If String.IsNullOrEmpty(Me.RedemptionMonths) Then Me.RedemptionMonths = "00"
        Try
            ' The "0" format gives a whole number with no leading zeros: "05" becomes "5" and "12"
            ' stays "12". Fractions are rounded, so "5.6" becomes "6".
            Me.RedemptionMonths = CDec(Me.RedemptionMonths).ToString("0")
        Catch
        End Try
        ' Indicator flags are only trimmed. An empty flag stays empty in memory and Pad later
        ' writes it as one space.
        Me.RedemptionIndicatorA = If(Me.RedemptionIndicatorA, String.Empty).Trim
        Me.RedemptionIndicatorB = If(Me.RedemptionIndicatorB, String.Empty).Trim
        Me.RedemptionIndicatorC = If(Me.RedemptionIndicatorC, String.Empty).Trim
        Me.RedemptionIndicatorD = If(Me.RedemptionIndicatorD, String.Empty).Trim
        Me.VolumeIndicatorE = If(Me.VolumeIndicatorE, String.Empty).Trim
        Me.VolumeIndicatorF = If(Me.VolumeIndicatorF, String.Empty).Trim
        Me.VolumeIndicatorG = If(Me.VolumeIndicatorG, String.Empty).Trim
        Me.VolumeIndicatorH = If(Me.VolumeIndicatorH, String.Empty).Trim
        Me.VolumeIndicatorI = If(Me.VolumeIndicatorI, String.Empty).Trim
        Me.VolumeIndicatorJ = If(Me.VolumeIndicatorJ, String.Empty).Trim
        Me.VolumeIndicatorK = If(Me.VolumeIndicatorK, String.Empty).Trim
        Me.ParticipantIndicatorL = If(Me.ParticipantIndicatorL, String.Empty).Trim
        Me.ParticipantIndicatorM = If(Me.ParticipantIndicatorM, String.Empty).Trim
        Me.ParticipantIndicatorN = If(Me.ParticipantIndicatorN, String.Empty).Trim
        Me.ParticipantIndicatorO = If(Me.ParticipantIndicatorO, String.Empty).Trim
        Me.ParticipantIndicatorP = If(Me.ParticipantIndicatorP, String.Empty).Trim
        Me.OtherIndicatorQ = If(Me.OtherIndicatorQ, String.Empty).Trim
        Me.OtherIndicatorR = If(Me.OtherIndicatorR, String.Empty).Trim
        Me.OtherIndicatorS = If(Me.OtherIndicatorS, String.Empty).Trim
        Me.OtherIndicatorT = If(Me.OtherIndicatorT, String.Empty).Trim
        Me.OtherIndicatorU = If(Me.OtherIndicatorU, String.Empty).Trim
        Me.OtherIndicatorV = If(Me.OtherIndicatorV, String.Empty).Trim
        Me.OtherIndicatorW = If(Me.OtherIndicatorW, String.Empty).Trim
        Me.OtherIndicatorX = If(Me.OtherIndicatorX, String.Empty).Trim

        ' Trimming before the IsNumeric check lets " 7" count as numeric and keep its value "7".
        Me.NumberOfRoutineMonitoringVisits = If(Me.NumberOfRoutineMonitoringVisits, String.Empty).Trim
        ' Blank, non-numeric, "0" and "00" all become Nothing, so Pad writes two spaces for them
        ' instead of a zero count.
        If Not String.IsNullOrWhiteSpace(Me.NumberOfRoutineMonitoringVisits) AndAlso IsNumeric(Me.NumberOfRoutineMonitoringVisits) Then
            ' Only the exact strings "0" and "00" are blanked. "000" is kept, and Pad's
            ' two-character cut then writes it as "00".
            Me.NumberOfRoutineMonitoringVisits = If(Me.NumberOfRoutineMonitoringVisits <> "0" AndAlso Me.NumberOfRoutineMonitoringVisits <> "00", Me.NumberOfRoutineMonitoringVisits, Nothing)
        Else
            Me.NumberOfRoutineMonitoringVisits = Nothing
        End If


        ' One-character flags with no default; empty stays empty.
        Me.ComplianceInvestigations = If(Me.ComplianceInvestigations, String.Empty).Trim
        Me.InvestigationsNotByState = If(Me.InvestigationsNotByState, String.Empty).Trim

        Me.NumberOfRoutineMonitoringVisits = If(Me.NumberOfRoutineMonitoringVisits, String.Empty).Trim
        ' Same rule as the monitoring visits: blank, non-numeric, "0" or "00" becomes Nothing and
        ' is padded to spaces.
        If Not String.IsNullOrWhiteSpace(Me.NumberOfComplianceBuys) AndAlso IsNumeric(Me.NumberOfComplianceBuys) Then
            ' A numeric value other than "0" or "00" is kept unchanged, so "3" stays "3" until Pad
            ' zero-fills it to "03".
            Me.NumberOfComplianceBuys = If(Me.NumberOfComplianceBuys <> "0" AndAlso Me.NumberOfComplianceBuys <> "00", Me.NumberOfComplianceBuys, Nothing)
        Else
            Me.NumberOfComplianceBuys = Nothing
        End If

        ' Same rule again: a zero, blank or non-numeric audit count becomes Nothing.
        If Not String.IsNullOrWhiteSpace(Me.NumberOfInventoryAudits) AndAlso IsNumeric(Me.NumberOfInventoryAudits) Then
            ' Same check applied to the audit count. A value such as "abc" fails IsNumeric and is
            ' cleared to Nothing.
            Me.NumberOfInventoryAudits = If(Me.NumberOfInventoryAudits <> "0" AndAlso Me.NumberOfInventoryAudits <> "00", Me.NumberOfInventoryAudits, Nothing)
        Else
            Me.NumberOfInventoryAudits = Nothing
        End If

        ' The reason flags are only trimmed; no value is defaulted or checked.
        Me.ReasonForSanctionsT = If(Me.ReasonForSanctionsT, String.Empty).Trim
        Me.ReasonForSanctionsA = If(Me.ReasonForSanctionsA, String.Empty).Trim
        Me.ReasonForSanctionsI = If(Me.ReasonForSanctionsI, String.Empty).Trim
        Me.ReasonForSanctionsO = If(Me.ReasonForSanctionsO, String.Empty).Trim
        Me.ReasonForSanctionsR = If(Me.ReasonForSanctionsR, String.Empty).Trim
        Me.ReasonForSanctionsF = If(Me.ReasonForSanctionsF, String.Empty).Trim
        Me.ReasonForSanctionsC = If(Me.ReasonForSanctionsC, String.Empty).Trim
        Me.ReasonForSanctionsU = If(Me.ReasonForSanctionsU, String.Empty).Trim
        Me.ReasonForSanctionsFSP = If(Me.ReasonForSanctionsFSP, String.Empty).Trim

        ' The sanction type flags follow the same plain trim rule.
        Me.TypeOfSanctionD = If(Me.TypeOfSanctionD, String.Empty).Trim
        Me.TypeOfSanctionC = If(Me.TypeOfSanctionC, String.Empty).Trim
        Me.TypeOfSanctionF = If(Me.TypeOfSanctionF, String.Empty).Trim
        Me.TypeOfSanctionS = If(Me.TypeOfSanctionS, String.Empty).Trim
        Me.TypeOfSanctionNorW = If(Me.TypeOfSanctionNorW, String.Empty).Trim
        ' Plain trims with no defaults.
        Me.AdministrativeReview = If(Me.AdministrativeReview, String.Empty).Trim
        Me.VendorAgreement = If(Me.VendorAgreement, String.Empty).Trim
        ' Slashes are removed first, so a slashed value reduces to digits before the width rules
        ' apply.
        Me.DateReferredToFSP = If(Me.DateReferredToFSP, String.Empty).Trim.Replace("/", "")
        ' After the slashes are removed an empty value stays empty, and Pad writes it as eight
        ' spaces.
        If Not String.IsNullOrWhiteSpace(Me.DateReferredToFSP) Then
            ' Adds at most one leading zero: a 7-character value becomes 8 and an 8-character
            ' value is unchanged. A 6-character "123456" becomes "0123456", which Pad then fills
            ' with a trailing space to 8. A value longer than 8 loses its leftmost characters.
            Me.DateReferredToFSP = Right("0" & Me.DateReferredToFSP, 8)
        End If
        ' Turns the Nothing that ReadValue returns for a 281-character line into an empty string.
        Me.StateAgencyViolationV = If(Me.StateAgencyViolationV, String.Empty).Trim
    End Sub

    ''' <summary>
    ''' Trim runs first so widths apply to normalized values. Left drops anything past the width, so
    ''' a 60-character VendorName keeps its first 50. Right drops digits from the front, so a
    ''' 3-digit count keeps its last two.
    ''' </summary>
    Private Sub Pad()
        ' Without this call, padding would work on untrimmed values, and surrounding spaces would
        ' push real characters past the cut.
        Trim()
        ' Each Left(value & Space(n), n) appends n spaces and keeps the first n characters: "A"
        ' becomes "A ", "AL" stays "AL" and "ABC" becomes "AB".
        Me.AgencyCode = Left((Me.AgencyCode) & Space(2), 2)
        Me.FiscalYear = Left((Me.FiscalYear) & Space(4), 4)
        Me.WICID = Left((Me.WICID) & Space(12), 12)
        Me.NewVendor = Left((Me.NewVendor) & Space(1), 1)
        ' Training is already non-empty after Trim, so the appended "N" never reaches the result;
        ' the field becomes its own first character.
        Me.Training = Left((Me.Training) & "N", 1)
        Me.TypeOfVendor = Left((Me.TypeOfVendor) & Space(1), 1)
        ' RiskDesignation was also defaulted by Trim, so the appended space never shows and only
        ' the first character remains.
        Me.RiskDesignation = Left((Me.RiskDesignation) & Space(1), 1)
        ' The check decides between zero-filling and blanking, so an empty number is never written
        ' as "0000000".
        If Not String.IsNullOrWhiteSpace(Me.FNSNumber) Then
            ' Zero-fills to 7 characters: "1234" becomes "0001234". A value longer than 7 keeps
            ' its rightmost seven.
            Me.FNSNumber = Right(("0000000") & Me.FNSNumber, 7)
        Else
            ' Seven spaces keep the following VendorName starting at offset 29.
            Me.FNSNumber = Space(7)
        End If

        ' Left-aligned and space-filled: a 10-character name is followed by 40 spaces.
        Me.VendorName = Left((Me.VendorName) & Space(50), 50)
        Me.StreetNumber = Left((Me.StreetNumber) & Space(8), 8)
        Me.StreetName = Left((Me.StreetName) & Space(40), 40)
        Me.AdditionalAddress = Left((Me.AdditionalAddress) & Space(40), 40)
        Me.City = Left((Me.City) & Space(30), 30)
        Me.State = Left((Me.State) & Space(2), 2)
        ' Postal codes are treated as text and padded with trailing spaces, not leading zeros.
        Me.Zip = Left((Me.Zip) & Space(5), 5)
        Me.ZipPlusFour = Left((Me.ZipPlusFour) & Space(4), 4)
        ' Zero-fills to 15 characters: "1234.50" becomes "000000001234.50". A value longer than 15
        ' loses its leftmost characters.
        Me.AnnualWICRedemption = Right(("000000000000000") & Me.AnnualWICRedemption, 15)
        ' Zero-fills to two digits: "5" becomes "05". "123" would become "23".
        Me.RedemptionMonths = Right(("00") & Me.RedemptionMonths, 2)
        ' An empty flag becomes a single space and "YES" becomes "Y", so each indicator takes
        ' exactly one column.
        Me.RedemptionIndicatorA = Left((Me.RedemptionIndicatorA) & Space(1), 1)
        Me.RedemptionIndicatorB = Left((Me.RedemptionIndicatorB) & Space(1), 1)
        Me.RedemptionIndicatorC = Left((Me.RedemptionIndicatorC) & Space(1), 1)
        Me.RedemptionIndicatorD = Left((Me.RedemptionIndicatorD) & Space(1), 1)
        Me.VolumeIndicatorE = Left((Me.VolumeIndicatorE) & Space(1), 1)
        Me.VolumeIndicatorF = Left((Me.VolumeIndicatorF) & Space(1), 1)
        Me.VolumeIndicatorG = Left((Me.VolumeIndicatorG) & Space(1), 1)
        Me.VolumeIndicatorH = Left((Me.VolumeIndicatorH) & Space(1), 1)
        Me.VolumeIndicatorI = Left((Me.VolumeIndicatorI) & Space(1), 1)
        Me.VolumeIndicatorJ = Left((Me.VolumeIndicatorJ) & Space(1), 1)
        Me.VolumeIndicatorK = Left((Me.VolumeIndicatorK) & Space(1), 1)
        Me.ParticipantIndicatorL = Left((Me.ParticipantIndicatorL) & Space(1), 1)
        Me.ParticipantIndicatorM = Left((Me.ParticipantIndicatorM) & Space(1), 1)
        Me.ParticipantIndicatorN = Left((Me.ParticipantIndicatorN) & Space(1), 1)
        Me.ParticipantIndicatorO = Left((Me.ParticipantIndicatorO) & Space(1), 1)
        Me.ParticipantIndicatorP = Left((Me.ParticipantIndicatorP) & Space(1), 1)
        Me.OtherIndicatorQ = Left((Me.OtherIndicatorQ) & Space(1), 1)
        Me.OtherIndicatorR = Left((Me.OtherIndicatorR) & Space(1), 1)
        Me.OtherIndicatorS = Left((Me.OtherIndicatorS) & Space(1), 1)
        Me.OtherIndicatorT = Left((Me.OtherIndicatorT) & Space(1), 1)
        Me.OtherIndicatorU = Left((Me.OtherIndicatorU) & Space(1), 1)
        Me.OtherIndicatorV = Left((Me.OtherIndicatorV) & Space(1), 1)
        Me.OtherIndicatorW = Left((Me.OtherIndicatorW) & Space(1), 1)
        Me.OtherIndicatorX = Left((Me.OtherIndicatorX) & Space(1), 1)


        ' A non-blank count is zero-filled to two digits, so "7" is written as "07". A count that
        ' Trim turned into Nothing is written as two spaces, not "00".
        If Not String.IsNullOrWhiteSpace(Me.NumberOfRoutineMonitoringVisits) Then
            ' Right keeps the last two characters of "00" plus the count: "7" gives "07" and "123"
            ' gives "23".
            Me.NumberOfRoutineMonitoringVisits = Right(("00") & Me.NumberOfRoutineMonitoringVisits, 2)
        Else
            ' Space(2) followed by an empty or Nothing count is two spaces, so the count column
            ' stays two characters wide.
            Me.NumberOfRoutineMonitoringVisits = Right((Space(2)) & Me.NumberOfRoutineMonitoringVisits, 2)
        End If
        ' Single-character flags between the counts, at offsets 251 and 252.
        Me.ComplianceInvestigations = Left((Me.ComplianceInvestigations) & Space(1), 1)
        Me.InvestigationsNotByState = Left((Me.InvestigationsNotByState) & Space(1), 1)

        If Not String.IsNullOrWhiteSpace(Me.NumberOfComplianceBuys) Then
            ' Zero-fills a kept count the same way: "4" gives "04".
            Me.NumberOfComplianceBuys = Right(("00") & Me.NumberOfComplianceBuys, 2)
        Else
            ' A blank buy count is written as two spaces.
            Me.NumberOfComplianceBuys = Right((Space(2)) & Me.NumberOfComplianceBuys, 2)
        End If

        If Not String.IsNullOrWhiteSpace(Me.NumberOfInventoryAudits) Then
            ' A kept audit count such as "9" is written as "09".
            Me.NumberOfInventoryAudits = Right(("00") & Me.NumberOfInventoryAudits, 2)
        Else
            ' A blank audit count is written as two spaces, keeping the reason flags at offset
            ' 257.
            Me.NumberOfInventoryAudits = Right((Space(2)) & Me.NumberOfInventoryAudits, 2)
        End If

        ' The reason flags each take one column; an empty flag becomes a space.
        Me.ReasonForSanctionsT = Left((Me.ReasonForSanctionsT) & Space(1), 1)
        Me.ReasonForSanctionsA = Left((Me.ReasonForSanctionsA) & Space(1), 1)
        Me.ReasonForSanctionsI = Left((Me.ReasonForSanctionsI) & Space(1), 1)
        Me.ReasonForSanctionsO = Left((Me.ReasonForSanctionsO) & Space(1), 1)
        Me.ReasonForSanctionsR = Left((Me.ReasonForSanctionsR) & Space(1), 1)
        Me.ReasonForSanctionsF = Left((Me.ReasonForSanctionsF) & Space(1), 1)
        Me.ReasonForSanctionsC = Left((Me.ReasonForSanctionsC) & Space(1), 1)
        Me.ReasonForSanctionsU = Left((Me.ReasonForSanctionsU) & Space(1), 1)
        Me.ReasonForSanctionsFSP = Left((Me.ReasonForSanctionsFSP) & Space(1), 1)

        ' The sanction type flags use the same one-character rule.
        Me.TypeOfSanctionD = Left((Me.TypeOfSanctionD) & Space(1), 1)
        Me.TypeOfSanctionC = Left((Me.TypeOfSanctionC) & Space(1), 1)
        Me.TypeOfSanctionF = Left((Me.TypeOfSanctionF) & Space(1), 1)
        Me.TypeOfSanctionS = Left((Me.TypeOfSanctionS) & Space(1), 1)
        Me.TypeOfSanctionNorW = Left((Me.TypeOfSanctionNorW) & Space(1), 1)
        Me.AdministrativeReview = Left((Me.AdministrativeReview) & Space(1), 1)
        Me.VendorAgreement = Left((Me.VendorAgreement) & Space(1), 1)

        ' Left-aligned, so an empty date becomes eight spaces and a seven-character "0123456"
        ' becomes "0123456" plus one space.
        Me.DateReferredToFSP = Left((Me.DateReferredToFSP) & Space(8), 8)
        ' The final column; an empty value is written as a single space so the record still
        ' measures 282.
        Me.StateAgencyViolationV = Left((Me.StateAgencyViolationV) & Space(1), 1)
    End Sub

    ''' <summary>
    ''' Convenience overload for callers holding a raw stream. The StreamWriter it creates uses the
    ''' default UTF-8 encoding.
    ''' </summary>
    Public Sub WriteCSV(ByVal s As Stream)
        ' Disposing the StreamWriter also closes the stream passed in, so s cannot be written to
        ' after this call.
        Using sw As New StreamWriter(s)
            ' Delegates to the writer overload, which holds all the column logic.
            WriteCSV(sw)
        End Using
    End Sub

    ''' <summary>
    ''' Trims first, so CSV values are unpadded: FNSNumber, for example, is not zero-filled here.
    ''' The 65 values must stay in the order of header column IDs 1 through 65. The last value ends
    ''' with a line break instead of a comma.
    ''' </summary>
    Public Sub WriteCSV(ByVal sw As StreamWriter)
        ' Trim changes the record's own fields. Nothing here pads them, so the record is left
        ' trimmed afterwards and needs no restore step.
        Trim()

        ' Each value is followed by a comma. Only the last call passes a line break instead, so
        ' the row stays one line.
        Tormevo.Framework.File.WriteCSVValue(sw, Me.AgencyCode, False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, Me.FiscalYear, False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, Me.WICID, False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, Me.NewVendor, False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, Me.Training, False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, Me.TypeOfVendor, False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, Me.RiskDesignation, False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, Me.FNSNumber, False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, Me.VendorName, False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, Me.StreetNumber, False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, Me.StreetName, False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, Me.AdditionalAddress, False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, Me.City, False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, Me.State, False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, Me.Zip, False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, Me.ZipPlusFour, False, ",")
        ' Written as normalized text such as "1234.50", without the zero-fill the text format
        ' uses.
        Tormevo.Framework.File.WriteCSVValue(sw, Me.AnnualWICRedemption, False, ",")
        ' Written as the bare whole number, for example "5" rather than "05".
        Tormevo.Framework.File.WriteCSVValue(sw, Me.RedemptionMonths, False, ",")

        ' Indicators A through X follow in declaration order, matching header IDs 19 to 42.
        Tormevo.Framework.File.WriteCSVValue(sw, Me.RedemptionIndicatorA, False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, Me.RedemptionIndicatorB, False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, Me.RedemptionIndicatorC, False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, Me.RedemptionIndicatorD, False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, Me.VolumeIndicatorE, False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, Me.VolumeIndicatorF, False, ",")

        Tormevo.Framework.File.WriteCSVValue(sw, Me.VolumeIndicatorG, False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, Me.VolumeIndicatorH, False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, Me.VolumeIndicatorI, False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, Me.VolumeIndicatorJ, False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, Me.VolumeIndicatorK, False, ",")

        Tormevo.Framework.File.WriteCSVValue(sw, Me.ParticipantIndicatorL, False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, Me.ParticipantIndicatorM, False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, Me.ParticipantIndicatorN, False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, Me.ParticipantIndicatorO, False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, Me.ParticipantIndicatorP, False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, Me.OtherIndicatorQ, False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, Me.OtherIndicatorR, False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, Me.OtherIndicatorS, False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, Me.OtherIndicatorT, False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, Me.OtherIndicatorU, False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, Me.OtherIndicatorV, False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, Me.OtherIndicatorW, False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, Me.OtherIndicatorX, False, ",")

        ' Counts are written as Trim left them. A zero or blank count produces an empty cell, not
        ' "0".
        Tormevo.Framework.File.WriteCSVValue(sw, Me.NumberOfRoutineMonitoringVisits, False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, Me.ComplianceInvestigations, False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, Me.InvestigationsNotByState, False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, Me.NumberOfComplianceBuys, False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, Me.NumberOfInventoryAudits, False, ",")

        Tormevo.Framework.File.WriteCSVValue(sw, Me.ReasonForSanctionsT, False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, Me.ReasonForSanctionsA, False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, Me.ReasonForSanctionsI, False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, Me.ReasonForSanctionsO, False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, Me.ReasonForSanctionsR, False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, Me.ReasonForSanctionsF, False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, Me.ReasonForSanctionsC, False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, Me.ReasonForSanctionsU, False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, Me.ReasonForSanctionsFSP, False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, Me.TypeOfSanctionD, False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, Me.TypeOfSanctionC, False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, Me.TypeOfSanctionF, False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, Me.TypeOfSanctionS, False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, Me.TypeOfSanctionNorW, False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, Me.AdministrativeReview, False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, Me.VendorAgreement, False, ",")
        ' Written without slashes, as Trim left it, for example "01022023".
        Tormevo.Framework.File.WriteCSVValue(sw, Me.DateReferredToFSP, False, ",")
        ' Ends the row with Environment.NewLine, which depends on the platform, while WriteTXT
        ' always ends a record with CRLF.
        Tormevo.Framework.File.WriteCSVValue(sw, Me.StateAgencyViolationV, False, System.Environment.NewLine)
    End Sub

    ''' <summary>
    ''' Looks up each header by column ID 1 to 65 to line up with WriteCSV. A missing ID gives an
    ''' empty header cell, because Nothing concatenated with "" is "".
    ''' </summary>
    Public Shared Sub WriteCSVHeader(ByVal sw As StreamWriter)
        ' Fetched once. Each of the following lookups scans this collection for one ID, so header
        ' order comes from the IDs, not from the collection's order.
        Dim reportColumns = TIPReport.GetTipReportColumns(True, New Integer() {})


        ' Header ID 1 labels AgencyCode, the first value WriteCSV emits. Each following ID labels
        ' the next value in the same order.
        Tormevo.Framework.File.WriteCSVValue(sw, reportColumns.Where(Function(c) c.ID = 1).Select(Function(c) c.Name).FirstOrDefault() & "", False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, reportColumns.Where(Function(c) c.ID = 2).Select(Function(c) c.Name).FirstOrDefault() & "", False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, reportColumns.Where(Function(c) c.ID = 3).Select(Function(c) c.Name).FirstOrDefault() & "", False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, reportColumns.Where(Function(c) c.ID = 4).Select(Function(c) c.Name).FirstOrDefault() & "", False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, reportColumns.Where(Function(c) c.ID = 5).Select(Function(c) c.Name).FirstOrDefault() & "", False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, reportColumns.Where(Function(c) c.ID = 6).Select(Function(c) c.Name).FirstOrDefault() & "", False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, reportColumns.Where(Function(c) c.ID = 7).Select(Function(c) c.Name).FirstOrDefault() & "", False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, reportColumns.Where(Function(c) c.ID = 8).Select(Function(c) c.Name).FirstOrDefault() & "", False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, reportColumns.Where(Function(c) c.ID = 9).Select(Function(c) c.Name).FirstOrDefault() & "", False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, reportColumns.Where(Function(c) c.ID = 10).Select(Function(c) c.Name).FirstOrDefault() & "", False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, reportColumns.Where(Function(c) c.ID = 11).Select(Function(c) c.Name).FirstOrDefault() & "", False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, reportColumns.Where(Function(c) c.ID = 12).Select(Function(c) c.Name).FirstOrDefault() & "", False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, reportColumns.Where(Function(c) c.ID = 13).Select(Function(c) c.Name).FirstOrDefault() & "", False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, reportColumns.Where(Function(c) c.ID = 14).Select(Function(c) c.Name).FirstOrDefault() & "", False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, reportColumns.Where(Function(c) c.ID = 15).Select(Function(c) c.Name).FirstOrDefault() & "", False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, reportColumns.Where(Function(c) c.ID = 16).Select(Function(c) c.Name).FirstOrDefault() & "", False, ",")
        ' ID 17 labels AnnualWICRedemption, and ID 18 RedemptionMonths.
        Tormevo.Framework.File.WriteCSVValue(sw, reportColumns.Where(Function(c) c.ID = 17).Select(Function(c) c.Name).FirstOrDefault() & "", False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, reportColumns.Where(Function(c) c.ID = 18).Select(Function(c) c.Name).FirstOrDefault() & "", False, ",")
        ' IDs 19 through 42 label the 24 indicators A through X.
        Tormevo.Framework.File.WriteCSVValue(sw, reportColumns.Where(Function(c) c.ID = 19).Select(Function(c) c.Name).FirstOrDefault() & "", False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, reportColumns.Where(Function(c) c.ID = 20).Select(Function(c) c.Name).FirstOrDefault() & "", False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, reportColumns.Where(Function(c) c.ID = 21).Select(Function(c) c.Name).FirstOrDefault() & "", False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, reportColumns.Where(Function(c) c.ID = 22).Select(Function(c) c.Name).FirstOrDefault() & "", False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, reportColumns.Where(Function(c) c.ID = 23).Select(Function(c) c.Name).FirstOrDefault() & "", False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, reportColumns.Where(Function(c) c.ID = 24).Select(Function(c) c.Name).FirstOrDefault() & "", False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, reportColumns.Where(Function(c) c.ID = 25).Select(Function(c) c.Name).FirstOrDefault() & "", False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, reportColumns.Where(Function(c) c.ID = 26).Select(Function(c) c.Name).FirstOrDefault() & "", False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, reportColumns.Where(Function(c) c.ID = 27).Select(Function(c) c.Name).FirstOrDefault() & "", False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, reportColumns.Where(Function(c) c.ID = 28).Select(Function(c) c.Name).FirstOrDefault() & "", False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, reportColumns.Where(Function(c) c.ID = 29).Select(Function(c) c.Name).FirstOrDefault() & "", False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, reportColumns.Where(Function(c) c.ID = 30).Select(Function(c) c.Name).FirstOrDefault() & "", False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, reportColumns.Where(Function(c) c.ID = 31).Select(Function(c) c.Name).FirstOrDefault() & "", False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, reportColumns.Where(Function(c) c.ID = 32).Select(Function(c) c.Name).FirstOrDefault() & "", False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, reportColumns.Where(Function(c) c.ID = 33).Select(Function(c) c.Name).FirstOrDefault() & "", False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, reportColumns.Where(Function(c) c.ID = 34).Select(Function(c) c.Name).FirstOrDefault() & "", False, ",")

        Tormevo.Framework.File.WriteCSVValue(sw, reportColumns.Where(Function(c) c.ID = 35).Select(Function(c) c.Name).FirstOrDefault() & "", False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, reportColumns.Where(Function(c) c.ID = 36).Select(Function(c) c.Name).FirstOrDefault() & "", False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, reportColumns.Where(Function(c) c.ID = 37).Select(Function(c) c.Name).FirstOrDefault() & "", False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, reportColumns.Where(Function(c) c.ID = 38).Select(Function(c) c.Name).FirstOrDefault() & "", False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, reportColumns.Where(Function(c) c.ID = 39).Select(Function(c) c.Name).FirstOrDefault() & "", False, ",")

        Tormevo.Framework.File.WriteCSVValue(sw, reportColumns.Where(Function(c) c.ID = 40).Select(Function(c) c.Name).FirstOrDefault() & "", False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, reportColumns.Where(Function(c) c.ID = 41).Select(Function(c) c.Name).FirstOrDefault() & "", False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, reportColumns.Where(Function(c) c.ID = 42).Select(Function(c) c.Name).FirstOrDefault() & "", False, ",")
        ' ID 43 labels the monitoring visit count. IDs 44 to 47 label the two investigation flags
        ' and the buy and audit counts.
        Tormevo.Framework.File.WriteCSVValue(sw, reportColumns.Where(Function(c) c.ID = 43).Select(Function(c) c.Name).FirstOrDefault() & "", False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, reportColumns.Where(Function(c) c.ID = 44).Select(Function(c) c.Name).FirstOrDefault() & "", False, ",")

        Tormevo.Framework.File.WriteCSVValue(sw, reportColumns.Where(Function(c) c.ID = 45).Select(Function(c) c.Name).FirstOrDefault() & "", False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, reportColumns.Where(Function(c) c.ID = 46).Select(Function(c) c.Name).FirstOrDefault() & "", False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, reportColumns.Where(Function(c) c.ID = 47).Select(Function(c) c.Name).FirstOrDefault() & "", False, ",")
        ' IDs 48 through 56 label the nine reason-for-sanction flags.
        Tormevo.Framework.File.WriteCSVValue(sw, reportColumns.Where(Function(c) c.ID = 48).Select(Function(c) c.Name).FirstOrDefault() & "", False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, reportColumns.Where(Function(c) c.ID = 49).Select(Function(c) c.Name).FirstOrDefault() & "", False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, reportColumns.Where(Function(c) c.ID = 50).Select(Function(c) c.Name).FirstOrDefault() & "", False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, reportColumns.Where(Function(c) c.ID = 51).Select(Function(c) c.Name).FirstOrDefault() & "", False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, reportColumns.Where(Function(c) c.ID = 52).Select(Function(c) c.Name).FirstOrDefault() & "", False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, reportColumns.Where(Function(c) c.ID = 53).Select(Function(c) c.Name).FirstOrDefault() & "", False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, reportColumns.Where(Function(c) c.ID = 54).Select(Function(c) c.Name).FirstOrDefault() & "", False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, reportColumns.Where(Function(c) c.ID = 55).Select(Function(c) c.Name).FirstOrDefault() & "", False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, reportColumns.Where(Function(c) c.ID = 56).Select(Function(c) c.Name).FirstOrDefault() & "", False, ",")
        ' IDs 57 through 61 label the five sanction type flags.
        Tormevo.Framework.File.WriteCSVValue(sw, reportColumns.Where(Function(c) c.ID = 57).Select(Function(c) c.Name).FirstOrDefault() & "", False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, reportColumns.Where(Function(c) c.ID = 58).Select(Function(c) c.Name).FirstOrDefault() & "", False, ",")

        Tormevo.Framework.File.WriteCSVValue(sw, reportColumns.Where(Function(c) c.ID = 59).Select(Function(c) c.Name).FirstOrDefault() & "", False, ",")

        Tormevo.Framework.File.WriteCSVValue(sw, reportColumns.Where(Function(c) c.ID = 60).Select(Function(c) c.Name).FirstOrDefault() & "", False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, reportColumns.Where(Function(c) c.ID = 61).Select(Function(c) c.Name).FirstOrDefault() & "", False, ",")
        ' IDs 62 and 63 label AdministrativeReview and VendorAgreement.
        Tormevo.Framework.File.WriteCSVValue(sw, reportColumns.Where(Function(c) c.ID = 62).Select(Function(c) c.Name).FirstOrDefault() & "", False, ",")
        Tormevo.Framework.File.WriteCSVValue(sw, reportColumns.Where(Function(c) c.ID = 63).Select(Function(c) c.Name).FirstOrDefault() & "", False, ",")
        ' ID 64 labels DateReferredToFSP.
        Tormevo.Framework.File.WriteCSVValue(sw, reportColumns.Where(Function(c) c.ID = 64).Select(Function(c) c.Name).FirstOrDefault() & "", False, ",")
        ' ID 65 labels StateAgencyViolationV and ends the header row with a line break, as the
        ' data rows do.
        Tormevo.Framework.File.WriteCSVValue(sw, reportColumns.Where(Function(c) c.ID = 65).Select(Function(c) c.Name).FirstOrDefault() & "", False, System.Environment.NewLine)
    End Sub

    ''' <summary>
    ''' Returns Nothing when the line is empty or startIndex is at or past its end. It clamps a
    ''' field that runs past the end, so a 250-character line read at 249 for 2 yields one character
    ''' instead of throwing.
    ''' </summary>
    Private Shared Function ReadValue(ByVal Line As String, ByVal startIndex As Integer, ByVal Length As Integer) As String
        ' Stays Nothing for every case the checks below reject.
        Dim ret As String = Nothing
        ' An empty or Nothing line yields Nothing for every field.
        If Not String.IsNullOrEmpty(Line) Then
            ' Reading past the end is not an error. On a 281-character line, offset 281 returns
            ' Nothing.
            If startIndex < Line.Length Then

                ' Clamps only when the field overruns. On a 281-character line, offset 273 with
                ' length 8 ends exactly at 281 and needs no clamp.
                If startIndex + Length > Line.Length Then
                    Length = Line.Length - startIndex
                End If

                ' Spaces are kept here; ReadTXT's Finally block later trims them away.
                ret = Line.Substring(startIndex, Length)
            End If
        End If

        Return ret
    End Function

    ''' <summary>
    ''' Reads exactly one line from the reader into this record. Each call moves the reader forward
    ''' by one record, which is how ReadTXTFile walks the file.
    ''' </summary>
    Public Sub ReadTXT(ByVal sr As StreamReader)
        Try
            ' ReadLine returns Nothing at the end of the stream, and the length check that follows
            ' rejects that case.
            Dim line As String = sr.ReadLine()
            ' 282 is the full record width: the field widths add up to 282, ending with the
            ' one-character StateAgencyViolationV at offset 281. A 281-character line is also
            ' accepted without that last field; ReadValue then returns Nothing for it and Trim
            ' turns it into an empty string. ReadLine strips the line ending, so it does not count
            ' toward the length.
            If String.IsNullOrEmpty(line) OrElse line.Length.IsNotIn(281, 282) Then Throw New InvalidDataException("RecordLength")
            ' Each start offset is the previous start plus its width. For example, WICID at 6
            ' equals 2 plus 4.
            Me.AgencyCode = ReadValue(line, 0, 2)
            Me.FiscalYear = ReadValue(line, 2, 4)
            Me.WICID = ReadValue(line, 6, 12)
            Me.NewVendor = ReadValue(line, 18, 1)
            Me.Training = ReadValue(line, 19, 1)
            Me.TypeOfVendor = ReadValue(line, 20, 1)
            Me.RiskDesignation = ReadValue(line, 21, 1)
            ' Offset 22 follows the four one-character flags at 18 to 21.
            Me.FNSNumber = ReadValue(line, 22, 7)
            ' 29 is 22 plus FNSNumber's width of 7.
            Me.VendorName = ReadValue(line, 29, 50)
            Me.StreetNumber = ReadValue(line, 79, 8)
            Me.StreetName = ReadValue(line, 87, 40)
            Me.AdditionalAddress = ReadValue(line, 127, 40)
            Me.City = ReadValue(line, 167, 30)
            Me.State = ReadValue(line, 197, 2)
            Me.Zip = ReadValue(line, 199, 5)
            Me.ZipPlusFour = ReadValue(line, 204, 4)
            ' 208 is 204 plus ZipPlusFour's width of 4. The fifteen-character amount ends at 222.
            Me.AnnualWICRedemption = ReadValue(line, 208, 15)
            Me.RedemptionMonths = ReadValue(line, 223, 2)
            ' Indicators A through X are read one character each from 225 to 248.
            Me.RedemptionIndicatorA = ReadValue(line, 225, 1)
            Me.RedemptionIndicatorB = ReadValue(line, 226, 1)
            Me.RedemptionIndicatorC = ReadValue(line, 227, 1)
            Me.RedemptionIndicatorD = ReadValue(line, 228, 1)
            Me.VolumeIndicatorE = ReadValue(line, 229, 1)
            Me.VolumeIndicatorF = ReadValue(line, 230, 1)
            Me.VolumeIndicatorG = ReadValue(line, 231, 1)
            Me.VolumeIndicatorH = ReadValue(line, 232, 1)
            Me.VolumeIndicatorI = ReadValue(line, 233, 1)
            Me.VolumeIndicatorJ = ReadValue(line, 234, 1)
            Me.VolumeIndicatorK = ReadValue(line, 235, 1)
            Me.ParticipantIndicatorL = ReadValue(line, 236, 1)
            Me.ParticipantIndicatorM = ReadValue(line, 237, 1)
            Me.ParticipantIndicatorN = ReadValue(line, 238, 1)
            Me.ParticipantIndicatorO = ReadValue(line, 239, 1)
            Me.ParticipantIndicatorP = ReadValue(line, 240, 1)
            Me.OtherIndicatorQ = ReadValue(line, 241, 1)
            Me.OtherIndicatorR = ReadValue(line, 242, 1)
            Me.OtherIndicatorS = ReadValue(line, 243, 1)
            Me.OtherIndicatorT = ReadValue(line, 244, 1)
            Me.OtherIndicatorU = ReadValue(line, 245, 1)
            Me.OtherIndicatorV = ReadValue(line, 246, 1)
            Me.OtherIndicatorW = ReadValue(line, 247, 1)
            Me.OtherIndicatorX = ReadValue(line, 248, 1)

            ' 249 follows the last indicator. The two-character count occupies 249 and 250.
            Me.NumberOfRoutineMonitoringVisits = ReadValue(line, 249, 2)
            Me.ComplianceInvestigations = ReadValue(line, 251, 1)
            Me.InvestigationsNotByState = ReadValue(line, 252, 1)
            Me.NumberOfComplianceBuys = ReadValue(line, 253, 2)
            Me.NumberOfInventoryAudits = ReadValue(line, 255, 2)

            Me.ReasonForSanctionsT = ReadValue(line, 257, 1)
            Me.ReasonForSanctionsA = ReadValue(line, 258, 1)
            Me.ReasonForSanctionsI = ReadValue(line, 259, 1)
            Me.ReasonForSanctionsO = ReadValue(line, 260, 1)
            Me.ReasonForSanctionsR = ReadValue(line, 261, 1)
            Me.ReasonForSanctionsF = ReadValue(line, 262, 1)
            Me.ReasonForSanctionsC = ReadValue(line, 263, 1)
            Me.ReasonForSanctionsU = ReadValue(line, 264, 1)
            Me.ReasonForSanctionsFSP = ReadValue(line, 265, 1)

            Me.TypeOfSanctionD = ReadValue(line, 266, 1)
            Me.TypeOfSanctionC = ReadValue(line, 267, 1)
            Me.TypeOfSanctionF = ReadValue(line, 268, 1)
            Me.TypeOfSanctionS = ReadValue(line, 269, 1)
            Me.TypeOfSanctionNorW = ReadValue(line, 270, 1)
            Me.AdministrativeReview = ReadValue(line, 271, 1)
            Me.VendorAgreement = ReadValue(line, 272, 1)
            ' Covers offsets 273 to 280, which a 281-character line still holds in full.
            Me.DateReferredToFSP = ReadValue(line, 273, 8)
            ' Nothing when the line is 281 characters long.
            Me.StateAgencyViolationV = ReadValue(line, 281, 1)
        Finally
            ' Runs even when the length check throws, so a rejected record still leaves every
            ' field normalized, and the exception still propagates. Pad cuts each field to its
            ' width and zero-fills the numeric ones, then Trim strips spaces again. Leading zeros
            ' survive in FNSNumber and the counts, but AnnualWICRedemption and RedemptionMonths
            ' are re-parsed: "000000001234.50" becomes "1234.50" and "05" becomes "5".
            Pad()
            ' A second Trim is needed because Pad leaves fields padded. Without it the in-memory
            ' record would keep trailing spaces and zero-fills.
            Trim()
        End Try

    End Sub

    ''' <summary>
    ''' Writes one record of exactly 282 characters plus CRLF. The write order and widths here must
    ''' match the offsets in ReadTXT, or records will not read back.
    ''' </summary>
    Public Sub WriteTXT(ByVal sw As StreamWriter)
        Try
            ' Pad makes every field a non-null string of its fixed width, so no field can shift
            ' the later offsets. Blank counts become two spaces and a blank FNSNumber becomes
            ' seven spaces.
            Pad()
            ' Fields are written back to back with no separators, in the same order as the offsets
            ' ReadTXT uses, starting with AgencyCode at 0.
            sw.Write(Me.AgencyCode)
            sw.Write(Me.FiscalYear)
            sw.Write(Me.WICID)
            sw.Write(Me.NewVendor)
            sw.Write(Me.Training)
            sw.Write(Me.TypeOfVendor)
            sw.Write(Me.RiskDesignation)
            ' The zero-filled or blank seven characters occupy offsets 22 to 28.
            sw.Write(Me.FNSNumber)
            sw.Write(Me.VendorName)
            sw.Write(Me.StreetNumber)
            sw.Write(Me.StreetName)
            sw.Write(Me.AdditionalAddress)
            sw.Write(Me.City)
            sw.Write(Me.State)
            sw.Write(Me.Zip)
            sw.Write(Me.ZipPlusFour)
            ' The fifteen-character amount starts at 208, for example "000000001234.50".
            sw.Write(Me.AnnualWICRedemption)
            sw.Write(Me.RedemptionMonths)
            sw.Write(Me.RedemptionIndicatorA)
            sw.Write(Me.RedemptionIndicatorB)
            sw.Write(Me.RedemptionIndicatorC)
            sw.Write(Me.RedemptionIndicatorD)
            sw.Write(Me.VolumeIndicatorE)
            sw.Write(Me.VolumeIndicatorF)
            sw.Write(Me.VolumeIndicatorG)
            sw.Write(Me.VolumeIndicatorH)
            sw.Write(Me.VolumeIndicatorI)
            sw.Write(Me.VolumeIndicatorJ)
            sw.Write(Me.VolumeIndicatorK)
            sw.Write(Me.ParticipantIndicatorL)
            sw.Write(Me.ParticipantIndicatorM)
            sw.Write(Me.ParticipantIndicatorN)
            sw.Write(Me.ParticipantIndicatorO)
            sw.Write(Me.ParticipantIndicatorP)
            sw.Write(Me.OtherIndicatorQ)
            sw.Write(Me.OtherIndicatorR)
            sw.Write(Me.OtherIndicatorS)
            sw.Write(Me.OtherIndicatorT)
            sw.Write(Me.OtherIndicatorU)
            sw.Write(Me.OtherIndicatorV)
            sw.Write(Me.OtherIndicatorW)
            sw.Write(Me.OtherIndicatorX)
            ' The counts are either zero-filled or two spaces, so the flags that follow stay
            ' aligned.
            sw.Write(Me.NumberOfRoutineMonitoringVisits)
            sw.Write(Me.ComplianceInvestigations)
            sw.Write(Me.InvestigationsNotByState)
            sw.Write(Me.NumberOfComplianceBuys)
            sw.Write(Me.NumberOfInventoryAudits)
            sw.Write(Me.ReasonForSanctionsT)
            sw.Write(Me.ReasonForSanctionsA)
            sw.Write(Me.ReasonForSanctionsI)
            sw.Write(Me.ReasonForSanctionsO)
            sw.Write(Me.ReasonForSanctionsR)
            sw.Write(Me.ReasonForSanctionsF)
            sw.Write(Me.ReasonForSanctionsC)
            sw.Write(Me.ReasonForSanctionsU)
            sw.Write(Me.ReasonForSanctionsFSP)
            sw.Write(Me.TypeOfSanctionD)
            sw.Write(Me.TypeOfSanctionC)
            sw.Write(Me.TypeOfSanctionF)
            sw.Write(Me.TypeOfSanctionS)
            sw.Write(Me.TypeOfSanctionNorW)
            sw.Write(Me.AdministrativeReview)
            sw.Write(Me.VendorAgreement)
            ' Eight characters at 273; the final one-character field follows at 281.
            sw.Write(Me.DateReferredToFSP)
            sw.Write(Me.StateAgencyViolationV)
            ' Each record always ends with CRLF, whatever the platform.
            sw.Write(vbCrLf)
        Finally
            ' Restores the trimmed in-memory values after writing, even when the write fails, so
            ' callers never see padded fields.
            Trim()
        End Try

    End Sub

    ''' <summary>
    ''' Passes the fiscal year, report ID and agency code straight to the vendor data service and
    ''' returns its Boolean result unchanged.
    ''' </summary>
    Public Shared Function CreateTIPReportDetials(ByVal FiscalYear As String, ByVal TIPReportID As Integer, ByVal AgencyCode As String) As Boolean
        ' The data service is obtained from the factory on each call; nothing is cached in this
        ' class.
        Return DataServicesFactory.GetVendorDataservice.CreateTIPReportDetails(FiscalYear, TIPReportID, AgencyCode)
    End Function


    ''' <summary>
    ''' Returns the data service's list as it is. CreateCSVFile and CreateTXTFile both treat a
    ''' Nothing result as having no rows.
    ''' </summary>
    Public Shared Function GetTIPReportDetails(ByVal TIPReportID As Integer) As List(Of TIPReportDetail)
        Return DataServicesFactory.GetVendorDataservice.GetTIPReportDetails(TIPReportID)
    End Function

    ''' <summary>
    ''' Returns the data service's Boolean for deleting the details of the given report.
    ''' </summary>
    Public Shared Function DeleteTipReportDetails(ByVal TIPReportID As Integer) As Boolean
        Return DataServicesFactory.GetVendorDataservice.DeleteTIPReportDetails(TIPReportID)
    End Function

    ''' <summary>
    ''' Pads before saving so stored values have the fixed widths. The Finally restores trimmed
    ''' values whether the save succeeds, returns False or throws.
    ''' </summary>
    Public Function Save() As Boolean
        ' Try/Finally with no Catch: a failure in the service still propagates, but only after the
        ' record has been trimmed back.
        Try
            ' Pad changes this instance in place, so the service receives the fixed-width values.
            Pad()
            ' The Finally block runs after this return value is computed, so the trimmed values
            ' are restored before the caller sees the result.
            Return DataServicesFactory.GetVendorDataservice.SaveTipReportDetail(Me)
        Finally
            Trim()
        End Try

    End Function

    ''' <summary>
    ''' FileMode.Create replaces any existing file. The header row is written even when there are no
    ''' details, so an empty report still produces a one-line file.
    ''' </summary>
    Public Shared Sub CreateCSVFile(ByVal TipReportID As Integer, ByVal FileName As String)
        ' Details are fetched before the file is opened, so a failing fetch leaves any existing
        ' file untouched.
        Dim tipReportDetailList = TIPReportDetail.GetTIPReportDetails(TipReportID)

        'Lets start writing the file
        Using fs As New FileStream(FileName, FileMode.Create, FileAccess.Write)
            ' The writer uses the default UTF-8 encoding. Disposing it also closes the file
            ' stream, which the outer Using then disposes again.
            Using sw As New StreamWriter(fs)
                ' The header is written before any row, whether or not details exist.
                WriteCSVHeader(sw)

                ' A Nothing list is skipped, so only the header is written.
                If Not tipReportDetailList Is Nothing Then
                    tipReportDetailList.ForEach(
                    Sub(m)
                        ' Each WriteCSV call trims that detail in place before writing its row.
                        m.WriteCSV(sw)
                    End Sub)
                End If

                ' Flushes buffered rows before the writers are disposed; disposing would also
                ' flush them.
                sw.Flush()
            End Using
        End Using
    End Sub
    ''' <summary>
    ''' Opens an existing file for reading only, parses it into details by property name, and checks
    ''' each one against the expected fiscal year and agency. Any validation failure throws and
    ''' returns nothing.
    ''' </summary>
    Public Shared Function ReadCSVFile(ByVal FileName As String, ByVal FiscalYear As String, ByVal AgencyCode As String) As List(Of TIPReportDetail)

        ' FileMode.Open throws if the file does not exist. The stream is closed when the Using
        ' block ends, including on the return below.
        Using fs As New FileStream(FileName, FileMode.Open, FileAccess.Read)
            ' These names must match the property names, in the same order WriteCSV writes its
            ' columns.
            Dim detailsList = Tormevo.Framework.File.ReadListFromCSVFile(Of TIPReportDetail)(fs, "AgencyCode", "FiscalYear", "WICID", "NewVendor", "Training", "TypeOfVendor", "RiskDesignation",
                                                                  "FNSNumber", "VendorName", "StreetNumber", "StreetName", "AdditionalAddress",
                                                                  "City", "State", "Zip", "ZipPlusFour", "AnnualWICRedemption", "RedemptionMonths",
                                                                  "RedemptionIndicatorA", "RedemptionIndicatorB", "RedemptionIndicatorC",
                                                                  "RedemptionIndicatorD", "VolumeIndicatorE", "VolumeIndicatorF", "VolumeIndicatorG", "VolumeIndicatorH",
                                                                  "VolumeIndicatorI", "VolumeIndicatorJ", "VolumeIndicatorK", "ParticipantIndicatorL",
                                                                  "ParticipantIndicatorM", "ParticipantIndicatorN", "ParticipantIndicatorO", "ParticipantIndicatorP",
                                                                  "OtherIndicatorQ", "OtherIndicatorR", "OtherIndicatorS", "OtherIndicatorT", "OtherIndicatorU",
                                                                  "OtherIndicatorV", "OtherIndicatorW", "OtherIndicatorX", "NumberOfRoutineMonitoringVisits",
                                                                  "ComplianceInvestigations", "InvestigationsNotByState",
                                                                  "NumberOfComplianceBuys", "NumberOfInventoryAudits", "ReasonForSanctionsT", "ReasonForSanctionsA", "ReasonForSanctionsI", "ReasonForSanctionsO", "ReasonForSanctionsR",
                                                                  "ReasonForSanctionsF", "ReasonForSanctionsC", "ReasonForSanctionsU", "ReasonForsanctionsFSP", "TypeOfSanctionD", "TypeOfSanctionC",
                                                                  "TypeOfSanctionF", "TypeOfSanctionS", "TypeOfSanctionNorW", "AdministrativeReview", "VendorAgreement", "DateReferredToFSP", "StateAgencyViolationV")
            ' Validation runs after the whole file is parsed. The first record with another agency
            ' or fiscal year throws, and nothing is returned.
            detailsList.ForEach(
                    Sub(m)
                        ' Validate compares the parsed values as they are, without calling Trim
                        ' first.
                        m.Validate(FiscalYear, AgencyCode)
                    End Sub)
            ' The list is returned from inside the Using block. The stream is closed as control
            ' leaves the block.
            Return detailsList

        End Using
    End Function

    ''' <summary>
    ''' No header row in the fixed-width file. With no details the file is created empty.
    ''' </summary>
    Public Shared Sub CreateTXTFile(ByVal TipReportID As Integer, ByVal FileName As String)
        ' Fetched before the file is created, so a failed fetch does not truncate an existing
        ' file.
        Dim tipReportDetailList = TIPReportDetail.GetTIPReportDetails(TipReportID)

        'Lets start writing the file
        Using fs As New FileStream(FileName, FileMode.Create, FileAccess.Write)
            ' Default UTF-8 writer over the new file. Each record adds exactly 282 characters plus
            ' CRLF.
            Using sw As New StreamWriter(fs)

                ' A Nothing list leaves an empty file.
                If Not tipReportDetailList Is Nothing Then
                    tipReportDetailList.ForEach(
                    Sub(m)
                        ' WriteTXT pads, writes and then trims each detail, so the list's records
                        ' end up trimmed.
                        m.WriteTXT(sw)
                    End Sub)
                End If

                ' Pushes the buffered records out before disposal closes the file.
                sw.Flush()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Reads the fixed-width file one line per record, checks each record's agency and fiscal year,
    ''' and returns the full list or throws on the first bad record.
    ''' </summary>
    Public Shared Function ReadTXTFile(ByVal FileName As String, ByVal FiscalYear As String, ByVal AgencyCode As String) As List(Of TIPReportDetail)
        ' Filled only after each record passes validation; on any exception it is never returned.
        Dim detailList As New List(Of TIPReportDetail)

        ' Opens the file read-only. FileMode.Open throws if the file is missing.
        Using fs As New FileStream(FileName, FileMode.Open, FileAccess.Read)
            ' Disposing the reader also closes the file stream.
            Using sr As New StreamReader(fs)
                ' EndOfStream is checked before each ReadLine, so a final CRLF ends the loop
                ' without an extra empty record, while an empty line in the middle is rejected by
                ' ReadTXT.
                While Not sr.EndOfStream
                    ' Each record gets a new instance, so fields never carry over from the
                    ' previous line.
                    Dim line As New TIPReportDetail
                    ' ReadTXT throws on a record of the wrong length, and Validate throws on a
                    ' different agency or fiscal year. Either one aborts the whole read, and no
                    ' partial list is returned.
                    line.ReadTXT(sr)
                    ' The record has already been trimmed by ReadTXT, so a padded code such as "AB
                    ' " cannot reach this comparison.
                    line.Validate(FiscalYear, AgencyCode)
                    ' Added only after both checks pass.
                    detailList.Add(line)
                End While
            End Using

        End Using
        ' Returned after both streams are closed; the list may be empty for an empty file.
        Return detailList
    End Function

    ''' <summary>
    ''' Compares with &lt;&gt; against this record's values after reading, so the FiscalYear and
    ''' AgencyCode arguments must be trimmed to match. The first mismatch throws
    ''' InvalidDataException naming the field.
    ''' </summary>
    Private Sub Validate(ByVal FiscalYear As String, ByVal AgencyCode As String)
        ' A Nothing argument compares equal to an empty code here, because the VB string operators
        ' treat Nothing as an empty string.
        If Me.AgencyCode <> AgencyCode Then Throw New InvalidDataException("AgencyCode")
        ' Checked only after AgencyCode passes, so a record wrong in both fields reports
        ' AgencyCode.
        If Me.FiscalYear <> FiscalYear Then Throw New InvalidDataException("FiscalYear")
    End Sub
End Class
