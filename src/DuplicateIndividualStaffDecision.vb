' Data contract recording a staff decision on a possible duplicate individual: the individual
' selected, the individual created, the decision as free text, and the staff ID. It has no
' behavior of its own, and every property is a plain serialized field.
Imports System.Runtime.Serialization

<DataContract()> Public Class DuplicateIndividualStaffDecision
    Inherits ModelBase

    ''' <summary>
    ''' Both individual IDs are nullable, so either can be carried with no value. WICStaffID is a
    ''' plain Integer and defaults to 0.
    ''' </summary>
    Private _SelectedIndividualID As Nullable(Of Integer)
    <DataMember()> Public Property SelectedIndividualID() As Nullable(Of Integer)
        Get
            Return _SelectedIndividualID
        End Get
        Set(ByVal value As Nullable(Of Integer))
            _SelectedIndividualID = value
        End Set
    End Property

    Private _CreatedIndividualID As Nullable(Of Integer)
    <DataMember()> Public Property CreatedIndividualID() As Nullable(Of Integer)
        Get
            Return _CreatedIndividualID
        End Get
        Set(ByVal value As Nullable(Of Integer))
            _CreatedIndividualID = value
        End Set
    End Property

    Private _DecisionMade As String
    <DataMember()> Public Property DecisionMade() As String
        Get
            Return _DecisionMade
        End Get
        Set(ByVal value As String)
            _DecisionMade = value
        End Set
    End Property


    Private _WICStaffID As Integer
    <DataMember()> Public Property WICStaffID() As Integer
        Get
            Return _WICStaffID
        End Get
        Set(ByVal value As Integer)
            _WICStaffID = value
        End Set
    End Property

End Class
