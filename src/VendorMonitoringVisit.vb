' Record of a vendor monitoring visit: the vendor, an optional visit date, the assessment text and
' who completed it.
Imports System.Runtime.Serialization

Public Class VendorMonitoringVisit
    Inherits ModelBase

    <DataMember()>
    Public Overridable Property VendorID As Integer

    <DataMember()>
    Public Overridable Property DateOfVisit As Nullable(Of Date)

    <DataMember()>
    Public Overridable Property MonitoringVisitAssessment As String

    <DataMember()>
    Public Overridable Property VisitCompletedBy As String


End Class
