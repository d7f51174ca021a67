' Presents the bounds of a validation result item as Length values under either measurement type.
' Every property builds a new Length from the item as it stands at that moment, so nothing is
' cached between reads. The same raw number is handed over for both metric and standard, with no
' conversion factor applied here.
Option Strict On
Option Explicit On

Imports Tormevo.Framework

Public Class WICElementValidationResultHeightHelper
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

    Public ReadOnly Property MetricMinValue() As Length
        Get
            ' The raw bound is passed unchanged. How it is read as a metric length is left
            ' entirely to Length.
            Dim NewLength As New Length(MeasurementType.Metric, Me.WICElementValidationResultItem.MinValue)
            Return NewLength
        End Get
    End Property

    Public ReadOnly Property MetricMaxValue() As Length
        Get
            Dim NewLength As New Length(MeasurementType.Metric, Me.WICElementValidationResultItem.MaxValue)
            Return NewLength
        End Get
    End Property

    Public ReadOnly Property StandardMinValue() As Length
        Get
            ' The standard value gets the same raw number as MetricMinValue, so the two differ
            ' only in the measurement type passed to Length.
            Dim NewLength As New Length(MeasurementType.Standard, Me.WICElementValidationResultItem.MinValue)
            Return NewLength
        End Get
    End Property

    Public ReadOnly Property StandardMaxValue() As Length
        Get
            Dim NewLength As New Length(MeasurementType.Standard, Me.WICElementValidationResultItem.MaxValue)
            Return NewLength
        End Get
    End Property

    Public ReadOnly Property Result() As WICElementValidationResult
        Get
            Return Me.WICElementValidationResultItem.Result
        End Get
    End Property

End Class
