' Three serializable model types: a named rule set, a rule set detail with algorithm and timing
' parameters, and an activation that holds both a rule set ID and a detail ID, with an active date
' and an optional inactive date. Both the set and the detail keep lists of activations.
Imports System.Runtime.Serialization

<DataContract()>
Public Class NTERuleSet
    Inherits ModelBase

#Region " Properties "
    ''' <summary>
    ''' Starts as an empty list, so instances built in code can add activations without a null
    ''' check.
    ''' </summary>
    <DataMember()> Public Property NTERuleSetActivations As New List(Of NTERuleSetActivation)

    <DataMember()> Public Property Name As String


#End Region

End Class


<DataContract()>
Public Class NTERuleSetActivation
    Inherits ModelBase

#Region " Properties "

    <DataMember()> Public Property NTERuleSetID As Integer

    <DataMember()> Public Property NTERuleSetDetailID As Integer

    <DataMember()> Public Property ActiveDate As Date

    <DataMember()> Public Property InactiveDate As Date?


#End Region

End Class


<DataContract()>
Public Class NTERuleSetDetail
    Inherits ModelBase

#Region " Properties "
    <DataMember()> Public Property NTERuleSetActivations As New List(Of NTERuleSetActivation)

    <DataMember()> Public Property NTEAlgorithmID As Integer

    <DataMember()> Public Property AlgorithmFactor As Decimal

    <DataMember()> Public Property NTEDataInputID As Integer

    <DataMember()> Public Property IntervalInDays As Integer

    <DataMember()> Public Property SpanInDays As Integer

    <DataMember()> Public Property MinimumCountToAutomaticallyAccept As Integer

    <DataMember()> Public Property AlertPercentageThreshold As Decimal

#End Region

End Class
