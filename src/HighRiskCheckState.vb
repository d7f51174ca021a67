''' <summary>
''' Looks up, for one risk code, the risk factor whose high-risk threshold a measurement is
''' compared with. PerformCheck can run as a background task; Threshold is read after it has
''' finished and is Nothing when no risk factor matches.
''' </summary>
Public Class HighRiskCheckState

    ''' <summary>
    ''' The threshold checks use the risk factor of the code's first internal sub-code.
    ''' </summary>
    Private Const InternalSubCode As String = "1"

    Private ReadOnly m_Code As String
    Private ReadOnly m_AgeInMonths As Integer
    Private ReadOnly m_WICCategoryID As Integer
    Private ReadOnly m_ComputeOnlySystemAssigned As Boolean

    Public Sub New(ByVal Code As String, ByVal AgeInMonths As Integer, ByVal WICCategoryID As Integer, ByVal ComputeOnlySystemAssigned As Boolean)
        m_Code = Code
        m_AgeInMonths = AgeInMonths
        m_WICCategoryID = WICCategoryID
        m_ComputeOnlySystemAssigned = ComputeOnlySystemAssigned
    End Sub

    Public Property Threshold As RiskFactor

    Public Sub PerformCheck()
        Threshold = RiskFactorAssignmentEngine.GetRiskFactor(m_Code, InternalSubCode, m_AgeInMonths, m_WICCategoryID, m_ComputeOnlySystemAssigned)
    End Sub

End Class
