' Holds one navigation page's display position, scoped by an optional clinic ID and an optional
' state agency ID, together with the page object. The two shared methods read the ordered list for
' a clinic and agency pair from the security data service and send an edited list back to be
' saved.
Imports System
Imports System.Collections.Generic
Imports System.Runtime.Serialization
<Serializable()>
<DataContract()>
Partial Public Class ClinicFunctionOrder
    Inherits ModelBase
    ''' <summary>
    ''' Both this ID and ClinicID are nullable, so a row can leave either one unset.
    ''' </summary>
    Private m_StateAgencyID As Integer?
    <DataMember()>
    Public Property StateAgencyID As Integer?
        Get
            Return m_StateAgencyID
        End Get
        Set
            m_StateAgencyID = Value
        End Set
    End Property

    Private m_ClinicID As Integer?
    <DataMember()>
    Public Property ClinicID As Integer?
        Get
            Return m_ClinicID
        End Get
        Set
            m_ClinicID = Value
        End Set
    End Property
    ''' <summary>
    ''' This ID is not kept in step with NavPage; setting one does not change the other.
    ''' </summary>
    Private m_NavPageID As Integer
    <DataMember()>
    Public Property NavPageID As Integer
        Get
            Return m_NavPageID
        End Get
        Set
            m_NavPageID = Value
        End Set
    End Property

    Private m_DisplayOrder As Integer
    <DataMember()>
    Public Property DisplayOrder As Integer
        Get
            Return m_DisplayOrder
        End Get
        Set
            m_DisplayOrder = Value
        End Set
    End Property
    Public Sub New()

    End Sub

    Private m_NavPage As NavPage
    <DataMember()>
    Public Property NavPage As NavPage
        Get
            Return m_NavPage
        End Get
        Set(value As NavPage)
            m_NavPage = value
        End Set
    End Property

    Public Shared Function GetClinicCertificationFunctionOrders(ClinicID As Integer, StateAgencyID As Integer) As List(Of ClinicFunctionOrder)
        ' ToList turns whatever the service returns into a List for the caller.
        Return DataServicesFactory.GetSecurityDataservice.GetClinicCertificationFunctionOrders(ClinicID, StateAgencyID).ToList
    End Function

    Public Shared Function UpdateStateCertificationFunctionOrder(NavPages As List(Of ClinicFunctionOrder)) As Boolean
        ' The list is passed as it is, and the service's Boolean result is returned unchanged.
        Return DataServicesFactory.GetSecurityDataservice.UpdateStateCertificationFunctionOrder(NavPages)
    End Function
End Class
