' Serializable record of whether an overpayment communication or email was sent for a food
' instrument. A shared method passes the sent and emailed ID lists and the per-ID overpayment
' amounts to the vendor data service in one call.
Imports System.Runtime.Serialization
Imports System.Collections.Generic
<DataContract()>
Public Class FoodInstrumentOverpaymentComm
    Inherits ModelBase


    'Properties.
    <DataMember()>
    Public Property SerialNumber() As Decimal
    <DataMember()>
    Public Property FoodInstrumentID() As Integer
    <DataMember()>
    Public Property CommunicationSent() As Boolean
    <DataMember()>
    Public Property StateAccountingPreTransactionID() As Nullable(Of Integer)
    <DataMember()>
    Public Property EmailSent() As Boolean


    ''' <summary>
    ''' Arguments pass through unchanged, and the Boolean result comes straight from the data
    ''' service.
    ''' </summary>
    Public Shared Function SaveFoodInstrumentsCommunication(ByVal UserID As Integer?, ByVal StateAgencyID As Integer?, ByVal SentList As List(Of Integer), ByVal EmailList As List(Of Integer), ByVal OverpaymentAmounts As Dictionary(Of Integer, Decimal?)) As Boolean
        Return DataServicesFactory.GetVendorDataservice().SaveFoodInstrumentsCommunication(UserID, StateAgencyID, SentList, EmailList, OverpaymentAmounts)
    End Function


End Class
