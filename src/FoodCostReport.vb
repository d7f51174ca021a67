Imports System.Data.Common
Imports System.Data.EntityClient
Imports System.Runtime.Serialization

Imports Tormevo.Framework.ExtensionMethods

<DataContract()> _
Partial Public Class FoodCostReport
    Inherits ModelBase


    ''' <summary>
    ''' Holds one clinic's food cost figures as a data contract. Each property only reads or writes
    ''' its private backing field, with no checks or change logic, so any value, including Nothing
    ''' or a negative number, is stored as given. The DataMember attributes sit on the properties,
    ''' so serialization reads and writes through them rather than through the fields.
    ''' </summary>
    Private _ClinicName As String
    <DataMember()> _
    Public Property ClinicName() As String
        Get
            Return _ClinicName
        End Get
        Set(Value As String)
            _ClinicName = Value
        End Set
    End Property

    ''' <summary>
    ''' Plain Integer, so a report whose clinic ID was never set carries 0 rather than Nothing.
    ''' </summary>
    Private _ClinicID As Integer
    <DataMember()> _
    Public Property ClinicID() As Integer
        Get
             Return _ClinicID
        End Get
        Set(Value As Integer)
            _ClinicID = Value
        End Set
    End Property

    Private _FoodCost As decimal?
    ''' <summary>
    ''' Nullable, so Nothing and 0 are distinct food costs. ParticipantCount is a plain Integer
    ''' whose unset value is 0.
    ''' </summary>
    <DataMember()> _
    Public Property FoodCost() As decimal?
        Get
            Return _FoodCost
        End Get
        Set(value As decimal?)
            _FoodCost = value
        End Set
    End Property

    Private _ParticipantCount As Integer
    <DataMember()> _
    Public Property ParticipantCount() As Integer
        Get
            Return _ParticipantCount
        End Get
        Set(Value As Integer)
            _ParticipantCount = Value
        End Set
    End Property

End Class
