' Holds one certification's period, status flags and two lookup keys, each key paired with an
' object that is resolved lazily. WICCategory and PriorityLevel read their entries from the
' current configuration only when first requested. Only the integer IDs carry DataMember, so
' serialization carries the keys, and the objects are looked up again when read after
' deserialization.
Imports System.Runtime.Serialization

<DataContract()>
Public Class CertificationDetail
    Inherits ModelBase
    <DataMember()>
    Public Property StartDate As Date

    <DataMember()>
    Public Property EndDate As Date

    Private m_WICCategoryID As Integer
    <DataMember()>
    Public Property WICCategoryID As Integer
        Get
            Return m_WICCategoryID
        End Get
        Set(value As Integer)
            m_WICCategoryID = value
        End Set
    End Property

    Private m_WICCategory As Lookup.WICCategory
    Public Property WICCategory() As Lookup.WICCategory
        Get
            ' Resolves once and then keeps the result. An ID of zero or less returns Nothing.
            ' Single throws when the configuration holds no entry, or several entries, with that
            ' ID. Changing WICCategoryID later does not clear an object already cached here.
            If m_WICCategory Is Nothing AndAlso m_WICCategoryID > 0 Then
                m_WICCategory = Configuration.Current.WICCategories.Where(Function(_C) _C.ID = m_WICCategoryID).Single()
            End If
            Return m_WICCategory
        End Get
        Set(value As Lookup.WICCategory)
            m_WICCategory = value
            ' Assigning Nothing clears the object but keeps the old ID, so the next read looks it
            ' up again from that ID.
            If value IsNot Nothing Then
                m_WICCategoryID = value.ID
            End If
        End Set
    End Property

    <DataMember()>
    Public Property IsActive As Boolean

    <DataMember()>
    Public Property IsHighRisk As Boolean

    Private m_PriorityLevelID As Integer
    <DataMember()>
    Public Property PriorityLevelID As Integer
        Get
            Return m_PriorityLevelID
        End Get
        Set(value As Integer)
            m_PriorityLevelID = value
        End Set
    End Property

    Private m_PriorityLevel As Lookup.PriorityLevel
    Public Property PriorityLevel() As Lookup.PriorityLevel
        Get
            ' Follows the same lookup rules as WICCategory, but against the configured priority
            ' levels.
            If m_PriorityLevel Is Nothing AndAlso m_PriorityLevelID > 0 Then
                m_PriorityLevel = Configuration.Current.PriorityLevels.Where(Function(_P) _P.ID = m_PriorityLevelID).Single()
            End If
            Return m_PriorityLevel
        End Get
        Set(value As Lookup.PriorityLevel)
            m_PriorityLevel = value
            If value IsNot Nothing Then
                m_PriorityLevelID = value.ID
            End If
        End Set
    End Property

    <DataMember()>
    Public Property IsOnWaitList As Boolean

    <DataMember()>
    Public Property IsVOC As Boolean

    <DataMember()>
    Public Property IsExtended As Boolean

End Class
