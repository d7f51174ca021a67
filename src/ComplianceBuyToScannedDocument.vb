''' <summary>
''' Links a scanned document to a compliance buy. Only ComplianceBuyID is a data member, so the
''' ComplianceBuy reference and Dummy are left out of the data contract.
''' </summary>
<System.Runtime.Serialization.DataContract()>
Public Class ComplianceBuyToScannedDocument
    Inherits ScannedDocument

#Region "Constructors"

    Public Sub New()
        MyBase.New()
    End Sub

#End Region


#Region "Public properties"

    <System.Runtime.Serialization.DataMember()>
    Public Property ComplianceBuyID As Integer

    Public Property ComplianceBuy As ComplianceBuy

    Public Property Dummy As Boolean

#End Region


End Class
