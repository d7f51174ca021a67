Partial Public Class RiskFactorAssignmentEngine

    ''' <summary>
    ''' The age in months at which the child rules start: an infant of 11 months is assessed as 12
    ''' months old, and a lead test counts for this many months.
    ''' </summary>
    Private Const c_ElevatedBloodLeadLevelCutOffMonths As Integer = 12

    ' The risk code (RiskCode.Code) that each check of AssignAnthropometricRiskFactors looks up in
    ' its category's WICCategoryRiskCodes, told by what the check measures. 005: pregnancy outcome
    ' and gestational weight gain; 006: the current measurement. Checks that share a code (the
    ' weight groups of 131 and 133, the two 132 trimesters, 135, 141, 114) share its threshold.
    Private Const WIC_039_005_000 As String = "141" ' birth weight by unit: low birth weight
    Private Const WIC_039_005_001 As String = "133" ' gain of weight group 1 (underweight): high maternal weight gain
    Private Const WIC_039_005_002 As String = "133" ' weight group 2 (normal)
    Private Const WIC_039_005_003 As String = "133" ' weight group 3 (overweight)
    Private Const WIC_039_005_004 As String = "133" ' weight group 4 (obese)
    Private Const WIC_039_005_009 As String = "142" ' weeks of gestation: preterm or early term delivery
    Private Const WIC_039_005_010 As String = "141" ' birth weight in grams: low birth weight
    Private Const WIC_039_006_000 As String = "101" ' woman's BMI: underweight women
    Private Const WIC_039_006_001 As String = "103" ' weight-for-length, BMI-for-age: underweight infants and children
    Private Const WIC_039_006_002 As String = "111" ' woman's BMI: overweight women
    Private Const WIC_039_006_003 As String = "132" ' weight loss, first trimester: maternal weight loss during pregnancy
    Private Const WIC_039_006_004 As String = "132" ' weight loss, second or third trimester
    Private Const WIC_039_006_005 As String = "133" ' gain above the upper reference line: high maternal weight gain
    Private Const WIC_039_006_006 As String = "113" ' BMI-for-age, 2 to 5 years: obese children
    Private Const WIC_039_006_007 As String = "131" ' weekly gain, weight group 1: low maternal weight gain
    Private Const WIC_039_006_008 As String = "131" ' gain below the lower reference line, weight group 1
    Private Const WIC_039_006_009 As String = "131" ' weekly gain, weight group 2
    Private Const WIC_039_006_010 As String = "131" ' below the lower line, weight group 2
    Private Const WIC_039_006_011 As String = "131" ' weekly gain, weight group 3
    Private Const WIC_039_006_012 As String = "131" ' below the lower line, weight group 3
    Private Const WIC_039_006_013 As String = "131" ' weekly gain, weight group 4
    Private Const WIC_039_006_014 As String = "131" ' below the lower line, weight group 4
    Private Const WIC_039_006_017 As String = "135" ' weight loss after birth: slowed or faltering growth
    Private Const WIC_039_006_018 As String = "135" ' gain below the expected gain: slowed or faltering growth
    Private Const WIC_039_006_022 As String = "121" ' length-for-age, stature-for-age: short stature
    Private Const WIC_039_006_024 As String = "114" ' BMI-for-age between the two thresholds: at risk of overweight
    Private Const WIC_039_006_025 As String = "115" ' weight-for-length: high weight-for-length
    Private Const WIC_039_006_026 As String = "152" ' head circumference-for-age: low head circumference
    Private Const WIC_039_006_027 As String = "114" ' a parent's BMI of 30 or more: at risk of overweight

End Class
