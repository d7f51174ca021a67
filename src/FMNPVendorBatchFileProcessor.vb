' Fills the rows and header of the FMNP vendor batch file, message type 9100, on top of
' EbtBatchFileProcessor. The constructors fix the file name, batch process ID and batch group.
' GenerateData then picks a peer group ID, fetches the FMNP vendors and adds one
' WICVendorBatchFile row per vendor to BatchData. It adds the header last, because the header
' needs the final row count. It reports the outcome to the base class through RecordCount,
' IsSuccessful, BatchProcessError and InnerException.
Imports Tormevo.Framework
Imports Tormevo.Framework.Lookup

Public Class FMNPVendorBatchFileProcessor
    Inherits EbtBatchFileProcessor
    ''' <summary>
    ''' Returned by MessageType and also passed directly to GenerateHeader, so both always carry the
    ''' same code.
    ''' </summary>
    Private Const m_MessageType As String = "9100"

    Protected Overrides ReadOnly Property MessageType() As String
        Get
            Return m_MessageType
        End Get
    End Property

    ''' <summary>
    ''' Values start at 1, so Suspended, Disqualified and NotAuthorized take 2, 3 and 4 by implicit
    ''' increment.
    ''' </summary>
    Public Enum EBTVendorStatus
        Authorized = 1
        Suspended
        Disqualified
        NotAuthorized
    End Enum

    ''' <summary>
    ''' File name, process ID and group all come from the FMNPVendorRecord group, and GenerateData
    ''' counts earlier files by that group.
    ''' </summary>
    Public Sub New()
        FileName = GetFileNameFormat(BatchGroupID.FMNPVendorRecord)
        BatchProcessID = Lookup.BatchProcessEnum.GenerateEBTFMNPVendorBatchFile
        BatchGroup = BatchGroupID.FMNPVendorRecord
    End Sub


    ''' <summary>
    ''' Chains to the parameterless constructor first, so the file name and group are set before the
    ''' two IDs are stored.
    ''' </summary>
    Public Sub New(ByVal wicebtsystemid As Short,
                   ByVal wicstateagencyid As String)
        Me.New()
        WicEbtSystemID = wicebtsystemid
        WicStateAgencyID = wicstateagencyid
    End Sub

    Protected Overrides Sub GenerateData()

        Dim WicID As String = String.Empty
        Dim VendorName As String = String.Empty
        Dim VendorStatusID As Short = 0
        Dim VendorAuthorizationStartDate As String
        Dim VendorAuthorizationEndDate As String
        Dim ParentWarehouse As String = Nothing
        Dim VendorOfficeManagerFirstName As String = String.Empty
        Dim Designation As String = String.Empty
        Dim VendorContactFirstName As String = String.Empty
        Dim VendorContactLastName As String = String.Empty
        Dim VendorContactMiddleName As String = Nothing
        Dim VendorContactTitle As String = Nothing
        Dim VendorContactEmailAddress As String = Nothing
        Dim VendorPhysicalStreetAddressLine2 As String = Nothing
        ' These placeholders fill blank vendor fields, but the loop repeats the same literals
        ' inline, so both places must change together.
        Dim VendorPhysicalStreetAddressLine1 As String = "100 Example Street"
        Dim VendorPhysicalCity As String = "Sampleville"
        Dim VendorPhysicalStateAbbreviation As String = "XX"
        Dim VendorPhysicalZipCode As String = "00000"
        Dim VendorPostalStreetAddressLine1 As String = String.Empty
        Dim VendorPostalStreetAddressLine2 As String = Nothing
        Dim VendorPostalCity As String = String.Empty
        Dim VendorPostalStateAbbreviation As String = String.Empty
        Dim VendorPostalZipCode As String = String.Empty
        Dim VendorPrimaryPhoneNumber As String = "8888888888"
        Dim VendorSecondaryPhoneNumber As String = String.Empty
        Dim VendorFax As String = String.Empty
        Dim VendorFarmersMarketIdentifier As String = String.Empty
        Dim VendorAuthorizedFarmersMarketParticipantIdentifier As String = "1"
        Dim VendorAuthorizedFarmersMarketParticipantEndDate As String = Nothing
        ' PeerGroupId stays 0 unless a matching peer group is found; location code 0 and business
        ' type 7 go unchanged into every row.
        Dim PeerGroupId As Short = 0
        Dim VendorLocationCode As Short = 0
        Dim BusinessTypeId As Short = 7

        ' Takes the first peer group, in the order returned, whose name contains "FMNP" or "Peer
        ' Group #50"; Exit For keeps a later match from replacing it. Contains is case-sensitive,
        ' and this lookup sits outside the Try, so any exception here propagates instead of being
        ' recorded as a Data error.
        Dim gettingpeergroup = DataServicesFactory.GetVendorDataservice().GetAllPeerGroups()
        For Each peer In gettingpeergroup
            If peer.Name.Contains("FMNP") OrElse peer.Name.Contains("Peer Group #50") Then
                PeerGroupId = CType(peer.ID, Short)
                Exit For
            End If
        Next

        Dim fmnpvendors As List(Of FMNPVendorForBatchFile)
        ' Also outside the Try, so a failure while fetching vendors propagates to the caller.
        fmnpvendors = DataServicesFactory.GetVendorDataservice().GetFMNPVendorBatchFile()

        ' A null or empty list is reported as NoData, with no rows and no header.
        If Not fmnpvendors Is Nothing AndAlso fmnpvendors.Any Then
            Dim dataRecordCount As Integer = 0
            Dim processCount = BatchProcessFileCount.GetBatchProcessFileCount(BatchGroup, SystemConfiguration.Current.WICEBTSystemID)
            ' Sequence number of this file within the group: no earlier files gives 1, and 4
            ' earlier files give 5.
            Dim fileProcessCount = If(processCount = 0, 1, processCount + 1)
            Try

                ' Exactly one row is added per vendor, and every per-row field is reassigned on
                ' each pass, so no value from one vendor carries into the next.
                For Each vendor In fmnpvendors
                    WicID = vendor.WICId
                    VendorName = vendor.VendorName
                    ' The status ID goes through as given, without being checked against
                    ' EBTVendorStatus.
                    VendorStatusID = CType(vendor.VendorStatusID, Short)
                    VendorAuthorizationStartDate = vendor.VendorAuthorizationStartDate
                    VendorAuthorizationEndDate = vendor.VendorAuthorizationEndDate
                    VendorContactFirstName = vendor.VendorContactFirstName
                    VendorContactLastName = vendor.VendorContactLastName
                    VendorContactEmailAddress = vendor.VendorContactEmailAddress
                    ' A blank field gets the default above.
                    VendorPhysicalStreetAddressLine1 = If(Not String.IsNullOrWhiteSpace(vendor.VendorPhysicalStreetAddressLine1), vendor.VendorPhysicalStreetAddressLine1, "100 Example Street")
                    VendorPhysicalCity = If(Not String.IsNullOrWhiteSpace(vendor.VendorPhysicalCity), vendor.VendorPhysicalCity, "Sampleville")
                    VendorPhysicalStateAbbreviation = If(Not String.IsNullOrWhiteSpace(vendor.VendorPhysicalStateAbbreviation), vendor.VendorPhysicalStateAbbreviation, "XX")
                    VendorPhysicalZipCode = If(Not String.IsNullOrWhiteSpace(vendor.VendorPhysicalZipCode), vendor.VendorPhysicalZipCode, "00000")
                    ' The postal address copies the physical address after defaults are applied,
                    ' so a vendor with a blank city gets Sampleville in both.
                    VendorPostalStreetAddressLine1 = VendorPhysicalStreetAddressLine1
                    VendorPostalCity = VendorPhysicalCity
                    VendorPostalStateAbbreviation = VendorPhysicalStateAbbreviation
                    VendorPostalZipCode = VendorPhysicalZipCode
                    VendorPrimaryPhoneNumber = If(Not String.IsNullOrWhiteSpace(vendor.VendorPrimaryPhoneNumber), vendor.VendorPrimaryPhoneNumber, "8888888888")
                    ' These fields are always sent as Nothing; Designation is never reassigned and
                    ' always goes out as an empty string.
                    ParentWarehouse = Nothing
                    VendorSecondaryPhoneNumber = Nothing
                    VendorFax = Nothing
                    VendorFarmersMarketIdentifier = Nothing
                    VendorAuthorizedFarmersMarketParticipantIdentifier = Nothing
                    VendorOfficeManagerFirstName = Nothing
                    VendorContactTitle = Nothing
                    VendorPostalStreetAddressLine2 = Nothing
                    VendorContactMiddleName = Nothing

                    ' Arguments are positional and must follow the column order of
                    ' WICVendorBatchFile; reordering them would put values into the wrong columns
                    ' without an error wherever the types match.
                    BatchData.WICVendorBatchFile.AddWICVendorBatchFileRow(
                        WicID,
                        VendorName,
                        VendorStatusID,
                        VendorAuthorizationStartDate,
                        VendorAuthorizationEndDate,
                        PeerGroupId,
                        VendorLocationCode,
                        BusinessTypeId,
                        ParentWarehouse,
                        Designation,
                        VendorPrimaryPhoneNumber,
                        VendorOfficeManagerFirstName,
                        VendorContactFirstName,
                        VendorContactLastName,
                        VendorContactMiddleName,
                        VendorContactEmailAddress,
                        VendorContactTitle,
                        VendorPhysicalStreetAddressLine1,
                        VendorPhysicalStreetAddressLine2,
                        VendorPhysicalCity,
                        VendorPhysicalStateAbbreviation,
                        VendorPhysicalZipCode,
                        VendorPostalStreetAddressLine1,
                        VendorPostalStreetAddressLine2,
                        VendorPostalCity,
                        VendorPostalStateAbbreviation,
                        VendorPostalZipCode,
                        VendorSecondaryPhoneNumber,
                        VendorFax,
                        VendorFarmersMarketIdentifier,
                        VendorAuthorizedFarmersMarketParticipantIdentifier,
                        VendorAuthorizedFarmersMarketParticipantEndDate)
                    ' Counts only rows actually added, so the header's count matches the rows.
                    dataRecordCount += 1
                Next


                ' With three vendors, dataRecordCount is 3 here, and the header also carries
                ' fileProcessCount as the file sequence.
                GenerateHeader(SystemConfiguration.Current.WICEBTSystemID, m_MessageType, SystemConfiguration.Current.MessageVersion, SystemConfiguration.Current.EBTStateAgencyID, SystemConfiguration.Current.WICMISSystemID, TormevoDateTime.Now, fileProcessCount, dataRecordCount)
                RecordCount = dataRecordCount
                ' Success is set only after every row and the header have been added.
                IsSuccessful = True
            Catch ex As Exception
                ' Any exception in the loop or the header is recorded as a Data error, and rows
                ' already added remain in BatchData.
                IsSuccessful = False
                InnerException = ex.ToString
                BatchProcessError = BatchProcessErrors.Data
            End Try
        Else
            IsSuccessful = False
            BatchProcessError = BatchProcessErrors.NoData
            ' Cleared so a NoData result carries no exception text.
            InnerException = String.Empty
        End If
    End Sub

End Class
