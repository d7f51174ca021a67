' Holds a TIP report header (fiscal year, export and import flags, status ID and upload file name)
' and hands all storage and lookup work to services from DataServicesFactory. Save and
' GetTIPReport send the record to and from the vendor data service. The two column lookups pass an
' optional list of IDs to the common data service. CreateFNSFormattedTextFile joins the TXT output
' of every detail row for this report's ID into one string.
Imports System.Runtime.Serialization
Imports System.ComponentModel.DataAnnotations

<DataContract()>
Public Class TIPReport
    Inherits ModelBase

#Region "Properties"

    <DataMember()> _
    Public Overridable Property FiscalYear As Integer
    <DataMember()> _
    Public Overridable Property IsExported As Boolean
    <DataMember()> _
     Public Overridable Property IsImported As Boolean
    <DataMember()> _
    Public Overridable Property ctReportStatusID As Integer
    <DataMember()> _
    Public Overridable Property UploadFilename As String

#End Region

#Region "Methods"
    ''' <summary>
    ''' Callers should keep the returned TIPReport, because nothing from the service's result is
    ''' copied back onto Me.
    ''' </summary>
    Function Save() As TIPReport
        Dim serv = DataServicesFactory.GetVendorDataservice()
        Return serv.InsertOrUpdateTipReport(Me)
    End Function

    Public Shared Function GetTIPReport(ByVal TIPReportID As Integer) As TIPReport
        Dim Tip As New TIPReport
        Tip = DataServicesFactory.GetVendorDataservice.GetTIPReport(TIPReportID)
        Return Tip
    End Function

    Public Shared Function GetTipReportColumns(IsActiveOnly As Boolean, ParamArray TipReportColumnIDs As Integer()) As List(Of Lookup.TipReportColumn)
        ' An absent or empty ID array is sent as Nothing rather than an empty list. For example,
        ' GetTipReportColumns(True) sends Nothing, while GetTipReportColumns(True, 3, 7) sends a
        ' list holding 3 and 7.
        If TipReportColumnIDs Is Nothing OrElse TipReportColumnIDs.Count = 0 Then
            Return DataServicesFactory.GetCommonDataservice.GetTipReportColumns(IsActiveOnly, Nothing)
        Else
            Return DataServicesFactory.GetCommonDataservice.GetTipReportColumns(IsActiveOnly, TipReportColumnIDs.ToList)
        End If
    End Function

    Public Shared Function GetTipReportColumnCalculations(IsActiveOnly As Boolean, ParamArray TipReportColumnCalculationIDs As Integer()) As List(Of Lookup.TipReportColumnCalculation)
        If TipReportColumnCalculationIDs Is Nothing OrElse TipReportColumnCalculationIDs.Count = 0 Then
            Return DataServicesFactory.GetCommonDataservice.GetTipReportColumnCalculations(IsActiveOnly, Nothing)
        Else
            Return DataServicesFactory.GetCommonDataservice.GetTipReportColumnCalculations(IsActiveOnly, TipReportColumnCalculationIDs.ToList)
        End If
    End Function

    Function CreateFNSFormattedTextFile() As String
        ' Details are written in the order GetTIPReportDetails returns them. Flush must come
        ' before ToArray, or buffered text would be missing from the bytes. The bytes are decoded
        ' with the writer's own encoding, so the string matches what was written.
        Using ms As New IO.MemoryStream, sw As New IO.StreamWriter(ms)
            TIPReportDetail.GetTIPReportDetails(ID).ForEach(Sub(d) d.WriteTXT(sw))
            sw.Flush()
            Return sw.Encoding.GetString(ms.ToArray())
        End Using
    End Function

#End Region

End Class
