' Copies every field to Target through the property setters. The lookup objects are assigned
' before the raw keys, so the keys end up matching the source even when a source lookup is
' Nothing. HoursPerWeek is copied after IncomeFrequency, which restores the hours that the
' frequency setter may clear.
Partial Public Class IncomeDetail
    Inherits ModelBase


#Region "Constructors"

    Public Sub New()
    End Sub

#End Region

    Public Sub CopyValuesTo(Target As IncomeDetail)
        With Target
            .ID = Me.ID
            .IncomeSource = Me.IncomeSource
            .IncomeFrequency = Me.IncomeFrequency
            .HoursPerWeek = Me.HoursPerWeek
            .Amount = Me.Amount
            .Duration = Me.Duration
            .IncomeProof = Me.IncomeProof
            .IncomeContactID = Me.IncomeContactID
            .lkIncomeSourceID = Me.lkIncomeSourceID
            .lkIncomeProofID = Me.lkIncomeProofID
            .ctIncomeFrequencyID = Me.ctIncomeFrequencyID
        End With
    End Sub

End Class
