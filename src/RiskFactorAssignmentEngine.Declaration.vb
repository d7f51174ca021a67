''' <summary>
''' Declares RiskFactorAssignmentEngine as a ModelBase subclass, adding no members.
''' </summary>
Public Class RiskFactorAssignmentEngine
    Inherits ModelBase

End Class
