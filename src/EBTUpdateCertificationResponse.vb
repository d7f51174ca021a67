' Serializable result of a certification update: whether an EBA update was needed, that exchange,
' and the adjust-benefits exchanges.
Imports System.Runtime.Serialization

<Serializable, DataContract> _
Public Class EBTUpdateCertificationResponse

    <DataMember> Public Property IsEBAUpdateNeeded As Boolean

    <DataMember> Public Property EBAUpdatePair As EBTRequestResponsePair(Of EBTUpdateEBARequest)

    <DataMember> Public Property AdjustBenefitPairs As List(Of EBTRequestResponsePair(Of EBTAdjustBenefitsRequest))

End Class
