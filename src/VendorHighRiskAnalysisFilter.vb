' Carries the criteria for a vendor high-risk analysis as a serializable data contract, with every
' property marked as a data member.
Imports System.Runtime.Serialization

<DataContract>
Public Class VendorHighRiskAnalysisFilter

    <DataMember>
    Public Property StateID As Integer?

    ''' <summary>
    ''' Both date bounds are nullable, so either may be sent empty.
    ''' </summary>
    <DataMember>
    Public Property StartDate As Date?

    <DataMember>
    Public Property EndDate As Date?

    ''' <summary>
    ''' Each ID list stays Nothing until a caller assigns one, since the class creates no lists
    ''' itself.
    ''' </summary>
    <DataMember>
    Public Property ExcludeVendorStatusIDs As List(Of Integer)

    <DataMember>
    Public Property PeerGroupIDs As List(Of Integer)

    <DataMember>
    Public Property GeographicAreaIDs As List(Of Integer)

    <DataMember>
    Public Property StoreTypeIDs As List(Of Integer)

    <DataMember>
    Public Property FormulaSupplierIDs As List(Of Integer)

    <DataMember>
    Public Property FoodInstrumentTypeIDs As List(Of Integer)

    <DataMember>
    Public Property Settings As VendorRiskAnalysisSetting

End Class
