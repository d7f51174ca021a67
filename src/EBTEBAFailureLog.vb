' Records one EBT/EBA communication failure for a family, an individual or a mock participant,
' with flags for whether the communication later succeeded and timestamps for the error and the
' success. EbtErrorCode turns the numeric ctEBTErrorCodeID into its code text through the shared
' configuration lookup.
Imports System.Runtime.Serialization
Imports Tormevo.Model.Lookup

Public Class EBTEBAFailureLog
    Inherits ModelBase

#Region "Properties"

    <DataMember()>
    Public Property FamilyID As Nullable(Of Integer)

    <DataMember()>
    Public Property IndividualID As Nullable(Of Integer)

    <DataMember()>
    Public Property MockParticipantID As Nullable(Of Integer)

    <DataMember()>
    Public Property IsEBAActive As Boolean

    <DataMember()>
    Public Property IsCreate As Boolean

    <DataMember()>
    Public Property ctEBTErrorCodeID As Integer

    <DataMember()>
    Public Property IsSuccessfullyCommunicated As Boolean

    <DataMember()>
    Public Property ErrorDateTime As Nullable(Of DateTime)

    <DataMember()>
    Public Property SuccessfulDateTime As Nullable(Of DateTime)

#End Region

    Public ReadOnly Property EbtErrorCode As String
        Get
            ' This gives Nothing when no configured code has the matching ID. SingleOrDefault
            ' throws if more than one configured code shares that ID.
            Return Configuration.Current.EBTErrorCodes.Where(Function(o) o.ID = ctEBTErrorCodeID).Select(Function(o) o.ErrorCode).SingleOrDefault()
        End Get
    End Property

#Region "EF constructor"

    Public Sub New()

    End Sub

#End Region

End Class
