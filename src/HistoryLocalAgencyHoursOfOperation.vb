' Holds one row of a local agency's weekly opening hours, together with its own record ID, the
' agency ID, and who created and last modified it and when. All values are serialized as
' DataMembers, and none is checked or derived here.
Imports System.Runtime.Serialization

<DataContract> _
Public Class HistoryLocalAgencyHoursOfOperation
    Inherits ModelBase

    <DataMember> _
    Public Overridable Property LocalAgencyHoursOfOperationID As Integer
        Get
            Return _LocalAgencyHoursOfOperationID
        End Get
        Set(value As Integer)
            Me._LocalAgencyHoursOfOperationID = value
        End Set
    End Property
    Private _LocalAgencyHoursOfOperationID As Integer
    <DataMember> _
    Public Overridable Property LocalAgencyID As Integer
        Get
            Return _LocalAgencyID
        End Get
        Set(value As Integer)
            Me._LocalAgencyID = value
        End Set
    End Property
    Private _LocalAgencyID As Integer

    <DataMember> _
    Public Overridable Property DayOfWeek As Short

    <DataMember> _
    Public Overridable Property StartTime As Nullable(Of Short)

    <DataMember> _
    Public Overridable Property EndTime As Nullable(Of Short)

    <DataMember> _
    Public Overridable Property Closed As Boolean

    <DataMember> _
    Public Overridable Property LocalAgencyHoursOfOperationCreatedDate As DateTime

    <DataMember> _
    Public Overridable Property LocalAgencyHoursOfOperationCreatedByAppUserID As Integer
        Get
            Return m_LocalAgencyHoursOfOperationcreatedByAppUserID
        End Get
        Set(value As Integer)
            m_LocalAgencyHoursOfOperationcreatedByAppUserID = value
        End Set
    End Property
    Private m_LocalAgencyHoursOfOperationcreatedByAppUserID As Integer

    <DataMember> _
     Public Overridable Property LocalAgencyHoursOfOperationLastModifiedDate As DateTime

    <DataMember> _
    Public Overridable Property LocalAgencyHoursOfOperationLastModifiedByAppUserID As Integer
        Get
            Return m_LocalAgencyHoursOfOperationlastModifiedByAppUserID
        End Get
        Set(value As Integer)
            m_LocalAgencyHoursOfOperationlastModifiedByAppUserID = value
        End Set
    End Property
    Private m_LocalAgencyHoursOfOperationlastModifiedByAppUserID As Integer
    Public Sub Save()
    End Sub
End Class
