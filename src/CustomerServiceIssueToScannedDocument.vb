''' <summary>
''' Links a scanned document to a customer service issue by ID. ScannedDocumentID and
''' CustomerServiceIssueID are data members, while the CustomerServiceIssue reference and Dummy are
''' left out of the data contract.
''' </summary>
<System.Runtime.Serialization.DataContract()>
Public Class CustomerServiceIssueToScannedDocument
    Inherits ScannedDocument

#Region "Constructors"

    Public Sub New()
        MyBase.New()
    End Sub

#End Region


#Region "Public properties"

    <System.Runtime.Serialization.DataMember()>
    Public Property ScannedDocumentID As Integer


    <System.Runtime.Serialization.DataMember()>
    Public Property CustomerServiceIssueID As Integer

    Public Property CustomerServiceIssue As CustomerServiceIssue


    Public Property Dummy As Boolean

#End Region

End Class
