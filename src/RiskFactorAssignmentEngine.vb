' Holds the Shared, Protected read-only values that code in this class and its derived classes
' reads: two cut-off day counts from system configuration, a BMI threshold of 30, twin and triplet
' weight-gain figures per category suffix, an after-birth weight-loss figure and the risk-factor
' list. Each is set once, when the type is first initialized.
Partial Public Class RiskFactorAssignmentEngine


    Inherits ModelBase

    ''' <summary>
    ''' Both cut-offs are copied from SystemConfiguration.Current once per application run, so
    ''' configuration changes made later are not seen here.
    ''' </summary>
    Protected Shared ReadOnly m_AnthropometricCutOffDays As Integer = SystemConfiguration.Current.AnthropometricCutOffDays
    Protected Shared ReadOnly m_BioChemicalCutOffDays As Integer = SystemConfiguration.Current.BioChemicalCutOffDays

    Protected Shared ReadOnly c_PerantalBMIForRisk114 As Decimal = 30

    Protected Shared ReadOnly _PerMonthWeightGainTwinAllCategories As Decimal = 7
    Protected Shared ReadOnly _TotalWeightGainTwinUW As Decimal = 0
    Protected Shared ReadOnly _PerWeekWeightGainTwinUW As Decimal = 0
    Protected Shared ReadOnly _TotalWeightGainTwinN As Decimal = 37
    Protected Shared ReadOnly _PerWeekWeightGainTwinN As Decimal = 1.5
    Protected Shared ReadOnly _TotalWeightGainTwinOW As Decimal = 31
    Protected Shared ReadOnly _PerWeekWeightGainTwinOW As Decimal = 0
    Protected Shared ReadOnly _TotalWeightGainTwinO As Decimal = 25
    Protected Shared ReadOnly _PerWeekWeightGainTwinO As Decimal = 0

    ''' <summary>
    ''' In the triplet set only the N suffix has nonzero values (50 total, 1.5 per week).
    ''' </summary>
    Protected Shared ReadOnly _TotalWeightGainTripletUW As Decimal = 0
    Protected Shared ReadOnly _PerWeekWeightGainTripletUW As Decimal = 0
    Protected Shared ReadOnly _TotalWeightGainTripletN As Decimal = 50
    Protected Shared ReadOnly _PerWeekWeightGainTripletN As Decimal = 1.5
    Protected Shared ReadOnly _TotalWeightGainTripletOW As Decimal = 0
    Protected Shared ReadOnly _PerWeekWeightGainTripletOW As Decimal = 0
    Protected Shared ReadOnly _TotalWeightGainTripletO As Decimal = 0
    Protected Shared ReadOnly _PerWeekWeightGainTripletO As Decimal = 0

    Protected Shared ReadOnly c_WeightlossAfterBirth As Decimal = 18


    ''' <summary>
    ''' The reference is taken once at type initialization and shared by every instance.
    ''' </summary>
    Protected Shared ReadOnly m_RiskFactors As IEnumerable(Of RiskFactor) = RiskFactor.RiskFactors


End Class
