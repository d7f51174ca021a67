Imports System.Runtime.Serialization
Imports System.ServiceModel
''' <summary>
''' Every member is a nullable DataMember with no Name or Order, so the wire names are the property
''' names and DataContractSerializer writes them in alphabetical order. Renaming a property or
''' moving the class out of Tormevo.Model changes the contract clients see. Unset members are
''' sent as nil elements, so Nothing stays distinct from 0 after a round trip, which matters for
''' metrics that can be zero. Readers must test HasValue before using any ID, date or metric.
''' YearQuarter is stored, not computed here, and nothing in this class keeps it consistent with
''' Year, Quarter and StartDate when those change.
''' </summary>
<DataContract()>
Public Class FoodAnalysisSummaryItem
    ''' <summary>
    ''' The start date of this period.
    ''' </summary>
    ''' <returns></returns>
    <DataMember()> Public Property StartDate As Date?
    ''' <summary>
    ''' The end date of this period.
    ''' </summary>
    ''' <returns></returns>
    <DataMember()> Public Property EndDate As Date?
    ''' <summary>
    ''' The year this price survey occurred in or was last changed.
    ''' </summary>
    ''' <returns></returns>
    <DataMember()> Public Property Year As Integer?
    ''' <summary>
    ''' The quarter this price survey should be applied to.
    ''' </summary>
    ''' <returns></returns>
    <DataMember()> Public Property Quarter As Integer?
    ''' <summary>
    ''' The year and quarter.  This value is a calculated field that is present to make searches easier on the client.  It should be mapped from the year, quarter, and start date.
    ''' </summary>
    ''' <returns></returns>
    <DataMember()> Public Property YearQuarter As Integer?
    ''' <summary>
    ''' The month.
    ''' </summary>
    ''' <returns></returns>
    <DataMember()> Public Property Month As Integer?
    ''' <summary>
    ''' The day.
    ''' </summary>
    ''' <returns></returns>
    <DataMember()> Public Property Day As Integer?

    ''' <summary>
    ''' The state agency that this price survey is linked to.
    ''' </summary>
    ''' <returns></returns>
    <DataMember()> Public Property StateAgencyID As Integer?
    ''' <summary>
    ''' The local agency that this price survey is linked to.
    ''' </summary>
    ''' <returns></returns>
    <DataMember()> Public Property LocalAgencyID As Integer?
    ''' <summary>
    ''' The clinic this is related to (if clinic level).
    ''' </summary>
    ''' <returns></returns>
    <DataMember()> Public Property ClinicID As Integer?
    ''' <summary>
    ''' The price survey info.
    ''' </summary>
    ''' <returns></returns>
    <DataMember()> Public Property PriceSurveyID As Integer?

    ''' <summary>
    ''' The group of vendors used for analysis.
    ''' </summary>
    ''' <returns></returns>
    <DataMember()> Public Property PeerGroupID As Integer?
    ''' <summary>
    ''' The vendor for vendor-level analysis.
    ''' </summary>
    ''' <returns></returns>
    <DataMember()> Public Property VendorID As Integer?
    ''' <summary>
    ''' The county for county-level analysis.
    ''' </summary>
    ''' <returns></returns>
    <DataMember()> Public Property CountyID As Integer?

    ''' <summary>
    ''' The food instrument type for category-level analysis.
    ''' </summary>
    ''' <returns></returns>
    <DataMember()> Public Property FoodInstrumentTypeID As Integer?
    ''' <summary>
    ''' The food instrument subcategory for subcategory-level analysis.
    ''' </summary>
    ''' <returns></returns>
    <DataMember()> Public Property FoodSubCategoryID As Integer?

    ''' <summary>
    ''' Summary metric showing how closely the store approximates the desired share of TEP purchases from that store.
    ''' </summary>
    ''' <returns></returns>
    <DataMember()> Public Property Part As Decimal?
    ''' <summary>
    ''' The average of the store compliance metric for the unit.
    ''' </summary>
    ''' <returns></returns>
    <DataMember()> Public Property PartAverage As Decimal?
    ''' <summary>
    ''' The standard deviation of the store compliance metric for the unit.
    ''' </summary>
    ''' <returns></returns>
    <DataMember()> Public Property PartStDevP As Decimal?
    ''' <summary>
    ''' Summary metric showing how closely the store approximates the desired share of TEP purchases from that store.
    ''' </summary>
    ''' <returns></returns>
    <DataMember()> Public Property Weight As Decimal?
    ''' <summary>
    ''' The average of the store compliance metric for the unit.
    ''' </summary>
    ''' <returns></returns>
    <DataMember()> Public Property WeightAverage As Decimal?
    ''' <summary>
    ''' The standard deviation of the store compliance metric for the unit.
    ''' </summary>
    ''' <returns></returns>
    <DataMember()> Public Property WeightStDevP As Decimal?
End Class
