Imports Tormevo.Framework
Imports Tormevo.Logging

''' <summary>
''' Links one care plan goal ID to one WIC category ID; both default to zero.
''' </summary>
Public Class CarePlanGoalToctWICCategory
    Inherits ModelBase


    ''' <summary>
    ''' The ID of the care plan goal.
    ''' </summary>
    Public Property CarePlanGoalID As Integer

    ''' <summary>
    ''' The ID of the WIC category linked to the care plan goal.
    ''' </summary>
    Public Property WICCategoryID As Integer

End Class
