''' <summary>
''' Holds a monitoring visit's review date range and a nullable flag for whether alerts were
''' created, with no methods beyond the base constructor.
''' </summary>
Public Class MonitoringVisitReviewPeriod
    Inherits ModelBase

#Region "Constructors"

    Public Sub New()
        MyBase.New()
    End Sub

#End Region

#Region "Public Properties"

    <System.Runtime.Serialization.DataMember()>
    Public Property ReviewStartDate As System.DateTime

    <System.Runtime.Serialization.DataMember()>
    Public Property ReviewEndDate As System.DateTime

    <System.Runtime.Serialization.DataMember()>
    Public Property AlertsCreated As Nullable(Of Boolean)

#End Region
End Class
