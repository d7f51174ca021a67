' Wraps one validation result item and exposes its bounds rounded to a fixed number of decimal
' places, three unless the caller picks another positive count. The bounds are read from the
' wrapped item on every access, so replacing the item changes the next result.
Option Strict On
Option Explicit On

Public Class WICElementValidationResultDecimalHelper
    Dim m_WICElementValidationResultItem As WICElementValidationResultItem
    Dim m_NumberOfDecimalPlaces As Integer
    Public Sub New(ByVal WICElementValidationResultItem As WICElementValidationResultItem)
        m_WICElementValidationResultItem = WICElementValidationResultItem
        m_NumberOfDecimalPlaces = 3
    End Sub
    ''' <summary>
    ''' A count of zero or less falls back to three: 0 gives 3, 2 stays 2. A count above 28 is kept,
    ''' but Math.Round then throws ArgumentOutOfRangeException when a bound is read.
    ''' </summary>
    Public Sub New(ByVal WICElementValidationResultItem As WICElementValidationResultItem, ByVal NumberOfDecimalPlaces As Integer)
        m_WICElementValidationResultItem = WICElementValidationResultItem
        If NumberOfDecimalPlaces > 0 Then
            m_NumberOfDecimalPlaces = NumberOfDecimalPlaces
        Else
            m_NumberOfDecimalPlaces = 3
        End If
    End Sub

    Public Property WICElementValidationResultItem() As WICElementValidationResultItem
        Get
            Return m_WICElementValidationResultItem
        End Get
        Set(ByVal value As WICElementValidationResultItem)
            m_WICElementValidationResultItem = value
        End Set
    End Property

    Public ReadOnly Property MinValue() As Decimal
        Get
            ' Math.Round on a Decimal rounds halves to even, so at one decimal place 2.25 gives
            ' 2.2 and 2.35 gives 2.4.
            Return Math.Round(Me.WICElementValidationResultItem.MinValue, m_NumberOfDecimalPlaces)
        End Get
    End Property

    Public ReadOnly Property MaxValue() As Decimal
        Get
            ' Rounds the same way as MinValue, using the same place count.
            Return Math.Round(Me.WICElementValidationResultItem.MaxValue, m_NumberOfDecimalPlaces)
        End Get
    End Property

    Public ReadOnly Property Result() As WICElementValidationResult
        Get
            Return Me.WICElementValidationResultItem.Result
        End Get
    End Property

End Class
