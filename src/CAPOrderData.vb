' Holds one CAP order row's header, line, customer, ship-to and invoice fields as a serializable
' data contract, and adds two shared helpers that call the inventory data service from
' DataServicesFactory. SaveCAPOrder hands a filled instance to that service to add or insert.
' FindFoodInstrumentIDListWithCAPOrdersSent loads orders for a list of food instrument IDs and
' keeps the IDs of orders whose status is not "W".
Imports System.Runtime.Serialization

''' <summary>
''' With both attributes the type works with classic serialization and with data contract
''' serialization, and under DataContract only members marked DataMember are written.
''' </summary>
<Serializable()>
<DataContract()>
Public Class CAPOrderData
    Inherits ModelBase

    <DataMember()>
    Public Overridable Property FoodInstrumentID As Integer

    <DataMember()>
    Public Overridable Property ClinicID As Integer

    <DataMember()>
    Public Overridable Property PersonID As Integer

    <DataMember()>
    Public Overridable Property ParticipantNumber As String

    <DataMember()>
    Public Overridable Property CAPWarehouseID As String

    <DataMember()>
    Public Overridable Property OrderingState As String

    <DataMember()>
    Public Overridable Property OrderStatus As String

    <DataMember()>
    Public Overridable Property ShipToWIC As Boolean

    <DataMember()>
    Public Overridable Property SalesOrderNumber As String

    <DataMember()>
    Public Overridable Property ShipToNumber As String

    ''' <summary>
    ''' The dates and several counts and flags are Nullable so a row can carry no value, while plain
    ''' Integer and Boolean members such as ShipToWIC fall back to 0 or False when unset.
    ''' </summary>
    <DataMember()>
    Public Overridable Property ShipDate As Nullable(Of DateTime)

    <DataMember()>
    Public Overridable Property CancelDate As Nullable(Of DateTime)

    <DataMember()>
    Public Overridable Property OrderStopSequence As Nullable(Of Integer)

    <DataMember()>
    Public Overridable Property OrderType As String

    <DataMember()>
    Public Overridable Property Carrier As String

    <DataMember()>
    Public Overridable Property SalesOrderHeaderFlags As Nullable(Of Boolean)

    <DataMember()>
    Public Overridable Property CustomerOrderNumber As String

    <DataMember()>
    Public Overridable Property SalesOrderHeaderComment As String

    <DataMember()>
    Public Overridable Property WaveID As String

    <DataMember()>
    Public Overridable Property WavePriority As String

    <DataMember()>
    Public Overridable Property ShipmentConfirmation As Boolean

    <DataMember()>
    Public Overridable Property WaveDestination As String

    <DataMember()>
    Public Overridable Property OrderLine As Integer

    <DataMember()>
    Public Overridable Property SalesOrderItemNumber As String

    <DataMember()>
    Public Overridable Property SalesOrderQuantity As Integer

    <DataMember()>
    Public Overridable Property OrderLineFlags As Nullable(Of Boolean)

    <DataMember()>
    Public Overridable Property Dept As String

    <DataMember()>
    Public Overridable Property OrderLineComment As String

    <DataMember()>
    Public Overridable Property ReferenceNumber As String

    <DataMember()>
    Public Overridable Property ReferenceText As String

    <DataMember()>
    Public Overridable Property ReferenceDate As Nullable(Of DateTime)

    <DataMember()>
    Public Overridable Property PurchaseOrderNumber As String

    <DataMember()>
    Public Overridable Property PurchaseOrderLine As Nullable(Of Integer)

    <DataMember()>
    Public Overridable Property CrossDockQuantity As Nullable(Of Integer)

    <DataMember()>
    Public Overridable Property CheckNumber As String

    <DataMember()>
    Public Overridable Property ParticipantName As String

    <DataMember()>
    Public Overridable Property ParticipantChildName As String

    <DataMember()>
    Public Overridable Property WICName As String

    <DataMember()>
    Public Overridable Property ContactPersonName As String

    <DataMember()>
    Public Overridable Property ContactPersonEmail As String

    <DataMember()>
    Public Overridable Property CustomerFax As String

    <DataMember()>
    Public Overridable Property CustomerEmail As String

    <DataMember()>
    Public Overridable Property CustomerInternetAddress As String

    <DataMember()>
    Public Overridable Property CustomerRating As String

    <DataMember()>
    Public Overridable Property CustomerFlags As Nullable(Of Boolean)

    <DataMember()>
    Public Overridable Property CustomerShipToCode As String

    <DataMember()>
    Public Overridable Property CustomerShipToFax As String

    <DataMember()>
    Public Overridable Property CustomerShipToEmail As String

    <DataMember()>
    Public Overridable Property CustomerShipToInternetAddress As String

    <DataMember()>
    Public Overridable Property CustomerShipToRating As String

    <DataMember()>
    Public Overridable Property CustomerShipToComment As String

    <DataMember()>
    Public Overridable Property InvoiceCheckNumber As String

    <DataMember()>
    Public Overridable Property InvoiceItemNumber As String

    <DataMember()>
    Public Overridable Property InvoiceItemQuantity As Integer

    <DataMember()>
    Public Overridable Property InvoiceCost As Double

    <DataMember()>
    Public Overridable Property InvoiceCheckReceivedDate As Nullable(Of DateTime)

    <DataMember()>
    Public Overridable Property InvoiceComment As String

    <DataMember()>
    Public Overridable Property InvoiceState As String

    ''' <summary>
    ''' Unlike every other property here, this one is not Overridable, so a derived type cannot
    ''' override it.
    ''' </summary>
    <DataMember()>
    Public Property ShipToAddressType As Integer

    ''' <summary>
    ''' The instance goes to the service unchanged and with no null check, and the service's Integer
    ''' result is returned as is.
    ''' </summary>
    Public Shared Function SaveCAPOrder(CAPOrder As CAPOrderData) As Integer
        Return DataServicesFactory.GetInventoryDataservice().AddOrInsertCAPOrderData(CAPOrder)
    End Function

    Public Shared Function FindFoodInstrumentIDListWithCAPOrdersSent(FoodInstrumentIDList As List(Of Integer)) As List(Of Integer)
        ' Starting at Nothing means callers get Nothing, not an empty list, when the service
        ' returns Nothing or no rows.
        Dim ret As List(Of Integer) = Nothing
        Dim capOrder = DataServicesFactory.GetInventoryDataservice().GetCAPOrderDataByFoodInstrumentIDList(FoodInstrumentIDList)
        If capOrder IsNot Nothing AndAlso capOrder.Count > 0 Then
            ' VB string equality treats a Nothing status as "", so it is kept. For example, rows
            ' (101, "W"), (102, "S") and (103, Nothing) give [102, 103]. No Distinct is applied,
            ' so an ID with several qualifying rows appears once per row. If every row is "W", the
            ' result is an empty list rather than Nothing.
            ret = capOrder.Where(Function(e) Not e.OrderStatus = "W").Select(Function(e) e.FoodInstrumentID).ToList()
        End If
        Return ret
    End Function

End Class
