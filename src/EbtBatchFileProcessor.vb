' Base class that builds one EBT batch XML file, logs its progress, then saves, sends and archives
' it. A subclass sets FileName, BatchProcessID and BatchGroup in its constructor. It implements
' GenerateData to add rows to BatchData and to set IsSuccessful, RecordCount, BatchProcessError
' and InnerException. GenerateFile runs GenerateData between two log writes and stops unless
' generation succeeded. It then hands the file to the redemption data service and, after a
' successful send, advances the stored sequence counter that the next file's header number is read
' from. Dispose releases BatchData.
Option Strict On

Imports Tormevo.Utilities.Interfaces
Imports Tormevo.Web.Common.Security
Imports System.Data.SqlClient

Public MustInherit Class EbtBatchFileProcessor
    Implements IDisposable

#Region "Private Member Variables"

    Private m_FileDirectory As String = System.Configuration.ConfigurationManager.AppSettings("UploadedDirectory")
    Private m_FullPath As String

#End Region

#Region "Constructor"

    Protected Sub New()
        ' The base constructor runs before any subclass constructor body, so BatchData already
        ' exists when a subclass's GenerateData adds rows to its tables.
        BatchData = New MIStoEBTBatchFile()
    End Sub

#End Region

#Region "Properties"

    ''' <summary>
    ''' Each subclass supplies its own message type code; the category/subcategory processor returns
    ''' "9400".
    ''' </summary>
    Protected MustOverride ReadOnly Property MessageType As String

    Protected Property BatchData As MIStoEBTBatchFile
    Protected Property MessageVersion As String

    Protected Property FileSequenceNumber As Long

    Protected Property RejectedCount As Long

    Public Property WicStateAgencyID As String

    Public Property WicEbtSystemID As Short

    Public Property FileName As String

    Public Property IsSuccessful As Boolean

    Public Property InnerException As String

    Public Property BatchProcessID As Int32

    Public Property BatchGroup As Int32

    Public Property RecordCount As Int32

    Public Property BatchProcessError As Int32

    Public Property SecureFTP As Boolean

#End Region

#Region "Private Methods"


#End Region

