''' <summary>
''' Empty model type that adds no members of its own to ModelBase.
''' </summary>
Public Class IncomeInformation
    Inherits ModelBase

End Class
