' Holds one operational period of a clinic as a data-contract and binary-serializable record. It
' is linked by ClinicID and has a required start date plus optional close and close-completion
' dates. It holds data only and has no behavior of its own.
Imports System.Runtime.Serialization

<DataContract()>
<Serializable()>
Public Class ClinicOperationalPeriod : Inherits ModelBase

#Region " Data Members "
    Private _ClinicID As Int32
    Private _StartDate As DateTime
    ''' <summary>
    ''' Nullable, so a period can exist with no close date recorded. CloseCompletionDate is set
    ''' separately, so it can be empty while CloseDate has a value.
    ''' </summary>
    Private _CloseDate As DateTime?
    Private _CloseCompletionDate As DateTime?

#End Region


#Region " Properties "

    <DataMember()> _
    Public Property ClinicID As Int32
        Get
            Return _ClinicID
        End Get
        Set(value As Int32)
            _ClinicID = value
        End Set
    End Property
    <DataMember()> _
    Public Property StartDate As DateTime
        Get
            Return _StartDate
        End Get
        Set(value As DateTime)
            _StartDate = value
        End Set
    End Property

    <DataMember()> _
    Public Property CloseDate As DateTime?
        Get
            Return _CloseDate
        End Get
        Set(value As DateTime?)
            _CloseDate = value
        End Set
    End Property
    <DataMember()> _
    Public Property CloseCompletionDate As DateTime?
        Get
            Return _CloseCompletionDate
        End Get
        Set(value As DateTime?)
            _CloseCompletionDate = value
        End Set
    End Property

#End Region
End Class
