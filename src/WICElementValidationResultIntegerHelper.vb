' Gives the bounds of a validation result item as Integers and passes its result through. The item
' is read again on each access.
Option Strict On
Option Explicit On

Public Class WICElementValidationResultIntegerHelper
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

    Public ReadOnly Property MinValue() As Integer
        Get
            ' Convert.ToInt32 rounds fractions to the nearest whole number, with halves to even:
            ' 2.5 gives 2 and 3.5 gives 4. A bound outside the Int32 range throws
            ' OverflowException.
            Return Convert.ToInt32(Me.WICElementValidationResultItem.MinValue)
        End Get
    End Property

    Public ReadOnly Property MaxValue() As Integer
        Get
            Return Convert.ToInt32(Me.WICElementValidationResultItem.MaxValue)
        End Get
    End Property

    Public ReadOnly Property Result() As WICElementValidationResult
        Get
            Return Me.WICElementValidationResultItem.Result
        End Get
    End Property

End Class
