' Holds an individual ID plus two optional IDs, one Integer? and one Long?, and saves or loads
' these records through the family data service.
Imports System.Collections.Generic
Imports System.Runtime.Serialization

Public Class DisassociateParticipant
    Inherits ModelBase

    Private _IndividualID As Integer = Nothing
    <DataMember()>
    Public Overridable Property IndividualID() As Integer
        Get
            Return _IndividualID
        End Get
        Set(value As Integer)
            _IndividualID = value
        End Set
    End Property

    ''' <summary>
    ''' Both target IDs are nullable, and nothing here requires exactly one of them to be set.
    ''' </summary>
    Private _DisassociateIndividualID As Integer?
    <DataMember()>
    Public Overridable Property DisassociateIndividualID() As Integer?
        Get
            Return _DisassociateIndividualID
        End Get
        Set(value As Integer?)
            _DisassociateIndividualID = value
        End Set
    End Property

    Private _DisassociateOtherStateParticipantID As Long?
    <DataMember()>
    Public Overridable Property DisassociateOtherStateParticipantID() As Long?
        Get
            Return _DisassociateOtherStateParticipantID
        End Get
        Set(value As Long?)
            _DisassociateOtherStateParticipantID = value
        End Set
    End Property

    ''' <summary>
    ''' Overwrites ID with the integer the service returns, so after the call this instance carries
    ''' the service's ID rather than the one it had before.
    ''' </summary>
    Public Sub AddOrUpdate()
        ID = DataServicesFactory.GetFamilyDataservice().AddOrUpdateDisassociateParticipant(Me)
    End Sub

    Public Shared Function GetAllDisassociateParticipantsByIndividualIDs(ByVal Individuals As List(Of Integer)) As IList(Of DisassociateParticipant)
        Return DataServicesFactory.GetFamilyDataservice().GetAllDisassociateParticipantsByIndividualIDs(Individuals)
    End Function

End Class
