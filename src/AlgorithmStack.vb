' One entry of an algorithm's stack, ordered by StackOrder, holding optional operator, placeholder
' or function IDs and an optional decimal operand, all exposed as data members.
Imports System.Runtime.Serialization

Public Class AlgorithmStack
    Inherits ModelBase

    <DataMember()> Public Property AlgorithmID() As Integer

    <DataMember()> Public Property StackOrder() As Integer
    <DataMember()> Public Property ctAlgorithmOperatorID() As Integer?
    <DataMember()> Public Property ctAlgorithmPlaceholderID() As Integer?
    <DataMember()> Public Property ctAlgorithmFunctionID() As Integer?
    <DataMember()> Public Property Operand() As Decimal?
End Class
