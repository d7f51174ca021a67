' Links an outreach organization to a state agency, a local agency and a clinic through four
' integer IDs, all serialized as data members. It has no object references or fixups. Its only
' behaviour is a shared finder that passes the organization ID and two optional filters to the
' inventory data service.
Imports System.Runtime.Serialization
Imports System.Collections.Generic
Imports Microsoft.VisualBasic
<DataContract>
Public Class OutreachOrganizationToClinic
    Inherits ModelBase

#Region " Primitive Properties "
    <DataMember>
    Public Overridable Property OutreachOrganizationID() As Integer
        Get
            Return _OutreachOrganizationID
        End Get
        Set(ByVal value As Integer)
            _OutreachOrganizationID = value
        End Set
    End Property
    Private _OutreachOrganizationID As Integer
    ''' <summary>
    ''' All IDs are plain Integer, so an unassigned one reads 0 rather than Nothing.
    ''' </summary>
    <DataMember>
    Public Overridable Property StateAgencyID() As Integer
        Get
            Return _StateAgencyID
        End Get
        Set(ByVal value As Integer)
            _StateAgencyID = value
        End Set
    End Property
    Private _StateAgencyID As Integer
    <DataMember>
    Public Overridable Property LocalAgencyID() As Integer
        Get
            Return _LocalAgencyID
        End Get
        Set(ByVal value As Integer)
            _LocalAgencyID = value
        End Set
    End Property
    Private _LocalAgencyID As Integer
    <DataMember>
    Public Overridable Property ClinicID() As Integer
        Get
            Return _ClinicID
        End Get
        Set(ByVal value As Integer)
            _ClinicID = value
        End Set
    End Property
    Private _ClinicID As Integer
#End Region

#Region " Navigation Properties "
#End Region

#Region " Fixup "
#End Region

#Region " Commands "
#End Region

#Region " Find Methods "
    ''' <summary>
    ''' LocalAgencyID and ClinicID are nullable and forwarded unchanged, so how a Nothing filter
    ''' narrows the results is decided by the service.
    ''' </summary>
    Public Overloads Shared Function GetOutreachOrganizationToClinics(ByVal OutreachOrganizationID As Integer, LocalAgencyID As Integer?, ClinicID As Integer?) As List(Of OutreachOrganizationToClinic)
        Return DataServicesFactory.GetInventoryDataservice().GetOutreachOrganizationToClinics(OutreachOrganizationID, LocalAgencyID, ClinicID)
    End Function
#End Region
End Class
