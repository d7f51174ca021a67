' Holds one link between an appointment type ID and a navigation page ID as a data contract. The
' shared lookup passes a clinic ID to the security data service and returns its result unchanged,
' as a dictionary from integer keys to lists of integers.
Imports System.Runtime.Serialization

<DataContract()>
Partial Public Class AppointmentTypeToNavPage
    Inherits ModelBase

    Private _AppointmentTypeID As Integer
    <DataMember()>
    Public Property AppointmentTypeID As Integer
        Get
            Return Me._AppointmentTypeID
        End Get
        Set(value As Integer)
            Me._AppointmentTypeID = value
        End Set
    End Property

    Private _NavPageID As Integer
    <DataMember()>
    Public Property NavPageID As Integer
        Get
            Return Me._NavPageID
        End Get
        Set(value As Integer)
            Me._NavPageID = value
        End Set
    End Property

    Public Shared Function GetByClinicID(clinicID As Integer) As Dictionary(Of Integer, List(Of Integer))
        Return DataServicesFactory.GetSecurityDataservice().GetAppointmentTypeToNavPageByClinicID(clinicID)
    End Function

End Class
