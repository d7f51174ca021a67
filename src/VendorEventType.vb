Imports Tormevo.Framework.Attributes
#Region "Vendor Event Types"

''' <summary>
''' Values start at 1, so an unset VendorEventType variable, which defaults to 0, matches no named
''' member.
''' </summary>
Public Enum VendorEventType


    ''' <summary>
    ''' MonitoringVisit is 1 and the rest follow by position, ending at VendorTermination = 16.
    ''' Inserting a member renumbers the ones below it.
    ''' </summary>
    <StringEnumValue("Monitoring Visits")>
    MonitoringVisit = 1
    ''' <summary>
    ''' Communication has no explicit value, so it takes 2, one past MonitoringVisit.
    ''' </summary>
    <StringEnumValue("Communications")>
    Communication
    <StringEnumValue("Disqualifications")>
    Disqualification
    <StringEnumValue("Investigations")>
    Investigation
    <StringEnumValue("Inventory Surveys")>
    InventorySurvey
    <StringEnumValue("Risk Analysis")>
    RiskAnalysis
    ''' <summary>
    ''' Authorization is seventh in order, so its value is 7.
    ''' </summary>
    <StringEnumValue("Authorization")>
    Authorization
    <StringEnumValue("Price Surveys")>
    PriceSurvey
    <StringEnumValue("Compliance Buys")>
    ComplianceBuy
    <StringEnumValue("Inventory Audits")>
    InventoryAudit
    <StringEnumValue("Vendor Violation")>
    VendorViolation
    <StringEnumValue("Educational Buys")>
    EducationalBuy
    <StringEnumValue("Appeals")>
    Appeal
    <StringEnumValue("High Risk History")>
    HighRisk
    ''' <summary>
    ''' PeerGroupAssignment is fifteenth, so its value is 15.
    ''' </summary>
    <StringEnumValue("Peer Group Assignment")>
    PeerGroupAssignment
    ''' <summary>
    ''' The attribute text need not match the member name: VendorTermination is labeled Termination,
    ''' and HighRisk is labeled High Risk History.
    ''' </summary>
    <StringEnumValue("Termination")>
    VendorTermination
End Enum


#End Region
