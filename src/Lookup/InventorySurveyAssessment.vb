' Lookup entry that adds an auto-implemented IsPass flag for survey assessments.
Namespace Lookup
<Serializable()>
Public Class InventorySurveyAssessment
    Inherits LookupBase

#Region "Properties"
    Public Property IsPass As Boolean

#End Region

End Class
End Namespace
