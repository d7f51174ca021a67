' Describes a void reason with a display order, a name, an in-hand flag and a nullable active
' flag; because it derives from ModelBase, it declares its own Name. Two shared functions read the
' reasons from the food data service: one returns all of them, and the other filters that same
' result down to the active ones. Neither caches, so each call queries the service again.
Imports System.Runtime.Serialization

Namespace Lookup
    <Serializable(), DataContract()> Public Class FIVoidReason
        Inherits ModelBase

        Private _DisplayOrder As Integer
        Private _Name As String
        Private _IsFoodInstrumentInHand As Boolean
        Private _IsActive As Nullable(Of Boolean)

        <DataMember()> Public Property DisplayOrder() As Integer
            Get
                Return _DisplayOrder
            End Get
            Set(ByVal value As Integer)
                _DisplayOrder = value
            End Set
        End Property
        <DataMember()> Public Property Name() As String
            Get
                Return _Name
            End Get
            Set(ByVal value As String)
                _Name = value
            End Set
        End Property
        <DataMember()> Public Property IsFoodInstrumentInHand() As Boolean
            Get
                Return _IsFoodInstrumentInHand
            End Get
            Set(ByVal value As Boolean)
                _IsFoodInstrumentInHand = value
            End Set
        End Property
        <DataMember()> Public Property IsActive() As Nullable(Of Boolean)
            Get
                Return _IsActive
            End Get
            Set(value As Nullable(Of Boolean))
                _IsActive = value
            End Set
        End Property

        Public Shared Function GetAllFIVoidReasons() As List(Of Lookup.FIVoidReason)
            Dim ds As IFoodDataService = DataServicesFactory.GetFoodDataService()
            ' ToList builds a new List on every call, so adding or removing items affects only
            ' that copy.
            Return ds.GetAllFIVoidReasons().ToList()
        End Function

        Public Shared Function GetActiveFIVoidReasons() As List(Of Lookup.FIVoidReason)
            ' Nothing counts as active and only an explicit False is dropped: reasons marked True,
            ' Nothing and False yield the first two.
            Return GetAllFIVoidReasons().Where(Function(i) (Not i.IsActive.HasValue) OrElse i.IsActive.Value).ToList()
        End Function
    End Class
End Namespace
