' Holds a benefits adjustment failure record, optionally tied to a food instrument or its void,
' with error and success timestamps. The error code text is resolved from the configured code
' list.
Imports Tormevo.Framework.Core
Imports System.Runtime.Serialization

''' <summary>
'''  This class maps the ebt adjust benefits failure log table 
''' </summary>
Public Class FarmersMarketEBTAdjustBenefitsFailureLog
    Inherits ModelBase

#Region "Simple Properties"

    <DataMember()>
    Public Property FarmersMarketFoodInstrumentID As Nullable(Of Integer)

    <DataMember()>
    Public Property FarmersMarketFoodInstrumentVoidID As Nullable(Of Integer)

    <DataMember()>
    Public Property ctEBTErrorCodeID As Integer

    <DataMember()>
    Public Property IsSuccessfullyCommunicated As Boolean

    <DataMember()>
    Public Property ErrorDateTime As Date?

    <DataMember()>
    Public Property SuccessfulDateTime As Date?

    Public ReadOnly Property EBTErrorCode As String
        Get
            ' SingleOrDefault returns Nothing when no configured code has this ID. It throws
            ' InvalidOperationException if two configured codes share the ID.
            Return Configuration.Current.EBTErrorCodes.Where(Function(o) o.ID = Me.ctEBTErrorCodeID).Select(Function(o) o.ErrorCode).SingleOrDefault()
        End Get
    End Property

#End Region

End Class
