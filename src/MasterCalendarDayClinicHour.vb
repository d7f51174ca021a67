' Records a clinic's open hours on one master calendar day, linked by MasterCalendarDayID, with
' its time span coming from TimespanModelBase.
Imports System.Runtime.Serialization

<DataContract()>
Public Class MasterCalendarDayClinicHour
    Inherits TimespanModelBase

#Region "Property"
    Private m_MasterCalendarDayID As Integer
    <DataMember()>
    Public Property MasterCalendarDayID As Integer
        Get
            Return m_MasterCalendarDayID
        End Get
        Set(value As Integer)
            m_MasterCalendarDayID = value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Returns each selected date paired with that date's clinic hours, fetched through the
    ''' appointment data service.
    ''' </summary>
    Public Shared Function GetMasterCalendarDayClinicHoursForSelectedDates(ClinicId As Integer, SelectedDates As List(Of Date)) As List(Of Tuple(Of Date, List(Of MasterCalendarDayClinicHour)))
        Return DataServicesFactory.GetAppointmentDataService.GetMasterCalendarDayClinicHoursForSelectedDates(ClinicId, SelectedDates)
    End Function
End Class
