' Links a risk contact to a risk factor by their IDs, and carries a CPA override flag, a comment
' thread ID and a high-risk flag. The RiskContact and RiskFactor properties load their objects
' lazily, from Cache and from RiskFactor.RiskFactors, and their setters copy the object's ID back.
' RiskFactor is a data member but RiskContact is not, so a serialized detail carries the factor
' object and only the contact's ID.
Option Strict On
Option Explicit On

Imports System.Runtime.Serialization

<DataContract()> _
Partial Public Class RiskContactDetail
    Inherits ModelBase

#Region " RiskContactDetail Fields "

    Private _RiskContactID As Integer
    <DataMember()> _
    Public Property RiskContactID() As Integer
        Get
            Return _RiskContactID
        End Get
        Set(ByVal value As Integer)
            _RiskContactID = value
        End Set
    End Property

    Private _RiskFactorID As Integer
    <DataMember()> _
    Public Property RiskFactorID() As Integer
        Get
            Return _RiskFactorID
        End Get
        Set(ByVal value As Integer)
            _RiskFactorID = value
        End Set
    End Property

    ''' <summary>
    ''' Nullable, so "not set" stays distinct from False.
    ''' </summary>
    Private _HasCPAOverridden As Nullable(Of Boolean)
    <DataMember()> _
    Public Property HasCPAOverridden() As Nullable(Of Boolean)
        Get
            Return _HasCPAOverridden
        End Get
        Set(ByVal value As Nullable(Of Boolean))
            _HasCPAOverridden = value
        End Set
    End Property

    ''' <summary>
    ''' Holds Nothing when the detail has no comment thread.
    ''' </summary>
    Private _CommentThreadID As Nullable(Of Integer)
    <DataMember()> _
    Public Property CommentThreadID() As Nullable(Of Integer)
        Get
            Return _CommentThreadID
        End Get
        Set(ByVal value As Nullable(Of Integer))
            _CommentThreadID = value
        End Set
    End Property

    ''' <summary>
    ''' Property to hold Risk Contact
    ''' </summary>
    Public Property RiskContact() As RiskContact
        Get
            ' Only loads when nothing is held and the ID is nonzero, so a zero ID yields Nothing.
            ' Changing RiskContactID directly does not drop a contact already held, which then
            ' keeps being returned.
            If m_RiskContact Is Nothing AndAlso Me.RiskContactID <> 0 Then
                m_RiskContact = Cache.Retrieve(Of RiskContact)(Me.RiskContactID)
            End If
            Return m_RiskContact
        End Get
        Set(ByVal value As RiskContact)
            m_RiskContact = value
            If value IsNot Nothing Then
                ' Assigning Nothing clears the held contact but keeps RiskContactID, so the next
                ' read fetches the same contact from Cache again.
                Me.RiskContactID = value.ID
            End If
        End Set
    End Property
    Private m_RiskContact As RiskContact

    ''' <summary>
    ''' Property to hold Risk Factor for Child or Women
    ''' </summary>
    <DataMember()> _
    Public Property RiskFactor() As RiskFactor
        Get
            ' Because a Nothing assignment keeps RiskFactorID, the next read loads the same factor
            ' again. Single throws unless exactly one factor in RiskFactor.RiskFactors has the ID.
            If m_RiskFactor Is Nothing AndAlso Me.RiskFactorID <> 0 Then
                m_RiskFactor = RiskFactor.RiskFactors.Where(Function(_Item) _Item.ID = Me.RiskFactorID).Single
            End If
            Return m_RiskFactor
        End Get
        Set(ByVal value As RiskFactor)
            ' The setter replaces any factor already loaded and updates RiskFactorID to match.
            ' Nothing clears the loaded factor and keeps the existing RiskFactorID.
            m_RiskFactor = value
            If value IsNot Nothing Then
                Me.RiskFactorID = value.ID
            End If
        End Set
    End Property
    Private m_RiskFactor As RiskFactor

    <DataMember()> _
    Public Property IsHighRisk() As Boolean
        Get
            Return m_IsHighRisk
        End Get
        Set(ByVal value As Boolean)
            m_IsHighRisk = value
        End Set
    End Property
    Private m_IsHighRisk As Boolean

#End Region

#Region " Public Properties/Functions "

    ''' <summary>
    ''' Sets nothing, so both IDs start at 0 and both lazy properties return Nothing until an ID or
    ''' an object is assigned.
    ''' </summary>
    Sub New()
    End Sub

#End Region

End Class
