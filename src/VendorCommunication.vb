' Log record for a communication sent to a vendor, plus shared helpers that forward to the vendor
' and document-generation data services. The record keeps two links in step: Vendor with VendorID,
' and VendorCommunicationTemplate with TemplateID. Setting a navigation property moves this record
' from the old parent's VendorCommunications collection to the new one's and copies the parent's
' ID into the key. Setting a key to a different ID drops a loaded parent that no longer matches.
' The WriteToCommunicationLog overloads build a fresh record dated today with status Sent.
' Depending on whether there is no message, a text message or a byte message, they hand it to one
' of three data service writes.
Imports System.Net.Mail
Imports Tormevo.Framework.Logging
Imports Tormevo.Web.Common
Imports Tormevo.Utilities.Extensions

Public Class VendorCommunication
    Inherits ModelBase

    ''' <summary>
    ''' Set while either key setter runs, so FixupCommunicationTemplate can tell that a template
    ''' cleared as a side effect of a TemplateID change must not also reset TemplateID to Nothing.
    ''' </summary>
    Private _settingFK As Boolean = False

    Public Overridable Property [Date] As Date

    Public Overridable Property VendorID As Integer
        Get
            Return _VendorID
        End Get
        Set(value As Integer)
            ' Example: Vendor.ID is 5 and VendorID is set to 7; Vendor becomes Nothing, which
            ' removes this record from vendor 5's collection, then _VendorID becomes 7. The
            ' Finally lowers the flag even if that fixup throws.
            Try
                _settingFK = True
                If Not Object.Equals(_VendorID, value) Then
                    If Me.Vendor IsNot Nothing AndAlso Not Object.Equals(Me.Vendor.ID, value) Then
                        Me.Vendor = Nothing
                    End If
                    _VendorID = value
                End If
            Finally
                _settingFK = False
            End Try
        End Set
    End Property
    Private _VendorID As Integer

    Public Overridable Property TemplateID As Nullable(Of Integer)
        Get
            Return _TemplateID
        End Get
        Set(value As Nullable(Of Integer))
            Try
                _settingFK = True
                ' Object.Equals treats two empty nullables as equal, so assigning Nothing when
                ' TemplateID is already Nothing does nothing.
                If Not Object.Equals(_TemplateID, value) Then
                    ' Drops a loaded template whose ID differs from the new one; while _settingFK
                    ' is raised, the fixup this triggers leaves TemplateID alone, and the new
                    ' value is stored below.
                    If Me.VendorCommunicationTemplate IsNot Nothing AndAlso Not Object.Equals(Me.VendorCommunicationTemplate.ID, value) Then
                        Me.VendorCommunicationTemplate = Nothing
                    End If
                    _TemplateID = value
                End If
            Finally
                _settingFK = False
            End Try
        End Set
    End Property
    Private _TemplateID As Nullable(Of Integer)

    Public Overridable Property Subject As String

    Public Property Status As String

    Public Property ToList As String

    Public Property FromList As String

    Public Overridable Property DeliveryTypeID As Nullable(Of Integer)

    Public Overridable Property ArchiveFileName As String

    Public Overridable Property Vendor As Vendor
        Get
            Return _Vendor
        End Get
        Set(value As Vendor)
            ' Reference check: reassigning the same instance skips the fixup.
            If _Vendor IsNot value Then
                ' The old vendor is kept so FixupVendor can take this record out of its
                ' collection.
                Dim previousValue As Vendor = _Vendor
                _Vendor = value
                FixupVendor(previousValue)
            End If
        End Set
    End Property
    Private _Vendor As Vendor

    Public Overridable Property VendorCommunicationTemplate As VendorCommunicationTemplate
        Get
            Return _CommunicationTemplate
        End Get
        Set(value As VendorCommunicationTemplate)
            If _CommunicationTemplate IsNot value Then
                Dim previousValue As VendorCommunicationTemplate = _CommunicationTemplate
                _CommunicationTemplate = value
                FixupCommunicationTemplate(previousValue)
            End If
        End Set
    End Property
    Private _CommunicationTemplate As VendorCommunicationTemplate

    ''' <summary>
    ''' Clearing Vendor only detaches this record from the old vendor; VendorID keeps its value.
    ''' </summary>
    Private Sub FixupVendor(ByVal previousValue As Vendor)
        If previousValue IsNot Nothing AndAlso previousValue.VendorCommunications.Contains(Me) Then
            previousValue.VendorCommunications.Remove(Me)
        End If

        If Me.Vendor IsNot Nothing Then
            If Not Me.Vendor.VendorCommunications.Contains(Me) Then
                Me.Vendor.VendorCommunications.Add(Me)
            End If
            ' Goes through the VendorID setter; since the IDs now match, that setter leaves Vendor
            ' in place.
            If Not Object.Equals(VendorID, Me.Vendor.ID) Then
                VendorID = Me.Vendor.ID
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same steps as FixupVendor, but a template cleared directly also resets TemplateID.
    ''' </summary>
    Private Sub FixupCommunicationTemplate(ByVal previousValue As VendorCommunicationTemplate)
        If previousValue IsNot Nothing AndAlso previousValue.VendorCommunications.Contains(Me) Then
            previousValue.VendorCommunications.Remove(Me)
        End If

        If Me.VendorCommunicationTemplate IsNot Nothing Then
            If Not Me.VendorCommunicationTemplate.VendorCommunications.Contains(Me) Then
                ' When this is the template's own FixupCollection, the add raises its handler,
                ' which assigns this template back here; the setter's IsNot check ends that loop.
                Me.VendorCommunicationTemplate.VendorCommunications.Add(Me)
            End If
            If Not Object.Equals(TemplateID, Me.VendorCommunicationTemplate.ID) Then
                TemplateID = Me.VendorCommunicationTemplate.ID
            End If
        ElseIf Not _settingFK Then
            TemplateID = Nothing
        End If
    End Sub

    Public Shared Function GetVendorCommunication(ID As Integer) As VendorCommunication
        Return DataServicesFactory.GetVendorDataservice.GetVendorCommunication(ID)
    End Function

    Public Shared Function GetCommunicationTemplatesByType(TypeID As Integer) As List(Of VendorCommunicationTemplate)
        Return DataServicesFactory.GetVendorDataservice.GetCommunicationTemplatesByType(TypeID)
    End Function

    Public Shared Function GetCommunicationTemplateByName(Name As String) As VendorCommunicationTemplate
        Return DataServicesFactory.GetVendorDataservice.GetCommunicationTemplateByName(Name)
    End Function

    ''' <summary>
    ''' Fills the Word template at TemplateLocation with the payload through the document-generation
    ''' data service and returns the PDF bytes it produces.
    ''' </summary>
    Public Shared Function GetPDFFromDocumentGenerationDataService(TemplateLocation As String, Payload As Dictionary(Of String, String)) As Byte()
        Dim _PDF() As Byte
        Dim _docDS As IDocumentGenerationDataService = DataServicesFactory.GetDocumentGenerationDataService
        _PDF = _docDS.GeneratePDFFromWord(TemplateLocation, Payload)
        Return _PDF
    End Function

    ''' <summary>
    ''' Plain log entry with no message and no To or From lists.
    ''' </summary>
    Public Shared Sub WriteToCommunicationLog(_VendorID As Integer, _TemplateID As Integer, _Subject As String, _DeliveryTypeID As Integer)

        Dim _log As New VendorCommunication
        ' Now.Date drops the time of day, so entries from the same day share one Date value.
        _log.Date = Now.Date
        _log.VendorID = _VendorID
        _log.TemplateID = _TemplateID
        _log.Subject = _Subject
        _log.DeliveryTypeID = _DeliveryTypeID
        _log.Status = VendorCommunicationStatus.Sent.ToString
        DataServicesFactory.GetVendorDataservice.WriteToCommunicationLog(_log)

    End Sub

    ''' <summary>
    ''' Passes this instance, with whatever Status it now holds, to the same data service write used
    ''' for new log entries.
    ''' </summary>
    Public Sub UpdateStatus()
        DataServicesFactory.GetVendorDataservice.WriteToCommunicationLog(Me)
    End Sub

    ''' <summary>
    ''' Text-message variant; the record and the message go to WriteEmailToCommunicationLog.
    ''' </summary>
    Public Shared Sub WriteToCommunicationLog(_VendorID As Integer, _TemplateID As Integer, _Subject As String, _DeliveryTypeID As Integer, Message As String, ToList As String, FromList As String)

        Dim _log As New VendorCommunication
        _log.Date = Now.Date
        _log.VendorID = _VendorID
        _log.TemplateID = _TemplateID
        _log.Subject = _Subject
        _log.DeliveryTypeID = _DeliveryTypeID
        _log.Status = VendorCommunicationStatus.Sent.ToString
        _log.ToList = ToList
        _log.FromList = FromList
        DataServicesFactory.GetVendorDataservice.WriteEmailToCommunicationLog(_log, Message)

    End Sub


    Public Shared Sub WriteToCommunicationLog(_VendorID As Integer, _TemplateID As Integer, _Subject As String, _DeliveryTypeID As Integer, Message As String)

        ' Fills the To and From lists with empty strings.
        WriteToCommunicationLog(_VendorID, _TemplateID, _Subject, _DeliveryTypeID, Message, String.Empty, String.Empty)

    End Sub

    ''' <summary>
    ''' Byte-message variant. Its parameters take FromList before ToList, the reverse of the text
    ''' overload, so callers must pass them in this order.
    ''' </summary>
    Public Shared Sub WriteToCommunicationLog(_VendorID As Integer, _TemplateID As Integer, _Subject As String, _DeliveryTypeID As Integer, Message() As Byte, FromList As String, ToList As String)


        Dim _log As New VendorCommunication
        ' Takes today's date from TormevoDate rather than from Now.Date as the other overloads do.
        _log.Date = TormevoDate.Today
        _log.VendorID = _VendorID
        _log.TemplateID = _TemplateID
        _log.Subject = _Subject
        _log.DeliveryTypeID = _DeliveryTypeID
        _log.Status = VendorCommunicationStatus.Sent.ToString
        _log.ToList = ToList
        _log.FromList = FromList

        ' The List constructor copies the array, and the data service receives the copy; a Nothing
        ' Message throws ArgumentNullException here.
        Dim PrintToLog As New List(Of Byte)(Message)
        DataServicesFactory.GetVendorDataservice.WritePrintToCommunicationLog(_log, PrintToLog)

    End Sub


    Public Shared Sub WriteToCommunicationLog(_VendorID As Integer, _TemplateID As Integer, _Subject As String, _DeliveryTypeID As Integer, Message() As Byte)

        ' The Byte() type of Message selects the byte overload, with empty From and To lists.
        WriteToCommunicationLog(_VendorID, _TemplateID, _Subject, _DeliveryTypeID, Message, String.Empty, String.Empty)

    End Sub

    Public Shared Function GetArchiveTextFile(ID As Integer) As String
        Return DataServicesFactory.GetVendorDataservice.GetArchiveTextFile(ID)
    End Function

    Public Shared Function GetArchivePDFFile(ID As Integer) As Byte()
        Return DataServicesFactory.GetVendorDataservice.GetArchivePDFFile(ID)
    End Function

    Public Shared Function GetVendorEmailAddressByID(ID As Integer) As String
        Return DataServicesFactory.GetVendorDataservice.GetVendorEmailAddressByID(ID)
    End Function

    ''' <summary>
    ''' Returns the Integer produced by the data service's add-or-update.
    ''' </summary>
    Public Shared Function AddOrUpdateVendorCommunicationTemplate(VendorCommunicationTemplate As VendorCommunicationTemplate) As Integer
        Return DataServicesFactory.GetVendorDataservice.AddOrUpdateVendorCommunicationTemplate(VendorCommunicationTemplate)
    End Function

End Class
