Imports System.Runtime.Serialization

''' <summary>
''' Holds a all the populated field on EBTVoidTransaction table.
''' </summary>
<DataContract()> _
Partial Public Class EBTVoidTransaction
    Inherits ModelBase

#Region "Properties"
    Private _FoodInstrumentId As Nullable(Of Integer)
    ''' <summary>
    ''' Gets or sets the Food Instrument Id.
    ''' </summary>
    <DataMember()>
    Public Property FoodInstrumentId() As Nullable(Of Integer)
        Get
            Return _FoodInstrumentId
        End Get
        Set(ByVal value As Nullable(Of Integer))
            _FoodInstrumentId = value
        End Set
    End Property

    Private _EBTVoidID As Nullable(Of Integer)
    ''' <summary>
    ''' Gets or sets the EBT Void ID.
    ''' </summary>
    <DataMember()>
    Public Property EBTVoidID() As Nullable(Of Integer)
        Get
            Return _EBTVoidID
        End Get
        Set(ByVal value As Nullable(Of Integer))
            _EBTVoidID = value
        End Set
    End Property

    Private _SerialNumber As Decimal
    ''' <summary>
    ''' Gets or sets the Serial Number.
    ''' </summary>
    <DataMember()>
    Public Property SerialNumber() As Decimal
        Get
            Return _SerialNumber
        End Get
        Set(value As Decimal)
            _SerialNumber = value
        End Set
    End Property

    Private _ctEBTErrorCodeID As Integer
    ''' <summary>
    ''' Gets or sets the EBT Error Code Id.
    ''' </summary>
    <DataMember()>
    Public Property ctEBTErrorCodeID() As Integer
        Get
            Return _ctEBTErrorCodeID
        End Get
        Set(ByVal value As Integer)
            _ctEBTErrorCodeID = value
        End Set
    End Property

    Private _IsSuccessfullyCommunicated As Boolean
    ''' <summary>
    ''' Gets or sets the value indicating if the transaction was successfully communicated
    ''' </summary>
    <DataMember()>
    Public Property IsSuccessfullyCommunicated() As Boolean
        Get
            Return _IsSuccessfullyCommunicated
        End Get
        Set(ByVal value As Boolean)
            _IsSuccessfullyCommunicated = value
        End Set
    End Property

    Private _ErrorDateTime As Nullable(Of Date)
    ''' <summary>
    ''' Gets or sets the Error Date Time.
    ''' </summary>
    <DataMember()>
    Public Property ErrorDateTime() As Nullable(Of Date)
        Get
            Return _ErrorDateTime
        End Get
        Set(ByVal value As Nullable(Of Date))
            _ErrorDateTime = value
        End Set
    End Property

    Private _SuccessfulDateTime As Nullable(Of Date)
    ''' <summary>
    ''' Gets or sets the Successful Date Time.
    ''' </summary>
    <DataMember()>
    Public Property SuccessfulDateTime() As Nullable(Of Date)
        Get
            Return _SuccessfulDateTime
        End Get
        Set(ByVal value As Nullable(Of Date))
            _SuccessfulDateTime = value
        End Set
    End Property


    Private m_FoodInstrument As FoodInstrument
    ''' <summary>
    ''' Gets or sets the Food Instrument.
    ''' </summary>
    Public Property FoodInstrument() As FoodInstrument
        Get
            ' FoodInstrument and EBTVoid carry no DataMember, so they are not serialised; the
            ' receiving side loads them through these getters. The first read calls the
            ' service and later reads reuse the cached object. Any id with a value triggers a
            ' load, including zero. If the service returns Nothing, every later read calls it
            ' again.
            If m_FoodInstrument Is Nothing AndAlso FoodInstrumentId.HasValue Then
                m_FoodInstrument = FoodInstrument.GetFoodInstrument(FoodInstrumentId.Value)
            End If

            Return m_FoodInstrument
        End Get
        Set(ByVal value As FoodInstrument)
            ' Setting the object does not change FoodInstrumentId, so the two can disagree.
            ' Assigning Nothing makes the next read load again from FoodInstrumentId.
            m_FoodInstrument = value
        End Set
    End Property

    Private m_EBTVoid As EBTVoid
    ''' <summary>
    ''' Gets or sets the EBT Void
    ''' </summary>
    Public Property EBTVoid() As EBTVoid
        Get
            ' EBTVoidID is nullable. When it is Nothing the lifted comparison gives Nothing,
            ' which If treats as False, so .Value below is reached only with a positive id.
            ' Unlike FoodInstrument, zero or negative ids never load.
            If m_EBTVoid Is Nothing AndAlso EBTVoidID > 0 Then
                m_EBTVoid = EBTVoid.GetEBTVoidbyId(EBTVoidID.Value)
            End If

            Return m_EBTVoid
        End Get
        Set(ByVal value As EBTVoid)
            ' As with FoodInstrument, EBTVoidID is not updated by this setter.
            m_EBTVoid = value
        End Set
    End Property

#End Region
#Region "Methods"

#Region "Static Methods"
    ''' <summary>
    ''' Calculates the count of the successful EBT food void transactions
    ''' for the given state agency and participation month.
    ''' </summary>
    Public Shared Function CalculateEbtFoodVoidedCount(ByVal stateAgencyID As Integer, ByVal participationMonthID As Integer) As Integer
        Return DataServicesFactory.GetFoodDataService().CalculateEbtFoodVoidedCount(stateAgencyID, participationMonthID)
    End Function

    ''' <summary>
    ''' Get the EBT Void Transaction object.
    ''' </summary>
    Public Shared Function GetEBTVoidTransactionbyId(ByVal id As Integer) As EBTVoidTransaction
        Return DataServicesFactory.GetFoodDataService().GetEBTVoidTransactionbyId(id)
    End Function

    ''' <summary>
    ''' Returns True if the given Food Instrument contains a Failure Void EBT Void Transaction
    ''' </summary>
    Public Shared Function CheckifFoodInstrumentcontainsFailureVoidTransaction(ByVal foodInstrumentId As Integer) As Boolean
        Return DataServicesFactory.GetFoodDataService().CheckifFoodInstrumentcontainsFailureVoidTransaction(foodInstrumentId)
    End Function
    ''' <summary>
    ''' Takes a list of Food Instrument IDs and returns a subset list of all Food Instrument IDs that contain 1 or more EBT Failure Void Transactions for those Food Instrument IDs.
    ''' </summary>
    ''' <param name="FoodInstrumentIDList"></param>
    ''' <returns>A subset list of Food Instrument IDs from the given list of Food Instrument IDs.  The subset list contains Food Instrument IDs that have 1 or more associated Failed EBT Void Transactions.</returns>
    Public Shared Function GetFoodInstrumentIDListWithFailedEBTVoidTransactions(ByVal FoodInstrumentIDList As List(Of Integer)) As List(Of Integer)
        Return DataServicesFactory.GetFoodDataService().GetFoodInstrumentIDListWithFailedEBTVoidTransactions(FoodInstrumentIDList)
    End Function
#End Region

#End Region

End Class
