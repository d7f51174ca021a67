Imports System.Runtime.Serialization
Imports Tormevo.Model.Lookup

Partial Public Class VendorRiskAnalysisSetting
    Inherits ModelBase

    ''' <summary>
    ''' Fills the code, name and tooltip of each of the 35 indicators, keyed by calculation IDs
    ''' 1 through 35. Each ID is bound to one fixed set of three properties, so renumbering a
    ''' calculation moves its values onto another indicator. An ID with no calculation leaves
    ''' its three properties as they were rather than clearing them. Calling this again on the
    ''' same instance therefore keeps earlier values for indicators whose calculation has since
    ''' gone.
    ''' </summary>
    Public Sub PopulateColumnFields(Optional RiskCodeFormat As String = Nothing)
        ' Both collections are read once here and then searched 35 times each. Neither may be
        ' Nothing, because LINQ's Where throws ArgumentNullException on a null source.
        Dim columns = Me.TipReportColumns
        ' Each lookup below is a linear scan that stops at its first match. Every block can
        ' therefore walk the whole calculation list and the whole column list once, so the total
        ' work grows with 35 times the size of both collections.
        Dim calulations = Me.TipReportColumnCalculations
        ' All 35 blocks share this variable. Each block assigns it from FirstOrDefault before
        ' testing it, and FirstOrDefault yields Nothing when no calculation has that ID. A block
        ' therefore never acts on the calculation found by the block before it.
        Dim calculation As TipReportColumnCalculation = Nothing
        ' The column lambdas capture this variable itself, not a copy of its value. Each query is
        ' run at once by FirstOrDefault in the same statement, so it sees the current value. A
        ' query stored and run later would see the ID left by the last block that ran.
        Dim tipReportColumnId As Integer = 0

        ' A missing or blank format falls back to "{0}", which passes the risk code through
        ' unchanged. The format is applied with String.Format and a single argument, so it may
        ' only use placeholder {0}. A "{1}" or an unbalanced brace throws FormatException at
        ' the first non-blank code. For example, format "[{0}]" with risk code "P3" gives
        ' "[P3]".
        RiskCodeFormat = If(String.IsNullOrWhiteSpace(RiskCodeFormat), "{0}", RiskCodeFormat)

        ' Only the first calculation with a given ID is used, and later duplicates are
        ' ignored. The same lookup-and-guard pattern repeats for every ID below.
        calculation = calulations.Where(Function(c) c.ID = 1).FirstOrDefault()

        ' When no calculation has ID 1, the column lookup is skipped as well. A report column on
        ' its own, with no calculation pointing at it, never produces a code for this indicator.
        If Not calculation Is Nothing Then
            ' A calculation with no column ID is matched as column 0, so it only gets a code
            ' if some report column really has ID 0. This variable is set again
            ' in every block before use, so no block can pick up the column of an earlier
            ' block.
            tipReportColumnId = calculation.ctTipReportColumnID.GetValueOrDefault(0)
            ' The first report column with a matching ID supplies the code. No match, or a
            ' RiskCode of Nothing, gives an empty string, which keeps the next line from
            ' formatting Nothing.
            Me.LowVarianceInPriceCode = If(columns.Where(Function(c) c.ID = tipReportColumnId).Select(Function(c) c.RiskCode).FirstOrDefault(), String.Empty)
            ' Codes made only of whitespace are reduced to empty rather than formatted, so
            ' format text such as brackets never appears without a code. For example, " "
            ' gives "" even with format "[{0}]".
            Me.LowVarianceInPriceCode = If(String.IsNullOrWhiteSpace(Me.LowVarianceInPriceCode), String.Empty, String.Format(RiskCodeFormat, Me.LowVarianceInPriceCode))
            ' Name and tooltip are copied as stored, including Nothing. They are set even when
            ' the code came out empty, so an indicator can have a name and no code.
            Me.LowVarianceInPriceName = calculation.Name
            Me.LowVarianceInPriceToolTip = calculation.ToolTipText
        End If

        ' The blocks for IDs 2 through 35 repeat the steps of ID 1 exactly, except for the
        ' fallback code of ID 26. A new indicator needs its own block with an unused ID and
        ' its own three properties.
        calculation = calulations.Where(Function(c) c.ID = 2).FirstOrDefault()

        ' Block 2 runs whether or not block 1 found its calculation. The blocks share nothing but
        ' the reused local variables, so any subset of IDs 1 to 35 may be present.
        If Not calculation Is Nothing Then
            ' Worked example: calculation 2 has ctTipReportColumnID 7, and column 7 has RiskCode
            ' "V2". With format "{0}" the code becomes "V2", and with format "[{0}]" it becomes
            ' "[V2]".
            tipReportColumnId = calculation.ctTipReportColumnID.GetValueOrDefault(0)
            Me.LowVarianceComparedToMaximumCode = If(columns.Where(Function(c) c.ID = tipReportColumnId).Select(Function(c) c.RiskCode).FirstOrDefault(), String.Empty)
            Me.LowVarianceComparedToMaximumCode = If(String.IsNullOrWhiteSpace(Me.LowVarianceComparedToMaximumCode), String.Empty, String.Format(RiskCodeFormat, Me.LowVarianceComparedToMaximumCode))
            Me.LowVarianceComparedToMaximumName = calculation.Name
            Me.LowVarianceComparedToMaximumToolTip = calculation.ToolTipText
        End If

        calculation = calulations.Where(Function(c) c.ID = 3).FirstOrDefault()

        If Not calculation Is Nothing Then
            tipReportColumnId = calculation.ctTipReportColumnID.GetValueOrDefault(0)
            ' If two report columns share the matched ID, the one earlier in the columns
            ' collection supplies the code, and the later one is never read.
            Me.HighPercentAtSamePriceCode = If(columns.Where(Function(c) c.ID = tipReportColumnId).Select(Function(c) c.RiskCode).FirstOrDefault(), String.Empty)
            Me.HighPercentAtSamePriceCode = If(String.IsNullOrWhiteSpace(Me.HighPercentAtSamePriceCode), String.Empty, String.Format(RiskCodeFormat, Me.HighPercentAtSamePriceCode))
            Me.HighPercentAtSamePriceName = calculation.Name
            Me.HighPercentAtSamePriceToolTip = calculation.ToolTipText
        End If

        calculation = calulations.Where(Function(c) c.ID = 4).FirstOrDefault()

        If Not calculation Is Nothing Then
            tipReportColumnId = calculation.ctTipReportColumnID.GetValueOrDefault(0)
            Me.HighVarianceInFormulaPriceCode = If(columns.Where(Function(c) c.ID = tipReportColumnId).Select(Function(c) c.RiskCode).FirstOrDefault(), String.Empty)
            ' Surrounding spaces are not trimmed. A RiskCode of " P4 " is not blank, so it is
            ' formatted as it stands, giving "[ P4 ]" with format "[{0}]".
            Me.HighVarianceInFormulaPriceCode = If(String.IsNullOrWhiteSpace(Me.HighVarianceInFormulaPriceCode), String.Empty, String.Format(RiskCodeFormat, Me.HighVarianceInFormulaPriceCode))
            Me.HighVarianceInFormulaPriceName = calculation.Name
            Me.HighVarianceInFormulaPriceToolTip = calculation.ToolTipText
        End If

        calculation = calulations.Where(Function(c) c.ID = 5).FirstOrDefault()

        If Not calculation Is Nothing Then
            ' Nothing checks that the column ID falls in any range. A negative or very large ID is
            ' simply compared, and when no column has that ID the code comes out empty.
            tipReportColumnId = calculation.ctTipReportColumnID.GetValueOrDefault(0)
            Me.HighAveragePriceInPeerGroupCode = If(columns.Where(Function(c) c.ID = tipReportColumnId).Select(Function(c) c.RiskCode).FirstOrDefault(), String.Empty)
            Me.HighAveragePriceInPeerGroupCode = If(String.IsNullOrWhiteSpace(Me.HighAveragePriceInPeerGroupCode), String.Empty, String.Format(RiskCodeFormat, Me.HighAveragePriceInPeerGroupCode))
            Me.HighAveragePriceInPeerGroupName = calculation.Name
            Me.HighAveragePriceInPeerGroupToolTip = calculation.ToolTipText
        End If

        calculation = calulations.Where(Function(c) c.ID = 6).FirstOrDefault()

        If Not calculation Is Nothing Then
            tipReportColumnId = calculation.ctTipReportColumnID.GetValueOrDefault(0)
            ' Several calculations may point at the same report column. Each one then receives the
            ' same RiskCode, so two indicators can show an identical code.
            Me.HighAveragePriceComparedToMARCode = If(columns.Where(Function(c) c.ID = tipReportColumnId).Select(Function(c) c.RiskCode).FirstOrDefault(), String.Empty)
            Me.HighAveragePriceComparedToMARCode = If(String.IsNullOrWhiteSpace(Me.HighAveragePriceComparedToMARCode), String.Empty, String.Format(RiskCodeFormat, Me.HighAveragePriceComparedToMARCode))
            Me.HighAveragePriceComparedToMARName = calculation.Name
            Me.HighAveragePriceComparedToMARToolTip = calculation.ToolTipText
        End If

        calculation = calulations.Where(Function(c) c.ID = 7).FirstOrDefault()

        If Not calculation Is Nothing Then
            tipReportColumnId = calculation.ctTipReportColumnID.GetValueOrDefault(0)
            Me.RedeemedPriceHigherThanListPriceCode = If(columns.Where(Function(c) c.ID = tipReportColumnId).Select(Function(c) c.RiskCode).FirstOrDefault(), String.Empty)
            ' To show literal braces around a code, the format must double them, as String.Format
            ' requires. For example, "{{{0}}}" turns "P7" into "{P7}".
            Me.RedeemedPriceHigherThanListPriceCode = If(String.IsNullOrWhiteSpace(Me.RedeemedPriceHigherThanListPriceCode), String.Empty, String.Format(RiskCodeFormat, Me.RedeemedPriceHigherThanListPriceCode))
            Me.RedeemedPriceHigherThanListPriceName = calculation.Name
            Me.RedeemedPriceHigherThanListPriceToolTip = calculation.ToolTipText
        End If

        calculation = calulations.Where(Function(c) c.ID = 8).FirstOrDefault()

        If Not calculation Is Nothing Then
            tipReportColumnId = calculation.ctTipReportColumnID.GetValueOrDefault(0)
            Me.HighPercentOfHighPricedchecksCode = If(columns.Where(Function(c) c.ID = tipReportColumnId).Select(Function(c) c.RiskCode).FirstOrDefault(), String.Empty)
            Me.HighPercentOfHighPricedchecksCode = If(String.IsNullOrWhiteSpace(Me.HighPercentOfHighPricedchecksCode), String.Empty, String.Format(RiskCodeFormat, Me.HighPercentOfHighPricedchecksCode))
            ' A Name of Nothing overwrites whatever name this indicator held before. A second call
            ' with a nameless calculation therefore clears a name set by an earlier call.
            Me.HighPercentOfHighPricedchecksName = calculation.Name
            Me.HighPercentOfHighPricedchecksToolTip = calculation.ToolTipText
        End If

        calculation = calulations.Where(Function(c) c.ID = 9).FirstOrDefault()

        If Not calculation Is Nothing Then
            tipReportColumnId = calculation.ctTipReportColumnID.GetValueOrDefault(0)
            ' Calling the method twice does not wrap a code twice. This line always rebuilds the
            ' value from the report column, replacing the formatted value from an earlier call
            ' before the next line reads it. So "[X]" stays "[X]" and never becomes "[[X]]".
            Me.HighVolumeOfWICBusinessCode = If(columns.Where(Function(c) c.ID = tipReportColumnId).Select(Function(c) c.RiskCode).FirstOrDefault(), String.Empty)
            Me.HighVolumeOfWICBusinessCode = If(String.IsNullOrWhiteSpace(Me.HighVolumeOfWICBusinessCode), String.Empty, String.Format(RiskCodeFormat, Me.HighVolumeOfWICBusinessCode))
            Me.HighVolumeOfWICBusinessName = calculation.Name
            Me.HighVolumeOfWICBusinessToolTip = calculation.ToolTipText
        End If

        calculation = calulations.Where(Function(c) c.ID = 10).FirstOrDefault()

        If Not calculation Is Nothing Then
            tipReportColumnId = calculation.ctTipReportColumnID.GetValueOrDefault(0)
            ' FirstOrDefault stops at the first column whose ID matches, even if its RiskCode is
            ' Nothing. A later column with the same ID and a real code is not consulted, and the
            ' result is empty.
            Me.LowVolumeOfWICBusinessCode = If(columns.Where(Function(c) c.ID = tipReportColumnId).Select(Function(c) c.RiskCode).FirstOrDefault(), String.Empty)
            Me.LowVolumeOfWICBusinessCode = If(String.IsNullOrWhiteSpace(Me.LowVolumeOfWICBusinessCode), String.Empty, String.Format(RiskCodeFormat, Me.LowVolumeOfWICBusinessCode))
            Me.LowVolumeOfWICBusinessName = calculation.Name
            Me.LowVolumeOfWICBusinessToolTip = calculation.ToolTipText
        End If

        calculation = calulations.Where(Function(c) c.ID = 11).FirstOrDefault()

        If Not calculation Is Nothing Then
            tipReportColumnId = calculation.ctTipReportColumnID.GetValueOrDefault(0)
            Me.VolumeOfWICBusinessCode = If(columns.Where(Function(c) c.ID = tipReportColumnId).Select(Function(c) c.RiskCode).FirstOrDefault(), String.Empty)
            ' If String.Format throws in this block or any other, the blocks above have already
            ' written their properties and the blocks below never run, so the instance is left
            ' partly updated.
            Me.VolumeOfWICBusinessCode = If(String.IsNullOrWhiteSpace(Me.VolumeOfWICBusinessCode), String.Empty, String.Format(RiskCodeFormat, Me.VolumeOfWICBusinessCode))
            Me.VolumeOfWICBusinessName = calculation.Name
            Me.VolumeOfWICBusinessToolTip = calculation.ToolTipText
        End If

        calculation = calulations.Where(Function(c) c.ID = 12).FirstOrDefault()

        If Not calculation Is Nothing Then
            ' The column is found only through ctTipReportColumnID, and the calculation's own ID
            ' plays no part in choosing it. Calculation 12 can point at column 3, for example.
            tipReportColumnId = calculation.ctTipReportColumnID.GetValueOrDefault(0)
            Me.InappropiateVolumeChangeCode = If(columns.Where(Function(c) c.ID = tipReportColumnId).Select(Function(c) c.RiskCode).FirstOrDefault(), String.Empty)
            Me.InappropiateVolumeChangeCode = If(String.IsNullOrWhiteSpace(Me.InappropiateVolumeChangeCode), String.Empty, String.Format(RiskCodeFormat, Me.InappropiateVolumeChangeCode))
            Me.InappropiateVolumeChangeName = calculation.Name
            Me.InappropiateVolumeChangeToolTip = calculation.ToolTipText
        End If

        calculation = calulations.Where(Function(c) c.ID = 13).FirstOrDefault()

        If Not calculation Is Nothing Then
            tipReportColumnId = calculation.ctTipReportColumnID.GetValueOrDefault(0)
            ' An empty RiskCode "" is not Nothing, so the If keeps it rather than substituting
            ' String.Empty. The next line then leaves it as "" because it is blank.
            Me.HighIncreaseInVolumeOverTimeCode = If(columns.Where(Function(c) c.ID = tipReportColumnId).Select(Function(c) c.RiskCode).FirstOrDefault(), String.Empty)
            Me.HighIncreaseInVolumeOverTimeCode = If(String.IsNullOrWhiteSpace(Me.HighIncreaseInVolumeOverTimeCode), String.Empty, String.Format(RiskCodeFormat, Me.HighIncreaseInVolumeOverTimeCode))
            Me.HighIncreaseInVolumeOverTimeName = calculation.Name
            Me.HighIncreaseInVolumeOverTimeToolTip = calculation.ToolTipText
        End If

        calculation = calulations.Where(Function(c) c.ID = 14).FirstOrDefault()

        If Not calculation Is Nothing Then
            tipReportColumnId = calculation.ctTipReportColumnID.GetValueOrDefault(0)
            Me.HighPercentOfGeographicAreaWICBusinessCode = If(columns.Where(Function(c) c.ID = tipReportColumnId).Select(Function(c) c.RiskCode).FirstOrDefault(), String.Empty)
            ' A format item with alignment, such as "{0,5}", pads the code, so "P14" becomes "
            ' P14". A format specifier such as "{0:N2}" has no effect, because the argument is a
            ' string.
            Me.HighPercentOfGeographicAreaWICBusinessCode = If(String.IsNullOrWhiteSpace(Me.HighPercentOfGeographicAreaWICBusinessCode), String.Empty, String.Format(RiskCodeFormat, Me.HighPercentOfGeographicAreaWICBusinessCode))
            Me.HighPercentOfGeographicAreaWICBusinessName = calculation.Name
            Me.HighPercentOfGeographicAreaWICBusinessToolTip = calculation.ToolTipText
        End If

        calculation = calulations.Where(Function(c) c.ID = 15).FirstOrDefault()

        If Not calculation Is Nothing Then
            tipReportColumnId = calculation.ctTipReportColumnID.GetValueOrDefault(0)
            Me.HighWICToTotalSalesRatioCode = If(columns.Where(Function(c) c.ID = tipReportColumnId).Select(Function(c) c.RiskCode).FirstOrDefault(), String.Empty)
            ' A format that omits {0}, such as "X", is accepted, because String.Format ignores
            ' unused arguments. Every non-blank code then becomes "X", while blank codes stay
            ' empty.
            Me.HighWICToTotalSalesRatioCode = If(String.IsNullOrWhiteSpace(Me.HighWICToTotalSalesRatioCode), String.Empty, String.Format(RiskCodeFormat, Me.HighWICToTotalSalesRatioCode))
            Me.HighWICToTotalSalesRatioName = calculation.Name
            Me.HighWICToTotalSalesRatioToolTip = calculation.ToolTipText
        End If

        calculation = calulations.Where(Function(c) c.ID = 16).FirstOrDefault()

        If Not calculation Is Nothing Then
            tipReportColumnId = calculation.ctTipReportColumnID.GetValueOrDefault(0)
            Me.HighWICToSNAPRatioCode = If(columns.Where(Function(c) c.ID = tipReportColumnId).Select(Function(c) c.RiskCode).FirstOrDefault(), String.Empty)
            ' Tabs and line breaks also count as whitespace, so a RiskCode made of a single tab
            ' gives "" rather than a formatted tab.
            Me.HighWICToSNAPRatioCode = If(String.IsNullOrWhiteSpace(Me.HighWICToSNAPRatioCode), String.Empty, String.Format(RiskCodeFormat, Me.HighWICToSNAPRatioCode))
            Me.HighWICToSNAPRatioName = calculation.Name
            Me.HighWICToSNAPRatioToolTip = calculation.ToolTipText
        End If

        calculation = calulations.Where(Function(c) c.ID = 17).FirstOrDefault()

        If Not calculation Is Nothing Then
            tipReportColumnId = calculation.ctTipReportColumnID.GetValueOrDefault(0)
            ' Calculations with an ID outside 1 through 35 are never read by this method and
            ' change no property.
            Me.HighWICPlusSNAPToTotalSalesRatioCode = If(columns.Where(Function(c) c.ID = tipReportColumnId).Select(Function(c) c.RiskCode).FirstOrDefault(), String.Empty)
            Me.HighWICPlusSNAPToTotalSalesRatioCode = If(String.IsNullOrWhiteSpace(Me.HighWICPlusSNAPToTotalSalesRatioCode), String.Empty, String.Format(RiskCodeFormat, Me.HighWICPlusSNAPToTotalSalesRatioCode))
            Me.HighWICPlusSNAPToTotalSalesRatioName = calculation.Name
            Me.HighWICPlusSNAPToTotalSalesRatioToolTip = calculation.ToolTipText
        End If

        calculation = calulations.Where(Function(c) c.ID = 18).FirstOrDefault()

        If Not calculation Is Nothing Then
            tipReportColumnId = calculation.ctTipReportColumnID.GetValueOrDefault(0)
            ' The RiskCode is passed as an argument, not as format text. A code containing braces,
            ' such as "{x}", is therefore output literally and cannot cause a FormatException.
            Me.MultipleParticipantComplaintsCode = If(columns.Where(Function(c) c.ID = tipReportColumnId).Select(Function(c) c.RiskCode).FirstOrDefault(), String.Empty)
            Me.MultipleParticipantComplaintsCode = If(String.IsNullOrWhiteSpace(Me.MultipleParticipantComplaintsCode), String.Empty, String.Format(RiskCodeFormat, Me.MultipleParticipantComplaintsCode))
            Me.MultipleParticipantComplaintsName = calculation.Name
            Me.MultipleParticipantComplaintsToolTip = calculation.ToolTipText
        End If

        calculation = calulations.Where(Function(c) c.ID = 19).FirstOrDefault()

        If Not calculation Is Nothing Then
            tipReportColumnId = calculation.ctTipReportColumnID.GetValueOrDefault(0)
            Me.CountOfSalesOutsideServiceAreaCode = If(columns.Where(Function(c) c.ID = tipReportColumnId).Select(Function(c) c.RiskCode).FirstOrDefault(), String.Empty)
            ' RiskCodeFormat here is the method's own copy of the argument, because the parameter
            ' is passed by value. Replacing it with "{0}" at the top leaves the caller's variable
            ' holding its Nothing or blank value.
            Me.CountOfSalesOutsideServiceAreaCode = If(String.IsNullOrWhiteSpace(Me.CountOfSalesOutsideServiceAreaCode), String.Empty, String.Format(RiskCodeFormat, Me.CountOfSalesOutsideServiceAreaCode))
            Me.CountOfSalesOutsideServiceAreaName = calculation.Name
            Me.CountOfSalesOutsideServiceAreaToolTip = calculation.ToolTipText
        End If

        calculation = calulations.Where(Function(c) c.ID = 20).FirstOrDefault()

        If Not calculation Is Nothing Then
            tipReportColumnId = calculation.ctTipReportColumnID.GetValueOrDefault(0)
            Me.TotalSalesOutsideServiceAreaCode = If(columns.Where(Function(c) c.ID = tipReportColumnId).Select(Function(c) c.RiskCode).FirstOrDefault(), String.Empty)
            ' Worked example: column 20 has RiskCode "S", calculation 20 points at it, and the
            ' format is "<{0}>". The code becomes "<S>".
            Me.TotalSalesOutsideServiceAreaCode = If(String.IsNullOrWhiteSpace(Me.TotalSalesOutsideServiceAreaCode), String.Empty, String.Format(RiskCodeFormat, Me.TotalSalesOutsideServiceAreaCode))
            Me.TotalSalesOutsideServiceAreaName = calculation.Name
            Me.TotalSalesOutsideServiceAreaToolTip = calculation.ToolTipText
        End If

        calculation = calulations.Where(Function(c) c.ID = 21).FirstOrDefault()

        If Not calculation Is Nothing Then
            tipReportColumnId = calculation.ctTipReportColumnID.GetValueOrDefault(0)
            Me.HighHealthRiskRedemptionCode = If(columns.Where(Function(c) c.ID = tipReportColumnId).Select(Function(c) c.RiskCode).FirstOrDefault(), String.Empty)
            ' A blank format argument, whether "" or "   ", was already replaced with "{0}" at the
            ' top, so this line never formats with an empty format string.
            Me.HighHealthRiskRedemptionCode = If(String.IsNullOrWhiteSpace(Me.HighHealthRiskRedemptionCode), String.Empty, String.Format(RiskCodeFormat, Me.HighHealthRiskRedemptionCode))
            Me.HighHealthRiskRedemptionName = calculation.Name
            Me.HighHealthRiskRedemptionToolTip = calculation.ToolTipText
        End If

        calculation = calulations.Where(Function(c) c.ID = 22).FirstOrDefault()

        If Not calculation Is Nothing Then
            tipReportColumnId = calculation.ctTipReportColumnID.GetValueOrDefault(0)
            Me.ConsecutiveCheckNumbersCode = If(columns.Where(Function(c) c.ID = tipReportColumnId).Select(Function(c) c.RiskCode).FirstOrDefault(), String.Empty)
            Me.ConsecutiveCheckNumbersCode = If(String.IsNullOrWhiteSpace(Me.ConsecutiveCheckNumbersCode), String.Empty, String.Format(RiskCodeFormat, Me.ConsecutiveCheckNumbersCode))
            ' Name is taken from the calculation and never from the report column, so renaming a
            ' column changes no indicator name here.
            Me.ConsecutiveCheckNumbersName = calculation.Name
            Me.ConsecutiveCheckNumbersToolTip = calculation.ToolTipText
        End If

        calculation = calulations.Where(Function(c) c.ID = 23).FirstOrDefault()

        If Not calculation Is Nothing Then
            tipReportColumnId = calculation.ctTipReportColumnID.GetValueOrDefault(0)
            Me.HighPercentOfManualFoodInstrumentsCode = If(columns.Where(Function(c) c.ID = tipReportColumnId).Select(Function(c) c.RiskCode).FirstOrDefault(), String.Empty)
            Me.HighPercentOfManualFoodInstrumentsCode = If(String.IsNullOrWhiteSpace(Me.HighPercentOfManualFoodInstrumentsCode), String.Empty, String.Format(RiskCodeFormat, Me.HighPercentOfManualFoodInstrumentsCode))
            Me.HighPercentOfManualFoodInstrumentsName = calculation.Name
            ' Name and ToolTipText are copied independently, so either one can be Nothing while
            ' the other has text.
            Me.HighPercentOfManualFoodInstrumentsToolTip = calculation.ToolTipText
        End If

        calculation = calulations.Where(Function(c) c.ID = 24).FirstOrDefault()

        If Not calculation Is Nothing Then
            tipReportColumnId = calculation.ctTipReportColumnID.GetValueOrDefault(0)
            Me.ExcessiveNumberOfCheckErrorsCode = If(columns.Where(Function(c) c.ID = tipReportColumnId).Select(Function(c) c.RiskCode).FirstOrDefault(), String.Empty)
            Me.ExcessiveNumberOfCheckErrorsCode = If(String.IsNullOrWhiteSpace(Me.ExcessiveNumberOfCheckErrorsCode), String.Empty, String.Format(RiskCodeFormat, Me.ExcessiveNumberOfCheckErrorsCode))
            Me.ExcessiveNumberOfCheckErrorsName = calculation.Name
            Me.ExcessiveNumberOfCheckErrorsToolTip = calculation.ToolTipText
        End If

        calculation = calulations.Where(Function(c) c.ID = 25).FirstOrDefault()

        If Not calculation Is Nothing Then
            tipReportColumnId = calculation.ctTipReportColumnID.GetValueOrDefault(0)
            ' Each block looks up its own column independently. If calculations 24 and 25 are both
            ' present but only the column for 25 exists, ID 24 gets "" and ID 25 gets its
            ' formatted code.
            Me.VendorWithSanctionsCode = If(columns.Where(Function(c) c.ID = tipReportColumnId).Select(Function(c) c.RiskCode).FirstOrDefault(), String.Empty)
            Me.VendorWithSanctionsCode = If(String.IsNullOrWhiteSpace(Me.VendorWithSanctionsCode), String.Empty, String.Format(RiskCodeFormat, Me.VendorWithSanctionsCode))
            Me.VendorWithSanctionsName = calculation.Name
            Me.VendorWithSanctionsToolTip = calculation.ToolTipText
        End If

        calculation = calulations.Where(Function(c) c.ID = 26).FirstOrDefault()

        If Not calculation Is Nothing Then
            tipReportColumnId = calculation.ctTipReportColumnID.GetValueOrDefault(0)
            ' Unlike every other indicator, a missing column or a RiskCode of Nothing falls
            ' back to "R&U" here instead of empty. This code is therefore non-empty and
            ' formatted even when no report column is configured, for example "[R&U]" with
            ' format "[{0}]". A column whose RiskCode is an empty or whitespace string still
            ' ends up empty on the next line, because the fallback only replaces Nothing.
            Me.RecordedInvestigationsCode = If(columns.Where(Function(c) c.ID = tipReportColumnId).Select(Function(c) c.RiskCode).FirstOrDefault(), "R&U")
            ' The "R&U" fallback passes through the same format as a real code, so changing
            ' the format changes this default as well.
            Me.RecordedInvestigationsCode = If(String.IsNullOrWhiteSpace(Me.RecordedInvestigationsCode), String.Empty, String.Format(RiskCodeFormat, Me.RecordedInvestigationsCode))
            Me.RecordedInvestigationsName = calculation.Name
            Me.RecordedInvestigationsToolTip = calculation.ToolTipText
        End If

        calculation = calulations.Where(Function(c) c.ID = 27).FirstOrDefault()

        If Not calculation Is Nothing Then
            tipReportColumnId = calculation.ctTipReportColumnID.GetValueOrDefault(0)
            ' Unlike ID 26 just above, a missing column here gives "" rather than a default. With
            ' format "[{0}]", calculation 27 without a column shows nothing, while calculation 26
            ' shows "[R&U]".
            Me.AssociationsWithKnownViolatorsCode = If(columns.Where(Function(c) c.ID = tipReportColumnId).Select(Function(c) c.RiskCode).FirstOrDefault(), String.Empty)
            Me.AssociationsWithKnownViolatorsCode = If(String.IsNullOrWhiteSpace(Me.AssociationsWithKnownViolatorsCode), String.Empty, String.Format(RiskCodeFormat, Me.AssociationsWithKnownViolatorsCode))
            Me.AssociationsWithKnownViolatorsName = calculation.Name
            Me.AssociationsWithKnownViolatorsToolTip = calculation.ToolTipText
        End If

        calculation = calulations.Where(Function(c) c.ID = 28).FirstOrDefault()

        If Not calculation Is Nothing Then
            tipReportColumnId = calculation.ctTipReportColumnID.GetValueOrDefault(0)
            Me.OwnershipsWithKnownViolatorsCode = If(columns.Where(Function(c) c.ID = tipReportColumnId).Select(Function(c) c.RiskCode).FirstOrDefault(), String.Empty)
            ' A RiskCode such as "0" or "-" is not blank and is formatted like any other code.
            ' Only whitespace and Nothing are suppressed.
            Me.OwnershipsWithKnownViolatorsCode = If(String.IsNullOrWhiteSpace(Me.OwnershipsWithKnownViolatorsCode), String.Empty, String.Format(RiskCodeFormat, Me.OwnershipsWithKnownViolatorsCode))
            Me.OwnershipsWithKnownViolatorsName = calculation.Name
            Me.OwnershipsWithKnownViolatorsToolTip = calculation.ToolTipText
        End If

        calculation = calulations.Where(Function(c) c.ID = 29).FirstOrDefault()

        If Not calculation Is Nothing Then
            tipReportColumnId = calculation.ctTipReportColumnID.GetValueOrDefault(0)
            Me.OccurencesWithInsufficientInventoryCode = If(columns.Where(Function(c) c.ID = tipReportColumnId).Select(Function(c) c.RiskCode).FirstOrDefault(), String.Empty)
            ' Codes are not checked against the format text. A code that already contains it, such
            ' as "[P]" with format "[{0}]", becomes "[[P]]".
            Me.OccurencesWithInsufficientInventoryCode = If(String.IsNullOrWhiteSpace(Me.OccurencesWithInsufficientInventoryCode), String.Empty, String.Format(RiskCodeFormat, Me.OccurencesWithInsufficientInventoryCode))
            Me.OccurencesWithInsufficientInventoryName = calculation.Name
            Me.OccurencesWithInsufficientInventoryToolTip = calculation.ToolTipText
        End If

        calculation = calulations.Where(Function(c) c.ID = 30).FirstOrDefault()

        If Not calculation Is Nothing Then
            tipReportColumnId = calculation.ctTipReportColumnID.GetValueOrDefault(0)
            Me.NewVendorCode = If(columns.Where(Function(c) c.ID = tipReportColumnId).Select(Function(c) c.RiskCode).FirstOrDefault(), String.Empty)
            ' NewVendorCode ends empty in three cases: no linked column, a RiskCode of Nothing, or
            ' a whitespace-only RiskCode. In all three cases the format text is not applied.
            Me.NewVendorCode = If(String.IsNullOrWhiteSpace(Me.NewVendorCode), String.Empty, String.Format(RiskCodeFormat, Me.NewVendorCode))
            Me.NewVendorName = calculation.Name
            Me.NewVendorToolTip = calculation.ToolTipText
        End If

        calculation = calulations.Where(Function(c) c.ID = 31).FirstOrDefault()

        If Not calculation Is Nothing Then
            tipReportColumnId = calculation.ctTipReportColumnID.GetValueOrDefault(0)
            Me.RandomlySelectedCode = If(columns.Where(Function(c) c.ID = tipReportColumnId).Select(Function(c) c.RiskCode).FirstOrDefault(), String.Empty)
            ' String.Format uses the current culture, but with a string argument and no format
            ' specifier the culture does not change the result.
            Me.RandomlySelectedCode = If(String.IsNullOrWhiteSpace(Me.RandomlySelectedCode), String.Empty, String.Format(RiskCodeFormat, Me.RandomlySelectedCode))
            Me.RandomlySelectedName = calculation.Name
            Me.RandomlySelectedToolTip = calculation.ToolTipText
        End If

        calculation = calulations.Where(Function(c) c.ID = 32).FirstOrDefault()

        If Not calculation Is Nothing Then
            tipReportColumnId = calculation.ctTipReportColumnID.GetValueOrDefault(0)
            Me.MonitoringVisitIssuesCode = If(columns.Where(Function(c) c.ID = tipReportColumnId).Select(Function(c) c.RiskCode).FirstOrDefault(), String.Empty)
            Me.MonitoringVisitIssuesCode = If(String.IsNullOrWhiteSpace(Me.MonitoringVisitIssuesCode), String.Empty, String.Format(RiskCodeFormat, Me.MonitoringVisitIssuesCode))
            Me.MonitoringVisitIssuesName = calculation.Name
            Me.MonitoringVisitIssuesToolTip = calculation.ToolTipText
        End If

        calculation = calulations.Where(Function(c) c.ID = 33).FirstOrDefault()

        If Not calculation Is Nothing Then
            tipReportColumnId = calculation.ctTipReportColumnID.GetValueOrDefault(0)
            Me.HighShelfPricesInPeerGroupCode = If(columns.Where(Function(c) c.ID = tipReportColumnId).Select(Function(c) c.RiskCode).FirstOrDefault(), String.Empty)
            ' Worked example: column 15 has RiskCode "H33", calculation 33 points at column 15,
            ' and the format is "{0}*". The code becomes "H33*".
            Me.HighShelfPricesInPeerGroupCode = If(String.IsNullOrWhiteSpace(Me.HighShelfPricesInPeerGroupCode), String.Empty, String.Format(RiskCodeFormat, Me.HighShelfPricesInPeerGroupCode))
            Me.HighShelfPricesInPeerGroupName = calculation.Name
            Me.HighShelfPricesInPeerGroupToolTip = calculation.ToolTipText
        End If

        calculation = calulations.Where(Function(c) c.ID = 34).FirstOrDefault()

        If Not calculation Is Nothing Then
            tipReportColumnId = calculation.ctTipReportColumnID.GetValueOrDefault(0)
            Me.MissedTrainingCode = If(columns.Where(Function(c) c.ID = tipReportColumnId).Select(Function(c) c.RiskCode).FirstOrDefault(), String.Empty)
            Me.MissedTrainingCode = If(String.IsNullOrWhiteSpace(Me.MissedTrainingCode), String.Empty, String.Format(RiskCodeFormat, Me.MissedTrainingCode))
            Me.MissedTrainingName = calculation.Name
            ' Name and tooltip are written after the code, but nothing depends on that order. Only
            ' the two code lines must stay in sequence, because the second reads what the first
            ' wrote.
            Me.MissedTrainingToolTip = calculation.ToolTipText
        End If

        ' This is the last block. The method returns nothing, so callers read every result from
        ' the indicator properties after the call.
        calculation = calulations.Where(Function(c) c.ID = 35).FirstOrDefault()

        If Not calculation Is Nothing Then
            tipReportColumnId = calculation.ctTipReportColumnID.GetValueOrDefault(0)
            Me.TotalHighRiskAssessmentCode = If(columns.Where(Function(c) c.ID = tipReportColumnId).Select(Function(c) c.RiskCode).FirstOrDefault(), String.Empty)
            ' Worked example: calculation 35 points at column 12, whose RiskCode is "T". With
            ' format "({0})" the code becomes "(T)", and with no column 12 it becomes "".
            Me.TotalHighRiskAssessmentCode = If(String.IsNullOrWhiteSpace(Me.TotalHighRiskAssessmentCode), String.Empty, String.Format(RiskCodeFormat, Me.TotalHighRiskAssessmentCode))
            Me.TotalHighRiskAssessmentName = calculation.Name
            Me.TotalHighRiskAssessmentToolTip = calculation.ToolTipText
        End If

    End Sub

End Class
