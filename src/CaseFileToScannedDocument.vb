' A scanned document tied to one case file through an integer CaseFileID, which
' CaseFile.AddScannedDocument fills in; the constructor adds nothing.
Imports System.Runtime.Serialization

<DataContract()>
Partial Public Class CaseFileToScannedDocument
   Inherits ScannedDocument

   Public Sub New()

   End Sub

   Private m_CaseFileID As Integer
   <DataMember()>
   Public Property CaseFileID As Integer
      Get
         Return m_CaseFileID
      End Get
      Set(ByVal value As Integer)
         m_CaseFileID = value
      End Set
   End Property


End Class
