' Joins an inventory transfer request to a scanned document by extending ScannedDocument with both
' IDs and a modified date.
Imports System.Runtime.Serialization
Imports System.Xml.Serialization

<DataContract> _
Public Class InventoryTransferRequestToScannedDocument
	Inherits ScannedDocument

    <DataMember()> _
	Public Property InventoryTransferRequestID() As Integer
	<DataMember()> _
	Public Property ScannedDocumentID() As Integer
	<DataMember()> _
	Public Property ModifiedDate() As DateTime

       ''' <summary>
       ''' The related request object has no DataMember, so DataContract serialization carries only
       ''' InventoryTransferRequestID, not this object.
       ''' </summary>
       Private m_InventoryTransferRequest As InventoryTransferRequest
       Public Property InventoryTransferRequest As InventoryTransferRequest
           Get
               Return m_InventoryTransferRequest
           End Get
           Set(value As InventoryTransferRequest)
               m_InventoryTransferRequest = value
           End Set
       End Property
   End Class
