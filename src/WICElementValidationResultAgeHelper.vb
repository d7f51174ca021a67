Option Strict On
Option Explicit On

''' <summary>
''' Turns month-count bounds into Age values anchored on TormevoDate.
''' </summary>
Public Class WICElementValidationResultAgeHelper
    Dim m_WICElementValidationResultItem As WICElementValidationResultItem
    Public Sub New(WICElementValidationResultItem As WICElementValidationResultItem)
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

    Public ReadOnly Property MinValue() As Age
        Get
            ' The bound is a number of months, negated and added to TormevoDate. A bound of
            ' 12 gives the date 12 months before TormevoDate. Fractional months round
            ' halves to even first.
            Return New Age(TormevoDate.AddMonths(Convert.ToInt32(-Me.WICElementValidationResultItem.MinValue)))
        End Get
    End Property

    Public ReadOnly Property MaxValue() As Age
        Get
            ' A larger month count gives an earlier date, so the maximum age maps to the
            ' earliest date.
            Return New Age(TormevoDate.AddMonths(Convert.ToInt32(-Me.WICElementValidationResultItem.MaxValue)))
        End Get
    End Property

    Public ReadOnly Property Result() As WICElementValidationResult
        Get
            Return Me.WICElementValidationResultItem.Result
        End Get
    End Property

End Class
