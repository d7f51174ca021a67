' Pairs an anthropometric contact with its weight change since an earlier contact. The two-contact
' constructor subtracts weights in grams and splits the result into a magnitude and a negative
' flag. The single-contact constructor records only the current contact.
Imports System.Runtime.Serialization
Imports Tormevo.Framework
<DataContract>
Partial Public MustInherit Class AnthropometricContactHistoryItem
    Private m_IncrementalWeightGain As Weight

    Private m_IsIncrementalWeightGainNegative As Boolean

    Public Sub New(CurrentAnthropometricContact As AnthropometricContact, PreviousAnthropometricContact As AnthropometricContact)
        m_CurrentContact = CurrentAnthropometricContact
        ' With no earlier contact the gain is an empty Weight and the flag stays False.
        If PreviousAnthropometricContact Is Nothing Then
            IncrementalWeightGain = New Weight
        Else
            Dim weightDiff As Decimal
            ' Current minus previous, so a loss gives a negative difference; both contacts need a
            ' Weight.
            weightDiff = m_CurrentContact.Weight.TotalWeightInGrams - PreviousAnthropometricContact.Weight.TotalWeightInGrams
            If weightDiff < Decimal.Zero Then IsIncrementalWeightGainNegative = True
            ' The gain is kept as a magnitude and the sign goes in the flag. For example, 12.5 lb
            ' falling to 11.0 lb gives 1.5 lb with the flag True, and equal weights give 0 with the
            ' flag False.
            weightDiff = Math.Abs(weightDiff)
            IncrementalWeightGain = New Weight(MeasurementType.Actual, weightDiff)
        End If
    End Sub

    <DataMember>
    Public Property IsIncrementalWeightGainNegative As Boolean
        Get
            Return m_IsIncrementalWeightGainNegative
        End Get
        Set(value As Boolean)
            m_IsIncrementalWeightGainNegative = value
        End Set
    End Property

    ''' <summary>
    ''' IncrementalWeightGain stays Nothing here and the flag stays False.
    ''' </summary>
    Public Sub New(CurrentAnthropometricContact As AnthropometricContact)
        m_CurrentContact = CurrentAnthropometricContact
    End Sub

    <DataMember>
    Public Property IncrementalWeightGain As Weight
        Get
            Return m_IncrementalWeightGain
        End Get
        Protected Set(value As Weight)
            m_IncrementalWeightGain = value
        End Set
    End Property

    Private m_CurrentContact As AnthropometricContact
    <DataMember>
    Public Property CurrentAnthropometricContact As AnthropometricContact
        Get
            Return m_CurrentContact
        End Get
        Protected Set(value As AnthropometricContact)
            m_CurrentContact = value
        End Set
    End Property

End Class
