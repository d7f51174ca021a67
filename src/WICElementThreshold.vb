' Describes one threshold: a decimal Value together with an operator and a unit of measure, both
' stored as IDs and resolved lazily to lookup objects. Range validation reads these thresholds
' through WICElementThresholds, the list held by Cache, and compares a test value to Value using
' Operator.
Imports System.Runtime.Serialization

<DataContract()>
Public Class WICElementThreshold
    Inherits ModelBase

    <DataMember> Public Property OperatorID() As Integer
    <DataMember> Public Property UnitOfMeasureID() As Integer
    <DataMember> Public Property Description() As String
    <DataMember> Public Property Value() As Decimal
    Public Property [Operator]() As Tormevo.Model.Lookup.Operator
        Get
            ' An OperatorID of 0 counts as unset and returns Nothing. Otherwise Single throws
            ' unless exactly one lookup operator has that ID, and the result is kept so later
            ' reads skip the search.
            If m_Operator Is Nothing AndAlso OperatorID <> 0 Then
                m_Operator = (From _Item In Lookup.Operator.Operators Where _Item.ID = OperatorID).Single
            End If

            Return m_Operator
        End Get
        Set(ByVal value As Tormevo.Model.Lookup.Operator)
            ' Nothing is rejected with ArgumentException, so this setter always writes the ID and
            ' the object together.
            If Not value Is Nothing Then
                OperatorID = value.ID
                m_Operator = value
            Else
                Throw New ArgumentException
            End If
        End Set
    End Property
    Private m_Operator As Tormevo.Model.Lookup.Operator

    <DataMember> Public Property IsPercentile() As Boolean
    Public Property UnitOfMeasure() As Tormevo.Model.Lookup.UnitOfMeasure
        Get
            If m_UnitOfMeasure Is Nothing AndAlso UnitOfMeasureID <> 0 Then
                ' Same lazy lookup as Operator, but searched in
                ' Configuration.Current.UnitOfMeasures.
                m_UnitOfMeasure = (From _Item In Configuration.Current.UnitOfMeasures Where _Item.ID = UnitOfMeasureID).Single
            End If

            Return m_UnitOfMeasure
        End Get
        Set(ByVal value As Tormevo.Model.Lookup.UnitOfMeasure)
            If Not value Is Nothing Then
                UnitOfMeasureID = value.ID
                m_UnitOfMeasure = value
            Else
                Throw New ArgumentException
            End If
        End Set
    End Property
    Private m_UnitOfMeasure As Tormevo.Model.Lookup.UnitOfMeasure


    Public Shared ReadOnly Property WICElementThresholds As IList(Of WICElementThreshold)
        Get
            Return Cache.RetrieveList(Of WICElementThreshold)(0)
        End Get
    End Property

End Class
