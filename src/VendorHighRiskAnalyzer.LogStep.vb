' Declares, inside the partial VendorHighRiskAnalyzer class, a private enum of steps, and each
' member except None carries a StringEnumValue text label. Data-retrieval steps are labeled with
' their own names. The analysis criteria are labeled with a letter-and-number code followed by a
' name. Because the enum is private, only code within VendorHighRiskAnalyzer, including its other
' partial parts, can use it.
Imports System.Data.Entity
Imports Tormevo.Framework
Imports Tormevo.Framework.Core
Imports Tormevo.Framework.Attributes
Imports Tormevo.Logging
Imports Tormevo.Logging.Core
Imports System.Data.Entity.SqlServer

Partial Public NotInheritable Class VendorHighRiskAnalyzer

#Region "PRIVATE ENUMS"

    ''' <summary>
    ''' Members take implicit Integer values in declaration order, with None as 0 and each later
    ''' member one higher. Inserting or reordering members therefore changes the number of every
    ''' member after that point, while appending at the end keeps existing values.
    ''' </summary>
    Private Enum LogStep
        ''' <summary>
        ''' None is the default value of any LogStep variable, and it is the only member without a
        ''' StringEnumValue label.
        ''' </summary>
        None
        ''' <summary>
        ''' Unlike the retrieval steps below it, this label is prefixed with the class name.
        ''' </summary>
        <StringEnumValue("VendorHighRiskAnalyzer.RunFullAnalysis")> VendorHighRiskAnalyzerRunFullAnalysis
        ''' <summary>
        ''' From here through GetVendorOperationsBySalesYear, each label is identical to its member
        ''' name.
        ''' </summary>
        <StringEnumValue("GetVendors")> GetVendors
        <StringEnumValue("GetHighRiskFlags")> GetHighRiskFlags
        <StringEnumValue("GetUnderInvestigationFlags")> GetUnderInvestigationFlags
        <StringEnumValue("GetFoodInstrumentTypeIDs")> GetFoodInstrumentTypeIDs
        <StringEnumValue("GetFoodInstruments")> GetFoodInstruments
        <StringEnumValue("GetFoodInstrumentsVendorSummary")> GetFoodInstrumentsVendorSummary
        <StringEnumValue("GetFoodInstrumentsPeerGroupSummary")> GetFoodInstrumentsPeerGroupSummary
        <StringEnumValue("GetFormulaFoodInstruments")> GetFormulaFoodInstruments
        <StringEnumValue("GetFoodInstrumentYears")> GetFoodInstrumentYears
        <StringEnumValue("GetFoodInstrumentGeographicSales")> GetFoodInstrumentGeographicSales
        <StringEnumValue("GetFoodInstrumentOutOfAreaSales")> GetFoodInstrumentOutOfAreaSales
        <StringEnumValue("GetVendorOperationsBySalesYear")> GetVendorOperationsBySalesYear
        ''' <summary>
        ''' From here on, each label begins with a criterion code made of a capital letter and a
        ''' digit, then a dash, then text equal to the member name.
        ''' </summary>
        <StringEnumValue("A1 - LowVarianceInPrice")> LowVarianceInPrice
        <StringEnumValue("A2 - LowVarianceComparedToMaxPrice")> LowVarianceComparedToMaxPrice
        <StringEnumValue("B1 - HighPercentAtSamePrice")> HighPercentAtSamePrice
        <StringEnumValue("B2 - HighVarianceInFormulaPrice")> HighVarianceInFormulaPrice
        <StringEnumValue("C1 - HighAverageInPeerGroup")> HighAverageInPeerGroup
        <StringEnumValue("C2 - HighAverageComparedToMAR")> HighAverageComparedToMAR
        <StringEnumValue("D1 - RedeemedPriceHigherThanListPrice")> RedeemedPriceHigherThanListPrice
        <StringEnumValue("E1 - HighPercentOfHighPricedChecks")> HighPercentOfHighPricedChecks
        <StringEnumValue("F1 - HighVolumeOfWicBusiness")> HighVolumeOfWicBusiness
        <StringEnumValue("F2 - LowVolumeOfWicBusiness")> LowVolumeOfWicBusiness
        <StringEnumValue("F3 - VolumeOfWicBusiness")> VolumeOfWicBusiness
        <StringEnumValue("G1 - InappropriateVolumeChange")> InappropriateVolumeChange
        <StringEnumValue("G2 - HighIncreaseInVolumeOverTime")> HighIncreaseInVolumeOverTime
        <StringEnumValue("H1 - HighPercentOfGeographicAreasWICBusiness")> HighPercentOfGeographicAreasWICBusiness
        <StringEnumValue("I1 - HighWICToTotalSalesRatio")> HighWICToTotalSalesRatio
        <StringEnumValue("J1 - HighWICToSnapRatio")> HighWICToSnapRatio
        <StringEnumValue("K1 - HighWicPlusSnapToTotalSalesRatio")> HighWicPlusSnapToTotalSalesRatio
        <StringEnumValue("L1 - MultipleParticipantComplaints")> MultipleParticipantComplaints
        <StringEnumValue("M1 - CountOfSalesOutsideServiceArea")> CountOfSalesOutsideServiceArea
        <StringEnumValue("M2 - TotalSalesOutsideServiceArea")> TotalSalesOutsideServiceArea
        <StringEnumValue("N1 - HighHealthRiskRedemption")> HighHealthRiskRedemption
        <StringEnumValue("O1 - ConsecutiveCheckNumbers")> ConsecutiveCheckNumbers
        <StringEnumValue("P1 - HighPercentOfManualFoodInstruments")> HighPercentOfManualFoodInstruments
        <StringEnumValue("Q1 - ExcessiveNumberOfCheckErrors")> ExcessiveNumberOfCheckErrors
        <StringEnumValue("R1 - VendorWithSanctions")> VendorWithSanctions
        ''' <summary>
        ''' This label names two codes, R2 and U1, and U1 also appears on
        ''' OccurencesWithInsufficientInventory, so a label code alone does not pick out a single
        ''' member.
        ''' </summary>
        <StringEnumValue("R2 and U1 - RecordedInvestigations")> RecordedInvestigations
        <StringEnumValue("S1 - AssociationsWithKnownViolators")> AssociationsWithKnownViolators
        <StringEnumValue("T1 - OwnershipsWithKnownViolators")> OwnershipsWithKnownViolators
        <StringEnumValue("U1 - OccurencesWithInsufficientInventory")> OccurencesWithInsufficientInventory
        <StringEnumValue("V1 - NewVendor")> NewVendor
        <StringEnumValue("W1 - RandomlySelected")> RandomlySelected
        <StringEnumValue("X1 - MonitorVisitIssues")> MonitorVisitIssues
        <StringEnumValue("X2 - HighShelfPricesInPeerGroup")> HighShelfPricesInPeerGroup
        ''' <summary>
        ''' MissedTraining is the 47th member after None, so its value is 47, the highest in the
        ''' enum.
        ''' </summary>
        <StringEnumValue("X3 - MissedTraining")> MissedTraining
    End Enum

#End Region

End Class
