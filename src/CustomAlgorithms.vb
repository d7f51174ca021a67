Imports Tormevo.Framework.Attributes

''' <summary>
''' Built-in algorithms that have no database record. Each value is one of the reserved IDs in
''' CaseloadAlgorithm.CustomAlgorithmIDs, and StringValue is the name shown for it.
''' </summary>
Public Enum CustomAlgorithms
    <StringEnumValue("NC Caseload Formula")> NCCaseloadFormula = Integer.MinValue
End Enum
