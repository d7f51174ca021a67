' Default opening hours for one clinic: the inherited start and end times keyed by ClinicID, with
' no behaviour of its own.
Imports System.Runtime.Serialization

<DataContract()> _
Public Class ClinicDefaultHoursOfOperation : Inherits TimespanModelBase

#Region "Fields"
    Private m_ClinicID As Integer
#End Region

#Region "Properties"

    <DataMember()> _
    Public Property ClinicID() As Integer
        Get
            Return m_ClinicID
        End Get
        Set(ByVal value As Integer)
            m_ClinicID = value
        End Set
    End Property


#End Region

End Class
