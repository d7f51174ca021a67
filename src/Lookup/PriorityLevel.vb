' Declares a lookup entry with an integer Priority; its shared method copies the current
' Configuration's priority levels into a new list.
Namespace Lookup
<Serializable()> _
Public Class PriorityLevel
    Inherits LookupBase

    Public Sub New()
    End Sub

#Region "Properties"

    Public Property Priority As Integer

#End Region

#Region "Methods"

    Public Shared Function GetPriorityLevels() As List(Of PriorityLevel)
        Return Configuration.Current.PriorityLevels.ToList

    End Function

#End Region

End Class
End Namespace