#Region "Protected Methods"

    ''' <summary>
    ''' The first LogBatchProcess call records the state before generation. The second repeats the
    ''' call with the same log ID variable after GenerateData has filled in success, error, message
    ''' and record count.
    ''' </summary>
    Public Sub GenerateFile()

        Dim BatchProcessLogId As Integer = 0
        Dim RecordCountLogId As Integer = 0

        'Insert the log information for reporting.
        Call DataServicesFactory.GetRedemptionDataService().LogBatchProcess(BatchProcessLogId, Me.BatchProcessID, Me.BatchProcessError, Me.FileName, Me.InnerException, Me.RecordCount, Me.IsSuccessful)

        Call GenerateData()

        'Updating the log information for reporting.
        Call DataServicesFactory.GetRedemptionDataService().LogBatchProcess(BatchProcessLogId, Me.BatchProcessID, Me.BatchProcessError, Me.FileName, Me.InnerException, Me.RecordCount, Me.IsSuccessful)

        ' When generation failed or found no data, nothing is saved, sent or archived.
        If Not (Me.IsSuccessful) Or Me.BatchProcessError = BatchProcessing.BatchProcessError.NODATAFOUND Then
            Return
        End If

        ' The send and archive steps are logged under the process ID after the one used for
        ' generation.
        Me.BatchProcessID = Me.BatchProcessID + 1

        Try

            'Inserting the logs with IsSucess as False, since we do not know it is success or failure.
            Call DataServicesFactory.GetRedemptionDataService().LogBatchProcess(RecordCountLogId, Me.BatchProcessID, 0, Me.FileName, Nothing, Me.RecordCount, False)

            ' The XML is written from BatchData under FileName before sending, and the send step
            ' works from that file name alone.
            Call DataServicesFactory.GetRedemptionDataService().SaveXMLResponseFile(Me.FileName, BatchData)

            Dim result = DataServicesFactory.GetRedemptionDataService().SendXMLResponseFile(Me.FileName)

            ' Item1 of the send result is the success flag and Item2 the error text logged on
            ' failure.
            If (result.Item1) = True Then

                Dim archiveResult = ArchiveFile()

                'Generate the sequence number once file is marked as archieved.
                Call GenerateSequenceNumber()

                ' The sequence counter has already been advanced at this point, so a file that was
                ' sent but failed to archive still uses up its sequence number.
                If (archiveResult.Item1 = False) Then

                    Call DataServicesFactory.GetRedemptionDataService().LogBatchProcess(RecordCountLogId, Me.BatchProcessID,
                                                                                                   BatchProcessing.BatchProcessError.ARCHIVEFILEERROR, Me.FileName, archiveResult.Item2, Me.RecordCount, False)
                Else

                    Call DataServicesFactory.GetRedemptionDataService().LogBatchProcess(RecordCountLogId, Me.BatchProcessID, BatchProcessing.BatchProcessError.NONE,
                        Me.FileName, Nothing, Me.RecordCount, True)

                End If

            Else
                Call DataServicesFactory.GetRedemptionDataService().LogBatchProcess(RecordCountLogId, Me.BatchProcessID,
                  BatchProcessing.BatchProcessError.SENDFILEERROR, Me.FileName, result.Item2, Me.RecordCount, False)
            End If

        Catch ex As Exception
            'If the process fails while sending the file, just insert the file name processed for tracking once it is sent then error will have the potential to send the files.

            Call DataServicesFactory.GetRedemptionDataService().LogBatchProcess(RecordCountLogId, Me.BatchProcessID,
                            BatchProcessing.BatchProcessError.SENDFILEERROR, Me.FileName, ex.ToString(), 0, False)
        End Try

    End Sub

    ''' <summary>
    ''' Must fill BatchData, usually ending with GenerateHeader, and must set IsSuccessful,
    ''' RecordCount and BatchProcessError, because GenerateFile decides whether to send from them.
    ''' </summary>
    Protected MustOverride Sub GenerateData()

    ''' <summary>
    ''' The parameters share names with the class properties and hide them here, so the header uses
    ''' the values passed in. The configuration flag chooses between the passed state agency ID and
    ''' the code from StateAgencyCodeDefinedByTIG. The timestamp is written in the round-trip "O"
    ''' format.
    ''' </summary>
    Protected Sub GenerateHeader(WicEbtSystemID As Short, MessageType As String, MessageVersion As String,
         WICStateAgencyID As String, WICMISSystemID As Short, TormevoMessageDatetime As DateTime, FileSequenceNumber As Int32, RecordCount As Int32)

        If SystemConfiguration.Current.TransmitEBTStateAgencyIDInBatchFileHeaders Then
            Me.BatchData.BatchFileHeader.
                AddBatchFileHeaderRow(WicEbtSystemID, MessageType, MessageVersion, WICStateAgencyID, WICMISSystemID,
                                      TormevoMessageDatetime.ToString("O"), FileSequenceNumber, RecordCount)
        Else
            Me.BatchData.BatchFileHeader.
                AddBatchFileHeaderRow(WicEbtSystemID, MessageType, MessageVersion, StateAgencyCodeDefinedByTIG(), WICMISSystemID,
                          TormevoMessageDatetime.ToString("O"), FileSequenceNumber, RecordCount)
        End If
    End Sub

    ''' <summary>
    ''' Picks the file name from the configured EBT system and the batch type. The timestamp is 14
    ''' digits with the full year, or 12 digits otherwise. For example, a Gilbarco UPCNTE file
    ''' without the full year becomes twelve digits followed by ".upnxml". The name is fixed when
    ''' this is called, which the subclasses do in their constructors.
    ''' </summary>
    Protected Function GetFileNameFormat(BatchProcessType As Integer) As String
        Dim currentDate As String = Nothing

        If SystemConfiguration.Current.TransmitFullYearInEBTBatchFileNames Then
            currentDate = TormevoDateTime.ToString("yyyyMMddHHmmss")
        Else
            currentDate = TormevoDateTime.ToString("yyMMddHHmmss")
        End If

        ' For the ACS Xerox system this branch also sets SecureFTP as a side effect.
        Select Case CType(SystemConfiguration.Current.WICEBTSystemID, Lookup.WICEBTSystemEnum)

            Case Lookup.WICEBTSystemEnum.ACSXerox
                ' Xerox ACS systems require secure FTP servers for upload
                SecureFTP = True

                Select Case BatchProcessType

                    Case Global.Tormevo.Model.BatchProcessType.CATSUBCAT
                        Return "ACS.PROD.CATSUBCAT.D" + currentDate + ".xml"

                    Case Global.Tormevo.Model.BatchProcessType.UPCNTE
                        Return "ACS.PROD.UPCNTE.D" + currentDate + ".xml"

                    Case Global.Tormevo.Model.BatchProcessType.VENDOR
                        Return "ACS.PROD.VENDOR.D" + currentDate + ".xml"

                    Case Global.Tormevo.Model.BatchProcessType.VENDOR_CORP
                        Return "ACS.PROD.VENDORCORP.D" + currentDate + ".xml"

                    Case Global.Tormevo.Model.BatchProcessType.ACHREQUEST
                        Return "ACS.PROD.ACHREQUEST.D" + currentDate + ".xml"

                    Case Else
                        Return String.Empty
                End Select

            Case Lookup.WICEBTSystemEnum.Gilbarco, Lookup.WICEBTSystemEnum.DXC

                Select Case BatchProcessType

                    Case Global.Tormevo.Model.BatchProcessType.CATSUBCAT
                        Return currentDate + ".csxml"

                    Case Global.Tormevo.Model.BatchProcessType.UPCNTE
                        Return currentDate + ".upnxml"

                    Case Global.Tormevo.Model.BatchProcessType.VENDOR
                        Return currentDate + ".wvxml"

                    Case Global.Tormevo.Model.BatchProcessType.VENDOR_CORP
                        Return "wicvencrp_" + currentDate + ".wcxml"

                    Case Global.Tormevo.Model.BatchProcessType.ACHREQUEST
                        Return currentDate + ".achxml"

                    ' VendorProducts has a name only for Gilbarco and DXC; the other systems
                    ' return an empty string for it.
                    Case Global.Tormevo.Model.BatchProcessType.VendorProducts
                        Return currentDate + ".wvxml"

                    Case Else
                        Return String.Empty
                End Select
            Case Lookup.WICEBTSystemEnum.Auxilium

                Select Case BatchProcessType

                    Case Global.Tormevo.Model.BatchProcessType.CATSUBCAT
                        Return "wiccatsub_" + currentDate + ".xml"

                    Case Global.Tormevo.Model.BatchProcessType.UPCNTE
                        Return "wicupcplu_" + currentDate + ".xml"

                    Case Global.Tormevo.Model.BatchProcessType.VENDOR
                        Return "wicvendor_" + currentDate + ".xml"

                    Case Global.Tormevo.Model.BatchProcessType.VENDOR_CORP
                        Return "wicvencrp_" + currentDate + ".xml"

                    Case Global.Tormevo.Model.BatchProcessType.ACHREQUEST
                        Return "wicachpmt_" + currentDate + ".xml"

                    Case Else
                        Return String.Empty

                End Select

        End Select

        ' Reached when the configured system matches none of the cases, so an unsupported system
        ' gets an empty file name.
        Return String.Empty

    End Function

    ''' <summary>
    ''' Maps the configured state FIPS enum to the agency code string used in the header; any state
    ''' not listed falls through to "1".
    ''' </summary>
    Protected Function StateAgencyCodeDefinedByTIG() As String

        Select Case SystemConfiguration.Current.EBTStateFIPSCode

            Case StateFIPSCodeEnum.Alabama

                Return "2"

            Case StateFIPSCodeEnum.California

                Return "7"

            Case StateFIPSCodeEnum.NorthCarolina

                Return "54"

            Case StateFIPSCodeEnum.Virginia

                Return "83"

            Case StateFIPSCodeEnum.WestVirginia

                Return "87"

            Case StateFIPSCodeEnum.Washington

                Return "85"

        End Select

        Return "1"      ' default to Georgia (FIPS Code 13)

    End Function

    ''' <summary>
    ''' Returns the service's (success, message) pair unchanged, so GenerateFile can log the message
    ''' when archiving fails.
    ''' </summary>
    Protected Function ArchiveFile() As Tuple(Of Boolean, String)

        Return DataServicesFactory.GetRedemptionDataService().ArchiveFile(Me.FileName)

    End Function

    ''' <summary>
    ''' Saves the counter keyed by EBT system ID and BatchGroup. Subclasses read it back through
    ''' GetBatchProcessFileCount and add one for the next header's sequence number.
    ''' </summary>
    Private Sub GenerateSequenceNumber()

        Dim processFileCount As New BatchProcessFileCount With {
            .WICEBTSystemID = SystemConfiguration.Current.WICEBTSystemID,
            .BatchGroupID = Me.BatchGroup
        }

        BatchProcessFileCount.SaveOrUpdateBatchProcessCounter(processFileCount)

    End Sub

#End Region

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' BatchData is disposed only on an explicit Dispose call. The flag is set outside the
        ' check, so later calls do nothing.
        If Not Me.disposedValue Then
            If disposing Then
                Me.BatchData.Dispose()
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
