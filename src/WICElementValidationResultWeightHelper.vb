' Presents the bounds of a validation result item as Weight values under either measurement type.
' Each property builds a new Weight on every read. Metric values are scaled by 1000 before Weight
' receives them, while standard values pass through unchanged.
Option Strict On
Option Explicit On

Imports Tormevo.Framework

Public Class WICElementValidationResultWeightHelper
    Dim m_WICElementValidationResultItem As WICElementValidationResultItem
    Public Sub New(ByVal WICElementValidationResultItem As WICElementValidationResultItem)
        m_WICElementValidationResultItem = WICElementValidationResultItem
    End Sub

    Public Property WICElementValidationResultItem() As WICElementValidationResultItem
        Get
            Return m_WICElementValidationResultItem
        End Get
        Set(ByVal value As WICElementValidationResultItem)
            m_WICElementValidationResultItem = value
        End Set
    End Property

    Public ReadOnly Property MetricMinValue() As Weight
        Get
            ' The bound is multiplied by 1000 before it reaches Weight, so a stored 2.5 becomes
            ' 2500 under the metric type.
            Dim NewWeight As New Weight(MeasurementType.Metric, Me.WICElementValidationResultItem.MinValue * 1000)
            Return NewWeight
        End Get
    End Property

    Public ReadOnly Property MetricMaxValue() As Weight
        Get
            Dim NewWeight As New Weight(MeasurementType.Metric, Me.WICElementValidationResultItem.MaxValue * 1000)
            Return NewWeight
        End Get
    End Property

    Public ReadOnly Property StandardMinValue() As Weight
        Get
            ' No scaling is applied on the standard side, so a stored 2.5 reaches Weight as 2.5.
            Dim NewWeight As New Weight(MeasurementType.Standard, Me.WICElementValidationResultItem.MinValue)
            Return NewWeight
        End Get
    End Property

    Public ReadOnly Property StandardMaxValue() As Weight
        Get
            Dim NewWeight As New Weight(MeasurementType.Standard, Me.WICElementValidationResultItem.MaxValue)
            Return NewWeight
        End Get
    End Property

    Public ReadOnly Property Result() As WICElementValidationResult
        Get
            Return Me.WICElementValidationResultItem.Result
        End Get
    End Property

End Class
