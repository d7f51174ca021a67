' Summarizes a log entry for search lists. Its shared functions forward searches and single-entry
' reads to the common data service obtained from DataServicesFactory.
Imports Tormevo.Logging
Imports Tormevo.Framework

Public Class LogSearchResult

  Public Property CreatedAt As DateTime
  Public Property Title As String
  Public Property NavModuleID As Integer?
  Public Property GUID As String

  Public Property ID As Integer

  Public ReadOnly Property NavModule() As String
    Get
      ' When NavModuleID is Nothing, the enum value 0 stays selected, so its StringValue is
      ' returned instead of failing.
      Dim selectedModule As NavModules = CType(0, NavModules)

      If NavModuleID.HasValue Then
        selectedModule = CType(NavModuleID.Value, NavModules)
      End If

      Return selectedModule.StringValue
    End Get
  End Property

  Public Shared Function LogResearchSearch(GUID As String, FromDate As DateTime, ToDate As DateTime) As List(Of LogSearchResult)
    ' Reorders the arguments: the dates go first and the GUID goes last.
    Return DataServicesFactory.GetCommonDataservice().LogResearchSearch(FromDate, ToDate, GUID)
  End Function

  ''' <summary>
  ''' Returns log with extra detail like the additional info of this log
  ''' </summary>
  Public Shared Function GetResearchLog(ID As Integer) As Log
    Return DataServicesFactory.GetCommonDataservice().GetResearchLog(ID)
  End Function

End Class
