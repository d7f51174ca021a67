' Holds one proration rule: a LowDay to HighDay range paired with a ProrationPercentage and a
' description, belonging to a ProrationType. The type is held both as an object and as
' ProrationTypeID, and the plain setters never sync them, so callers keep the two consistent. All
' members are data members, so a serialized rule carries its whole ProrationType object.
#Region "Using"

Imports System.Runtime.Serialization

#End Region

<DataContract()> _
Public Class ProrationRule
    Inherits ModelBase

#Region "Constructors"

    Public Sub New()

    End Sub

#End Region

#Region "Public Properties"

    <DataMember()> _
    Public Overridable Property ProrationType() As ProrationType
        Get
            Return Me.m_ProrationType
        End Get
        Set(ByVal value As ProrationType)
            Me.m_ProrationType = value
        End Set
    End Property
    Private m_ProrationType As ProrationType

    <DataMember()> _
    Public Overridable Property LowDay() As Integer
        Get
            Return Me.m_LowDay
        End Get
        Set(ByVal value As Integer)
            Me.m_LowDay = value
        End Set
    End Property
    Private m_LowDay As Integer

    <DataMember()> _
    Public Overridable Property HighDay() As Integer
        Get
            Return Me.m_HighDay
        End Get
        Set(ByVal value As Integer)
            Me.m_HighDay = value
        End Set
    End Property
    Private m_HighDay As Integer

    ''' <summary>
    ''' A Decimal, so the percentage keeps exact decimal digits; whether it runs 0 to 1 or 0 to 100
    ''' is not fixed here.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property ProrationPercentage() As Decimal
        Get
            Return Me.m_ProrationPercentage
        End Get
        Set(ByVal value As Decimal)
            Me.m_ProrationPercentage = value
        End Set
    End Property
    Private m_ProrationPercentage As Decimal

    <DataMember()> _
    Public Overridable Property ProrationDescription() As String
        Get
            Return Me.m_ProrationDescription
        End Get
        Set(ByVal value As String)
            Me.m_ProrationDescription = value
        End Set
    End Property
    Private m_ProrationDescription As String

    <DataMember()> _
    Public Overridable Property ProrationTypeID() As Integer
        Get
            Return Me.m_ProrationTypeID
        End Get
        Set(ByVal value As Integer)
            Me.m_ProrationTypeID = value
        End Set
    End Property
    Private m_ProrationTypeID As Integer


#End Region

End Class
