''' <summary>
''' Two data holders with shared lookups through the data sync data service. ForcedCheckIn records a
''' checkout ID, machine name and IP address with last-contact, check-in and last clean-up dates and
''' the checking-in user, and its shared method asks whether a named machine was force checked in.
''' TableMaxRowSizeResult pairs a table name with a maximum row size, and its shared method returns
''' all such sizes as a dictionary. All properties are plain pass-throughs with no validation.
''' </summary>
Public Class ForcedCheckIn
    Inherits ModelBase

#Region "Properties"


    Public Property CheckOutId As Integer
        Get
            Return _CheckOutId
        End Get
        Set(value As Integer)
            _CheckOutId = value
        End Set
    End Property
    Private _CheckOutId As Integer

    Public Property MachineName As String
        Get
            Return _MachineName
        End Get
        Set(value As String)
            _MachineName = value
        End Set
    End Property
    Private _MachineName As String
    Public Property IpAddress As String
        Get
            Return _IpAddress
        End Get
        Set(value As String)
            _IpAddress = value
        End Set
    End Property
    Private _IpAddress As String
    Public Property LastContactDate As DateTime?
        Get
            Return _LastContactDate
        End Get
        Set(value As DateTime?)
            _LastContactDate = value
        End Set
    End Property
    Private _LastContactDate As DateTime?
    ''' <summary>
    ''' Unlike the two nullable dates, CheckInDate cannot be Nothing and is DateTime.MinValue until
    ''' set.
    ''' </summary>
    Public Property CheckInDate As DateTime
        Get
            Return _CheckInDate
        End Get
        Set(value As DateTime)
            _CheckInDate = value
        End Set
    End Property
    Private _CheckInDate As DateTime
    Public Property CheckInByAppUserID As Integer
        Get
            Return _CheckInByAppUserID
        End Get
        Set(value As Integer)
            _CheckInByAppUserID = value
        End Set
    End Property
    Private _CheckInByAppUserID As Integer
    Public Property LastDBCleanUpDate As DateTime?
        Get
            Return _LastDBCleanUpDate
        End Get
        Set(value As DateTime?)
            _LastDBCleanUpDate = value
        End Set
    End Property
    Private _LastDBCleanUpDate As DateTime?
#End Region

#Region "Public methods"
    ''' <summary>
    ''' The name is passed unchanged, and the answer comes entirely from the service.
    ''' </summary>
    Public Shared Function CheckIfMachineWasForceCheckedIn(machineName As String) As Boolean
        Return DataServicesFactory.GetDataSyncDataservice().CheckIfMachineWasForceCheckedIn(machineName)
    End Function

#End Region
End Class
Public Class TableMaxRowSizeResult
    Inherits ModelBase
#Region "Properties"
    Public Property MaxRowSize As Integer
        Get
            Return _MaxRowSize
        End Get
        Set(value As Integer)
            _MaxRowSize = value
        End Set
    End Property
    Private _MaxRowSize As Integer

    Public Property TableName As String
        Get
            Return _TableName
        End Get
        Set(value As String)
            _TableName = value
        End Set
    End Property
    Private _TableName As String
#End Region

#Region "Public methods"
    ''' <summary>
    ''' Returns a dictionary of string keys to integer sizes rather than TableMaxRowSizeResult
    ''' objects, so this class's own properties are not filled by the call.
    ''' </summary>
    Public Shared Function GetAllTableMaxRowSize() As Dictionary(Of String, Integer)
        Return DataServicesFactory.GetDataSyncDataservice().GetAllTableMaxRowSize()
    End Function

#End Region
End Class
