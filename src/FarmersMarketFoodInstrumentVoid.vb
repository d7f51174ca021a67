' Records the void of a farmers market food instrument. The void reason is resolved from the
' configured list by ID. ConvertToFoodEBTVoidTransaction copies the shared audit fields into an
' EBTVoidTransaction.
Imports System.Data.Entity
Imports System.Runtime.Serialization

Public Class FarmersMarketFoodInstrumentVoid
    Inherits ModelBase

#Region "Variables"
    Dim m_VoidReason As Lookup.FIVoidReason

#End Region

#Region "Properties"
    <DataMember()>
    Public Property FarmersMarketFoodInstrumentID As Integer
    <DataMember()>
    Public Property FIVoidReasonID As Integer
    <DataMember()>
    Public Property VoidDate As Date
    Public ReadOnly Property FIVoidReason As Lookup.FIVoidReason
        Get
            ' Recomputed on every read while FIVoidReasonID is nonzero, mapping ID n to position n
            ' − 1, for example ID 2 reads element 1. With ID zero it returns Nothing.
            If FIVoidReasonID <> 0 Then m_VoidReason = Configuration.Current.VoidReasons(FIVoidReasonID - 1)
            Return m_VoidReason
        End Get
    End Property
#End Region
    ''' <summary>
    ''' Copies only identity and audit fields under their differently named targets; the void reason
    ''' and VoidDate are not carried over.
    ''' </summary>
    Public Function ConvertToFoodEBTVoidTransaction() As EBTVoidTransaction
        Dim voidedTransaction As New EBTVoidTransaction
        With voidedTransaction
            .CreatedByAppUser = CreatedByUser
            .CreatedDate = CreatedDate
            .ID = ID
            .LastModifiedDate = LastModifiedDate
            .LastModifiedByUser = LastModifiedByAppUser
            .FoodInstrumentId = FarmersMarketFoodInstrumentID
        End With
        Return voidedTransaction
    End Function
End Class
