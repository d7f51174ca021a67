' Describes one EBT file processing run and asks the redemption data service whether it is
' running, has already succeeded, or should be saved.
Imports System.Runtime.Serialization

Public Class EBTFile
    Inherits ModelBase

#Region "Properties"

    <DataMember()>
    Public Property WICEBTSystemId As Integer

    <DataMember()>
    Public Property ctBatchProcessID As Integer

    <DataMember()>
    Public Property FileSequenceNumber As Integer

    <DataMember()>
    Public Property EBTFileName As String

    <DataMember()>
    Public Property RecordCount As Integer

    <DataMember()>
    Public Property ProcessStartDate As Date

    <DataMember()>
    Public Property ProcessEndDate As Nullable(Of Date)

    <DataMember()>
    Public Property IsSuccessful As Nullable(Of Boolean)

#End Region

#Region "Public Methods"

    Public Function IsFileCurrentlyExecuting() As Boolean
        Return DataServicesFactory.GetRedemptionDataService().IsEBTFileCurrentlyExecuting(Me)
    End Function

    Public Function IsFileAlreadySuccessfullyProcessed() As Boolean
        Return DataServicesFactory.GetRedemptionDataService().IsEBTFileAlreadySuccessfullyProcessed(Me)
    End Function

    Public Function Save() As Boolean
        ' Copies the key returned by the service into ID, so later calls pass this object with
        ' that key.
        Dim EBTFileID = DataServicesFactory.GetRedemptionDataService().SaveEBTFile(Me)
        Me.ID = EBTFileID
        ' A positive key counts as success; 0 or a negative value returns False.
        Return EBTFileID > 0
    End Function

#End Region

End Class
