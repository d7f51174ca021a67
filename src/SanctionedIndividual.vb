' Data contract linking an individual to a case sanction, with an active flag and an optional end
' date. Shared methods save or read a sanction's individuals through the family data service.
' These methods work on lists keyed by the sanction ID rather than on instances of this class.
Imports System.Runtime.Serialization

<DataContract()> Public Class SanctionedIndividual
    Inherits ModelBase

#Region "properties"
    Private _CaseSanctionID As Integer
    <DataMember()> Public Overridable Property CaseSanctionID() As Integer
        Get
            Return _CaseSanctionID
        End Get
        Set(ByVal value As Integer)
            _CaseSanctionID = value
        End Set
    End Property

    Private _IndividualID As Integer
    <DataMember()> Public Overridable Property IndividualID() As Integer
        Get
            Return _IndividualID
        End Get
        Set(ByVal value As Integer)
            _IndividualID = value
        End Set
    End Property

    Private _Active As Nullable(Of Boolean)
    <DataMember()> Public Overridable Property Active() As Nullable(Of Boolean)
        Get
            Return _Active
        End Get
        Set(ByVal value As Nullable(Of Boolean))
            _Active = value
        End Set
    End Property

    Private _EndDate As Nullable(Of Date)
    <DataMember()> Public Overridable Property EndDate() As Nullable(Of Date)
        Get
            Return _EndDate
        End Get
        Set(ByVal value As Nullable(Of Date))
            _EndDate = value
        End Set
    End Property
#End Region

#Region " data calls "
    ''' <summary>
    ''' Sends the whole ID list for one sanction in a single call. How existing rows are replaced or
    ''' merged is left to the service.
    ''' </summary>
    Public Shared Sub SaveSanctionedIndividuals(_IDs As List(Of Integer), _CaseSanctionID As Integer)
        DataServicesFactory.GetFamilyDataservice().SaveSanctionedIndividuals(_IDs, _CaseSanctionID)
    End Sub

    ''' <summary>
    ''' Returns strings rather than instances. GetSanctionedIndividualIDs returns the same
    ''' sanction's individuals as integer IDs.
    ''' </summary>
    Public Shared Function GetSanctionedIndividuals(_CaseSanctionID As Integer) As List(Of String)
        Return DataServicesFactory.GetFamilyDataservice().GetSanctionedIndividuals(_CaseSanctionID)
    End Function

    Public Shared Function GetSanctionedIndividualIDs(_CaseSanctionID As Integer) As List(Of Integer)
        Return DataServicesFactory.GetFamilyDataservice().GetSanctionedIndividualIDs(_CaseSanctionID)
    End Function

#End Region

End Class
