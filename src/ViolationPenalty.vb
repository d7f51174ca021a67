' Holds one penalty row for a violation: the occurrence it applies to, an optional fine,
' disqualification period and sanction points, and yes/no flags for a warning letter, mandatory
' training, permanent disqualification and CMP. Every property is an overridable data member with
' a plain setter. Save and GetViolationPenalty pass the call to the vendor data service from
' DataServicesFactory.
Imports System.Runtime.Serialization

Public Class ViolationPenalty
    Inherits ModelBase
#Region "Scalar Properties"
    ''' <summary>
    ''' When a penalty is added to a Violation's penalty collection, Violation's fixup handler
    ''' overwrites this value with that violation's ID.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property ViolationID() As Integer
        Get
            Return _ViolationID
        End Get
        Set(value As Integer)
            _ViolationID = value
        End Set
    End Property
    Private _ViolationID As Integer


    <DataMember()> _
    Public Overridable Property Occurrence() As Integer
        Get
            Return _Occurrence
        End Get
        Set(value As Integer)
            _Occurrence = value
        End Set
    End Property
    Private _Occurrence As Integer

    ''' <summary>
    ''' The nullable penalty fields let a row leave any measure unset, for example a fine with no
    ''' sanction points.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property Fine() As Nullable(Of Decimal)
        Get
            Return _Fine
        End Get
        Set(value As Nullable(Of Decimal))
            _Fine = value
        End Set
    End Property
    Private _Fine As Nullable(Of Decimal)

    <DataMember()> _
    Public Overridable Property DisqualificationPeriod() As Nullable(Of Integer)
        Get
            Return _DisqualificationPeriod
        End Get
        Set(value As Nullable(Of Integer))
            _DisqualificationPeriod = value
        End Set
    End Property
    Private _DisqualificationPeriod As Nullable(Of Integer)

    <DataMember()> _
    Public Overridable Property SanctionPoints() As Nullable(Of Integer)
        Get
            Return _SanctionPoints
        End Get
        Set(value As Nullable(Of Integer))
            _SanctionPoints = value
        End Set
    End Property
    Private _SanctionPoints As Nullable(Of Integer)

    <DataMember()> _
    Public Overridable Property WarningLetter() As Nullable(Of Boolean)
        Get
            Return _WarningLetter
        End Get
        Set(value As Nullable(Of Boolean))
            _WarningLetter = value
        End Set
    End Property
    Private _WarningLetter As Nullable(Of Boolean)

    <DataMember()> _
    Public Overridable Property MandatoryTraining() As Nullable(Of Boolean)
        Get
            Return _MandatoryTraining
        End Get
        Set(value As Nullable(Of Boolean))
            _MandatoryTraining = value
        End Set
    End Property
    Private _MandatoryTraining As Nullable(Of Boolean)

    <DataMember()> _
    Public Overridable Property PermanentDisqualification() As Nullable(Of Boolean)
        Get
            Return _PermanentDisqualification
        End Get
        Set(value As Nullable(Of Boolean))
            _PermanentDisqualification = value
        End Set
    End Property
    Private _PermanentDisqualification As Nullable(Of Boolean)

    ''' <summary>
    ''' Unlike the other flags, AllowCMP is a plain Boolean, so it is always True or False and
    ''' defaults to False.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property AllowCMP() As Boolean
        Get
            Return _AllowCMP
        End Get
        Set(value As Boolean)
            _AllowCMP = value
        End Set
    End Property
    Private _AllowCMP As Boolean

#End Region

#Region "Custom Functions"
    ''' <summary>
    ''' Returns the object that InsertOrUpdateViolationPenalty gives back rather than this instance,
    ''' so callers should use the return value to see any values the service assigns.
    ''' </summary>
    Public Function Save() As ViolationPenalty
        Return DataServicesFactory.GetVendorDataservice.InsertOrUpdateViolationPenalty(Me)
    End Function

    ''' <summary>
    ''' Loads a single penalty by its own ID through the vendor data service and returns whatever
    ''' the service returns for that ID.
    ''' </summary>
    Public Shared Function GetViolationPenalty(ViolationPenaltyID As Integer) As ViolationPenalty
        Return DataServicesFactory.GetVendorDataservice.GetViolationPenalty(ViolationPenaltyID)
    End Function

#End Region

End Class
