''' <summary>
''' Plain data holder with auto-implemented properties and no behaviour. BT270SubmitterID ties each
''' record to a submitter by integer key, and each identifier is paired with its own qualifier
''' string.
''' </summary>
Public Class BT270Receiver
    Public Property ID As Integer
    Public Property BT270SubmitterID As Integer
    Public Property EntityCode As String
    Public Property NameLastOrOrganization As String
    Public Property PrimaryIDQualifier As String
    Public Property PrimaryID As String
    Public Property SecondaryIDQualifier As String
    Public Property SecondaryID As String
    Public Property SecondaryIDDesc As String
    Public Property ProviderCode As String
    Public Property ProviderIDQualifier As String
    Public Property ProviderSpecialtyCode As String

End Class
