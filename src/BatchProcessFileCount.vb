' Stores a file count for each pair of BatchGroupID and WICEBTSystemID. Both reads and writes go
' through the redemption data service.
Imports System.Runtime.Serialization

Public Class BatchProcessFileCount
    Inherits ModelBase

#Region " Data Members "

    Private _BatchGroupID As Int32
    Private _WICEBTSystemID As Int32
    Private _Count As Int32

#End Region

#Region " Properties "

    <DataMember()> _
    Public Property BatchGroupID As Int32
        Get
            Return _BatchGroupID
        End Get
        Set(value As Int32)
            _BatchGroupID = value
        End Set
    End Property
    <DataMember()> _
    Public Property WICEBTSystemID As Int32
        Get
            Return _WICEBTSystemID
        End Get
        Set(value As Int32)
            _WICEBTSystemID = value
        End Set
    End Property
    <DataMember()> _
    Public Property Count As Int32
        Get
            Return _Count
        End Get
        Set(value As Int32)
            _Count = value
        End Set
    End Property

#End Region

#Region " Business Methods "

    ''' <summary>
    ''' Passes the counter to the service, which inserts it or updates the existing row in a single
    ''' call.
    ''' </summary>
    Public Shared Sub SaveOrUpdateBatchProcessCounter(ByVal BatchProcessCounter As Model.BatchProcessFileCount)
        DataServicesFactory.GetRedemptionDataService.SaveOrUpdateBatchProcessCounter(BatchProcessCounter)
    End Sub

    ''' <summary>
    ''' Looks up the count by the two keys and returns the service's integer directly, without
    ''' loading a BatchProcessFileCount object.
    ''' </summary>
    Public Shared Function GetBatchProcessFileCount(ByVal BatchGroupID As Integer, ByVal WICEBTSystemID As Integer) As Integer
        Return DataServicesFactory.GetRedemptionDataService.GetBatchProcessFileCount(BatchGroupID, WICEBTSystemID)
    End Function

#End Region

End Class
