' Carries one row of EBT activity history as a data contract: failure log ID, time, result,
' message type and error code. It also offers shared calls that read or reprocess that history
' through the food data service. Both read calls use one data-service method that takes a family
' ID and an individual ID, and each passes zero for the ID it does not use.
Imports System.Xml.Serialization
Imports System.Runtime.Serialization

<DataContract()> _
Partial Public Class EBTActivityHistory
    Inherits ModelBase

    Private _FailureLogID As Integer
    <DataMember()> _
    Public Property FailureLogID As Integer
        Get
            Return _FailureLogID
        End Get
        Set(value As Integer)
            _FailureLogID = value
        End Set
    End Property

    Private _DateTime As DateTime
    <DataMember()> _
    Public Property DateTime As DateTime
        Get
            Return _DateTime
        End Get
        Set(value As DateTime)
            _DateTime = value
        End Set
    End Property

    Private _Result As Boolean
    <DataMember()> _
    Public Property Result As Boolean
        Get
            Return _Result
        End Get
        Set(value As Boolean)
            _Result = value
        End Set
    End Property

    Private _messageTypeID As Integer
    <DataMember()> _
    Public Property messageTypeID As Integer
        Get
            Return _messageTypeID
        End Get
        Set(value As Integer)
            _messageTypeID = value
        End Set
    End Property

    Private _ErrorCode As String
    <DataMember()>
    Public Property ErrorCode As String
        Get
            Return _ErrorCode
        End Get
        Set(value As String)
            _ErrorCode = value
        End Set
    End Property

    Public Shared Function GetAllEBTActivityHistory(familyid As Integer) As List(Of EBTActivityHistory)
        Dim ds As IFoodDataService = DataServicesFactory.GetFoodDataService()
        Return ds.GetAllEBTActivityHistoryforFamily(familyid, 0)
    End Function

    Public Shared Function GetFosterChildEBTActivityHistory(IndividualID As Integer) As List(Of EBTActivityHistory)
        Dim ds As IFoodDataService = DataServicesFactory.GetFoodDataService()
        Return ds.GetAllEBTActivityHistoryforFamily(0, IndividualID)
    End Function

    ''' <summary>
    ''' Converts the integer message type with CType, which does not check that the value is a
    ''' defined member of EBTActivityMessageTypeEnum. It returns the data service's string result
    ''' unchanged.
    ''' </summary>
    Public Shared Function ReprocessEBTFailures(FailureLogID As Integer, MessageTypeID As Integer) As String
        Dim ds As IFoodDataService = DataServicesFactory.GetFoodDataService()
        Return ds.ReprocessEBTFailuresByFailureLogID(FailureLogID, CType(MessageTypeID, EBTActivityMessageTypeEnum))
    End Function

End Class
