''' <summary>
''' Links one scanned document to an investigation. The InvestigationID is serialized, but the
''' Investigation back-reference is not.
''' </summary>
<System.Runtime.Serialization.DataContract()> _
Public Class InvestigationToScannedDocument : Inherits ScannedDocument



#Region "Properties"

    <System.Runtime.Serialization.DataMember()>
    Public Property InvestigationID As Integer

    Public Property Investigation As Investigation
    Public Property Dummy As Boolean
#End Region

End Class
