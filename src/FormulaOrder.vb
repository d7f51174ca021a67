' Models one formula order placed with a formula supplier. It holds the tracking number, ordering
' state, requesting user and the linked food instrument and mailing address. AddOrUpdate sends the
' whole object to the food data service and keeps the key that comes back.
Option Explicit On
Option Strict On

Imports System.Runtime.Serialization

Public Class FormulaOrder
    Inherits ModelBase

    <DataMember()>
    Public Property FormulaSupplierID As Integer

    <DataMember()>
    Public Property MailingAddressID As Integer

    <DataMember()>
    Public Property FoodInstrumentID As Integer

    <DataMember()>
    Public Property OrderTrackingNumber As String

    <DataMember()>
    Public Property OrderDateTime As Date?

    <DataMember()>
    Public Property OrderingState As String

    <DataMember()>
    Public Property RequestAppUserID As Integer

    <DataMember()>
    Public Property RequestAppUserName As String

    ''' <summary>
    ''' These properties carry no DataMember marking; they hold participant, clinic and order-line
    ''' details alongside the stored fields.
    ''' </summary>
    Public Property ShipToAddressType As Integer
    Public Property FoodSubcategoryDescription As String
    Public Property FoodSubcategoryID As Integer
    Public Property QuantityOrdered As Integer
    Public Property FamilyID As Integer
    Public Property ClinicID As Integer
    Public Property ParticipantName As String
    Public Property ParticipantID As String
    Public Property ClinicName As String
    Public Property ClinicPhoneNumber As String
    Public Property SalesOrderLineNumber As Integer

    Public Sub AddOrUpdate()
        Me.ID = DataServicesFactory.GetFoodDataService().AddOrUpdateFormulaorder(Me)
    End Sub
End Class
