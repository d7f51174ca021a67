' Defines a lookup entry that links to a risk code, a WIC category and a health condition type,
' each by integer ID. Each link pairs an ID property with an object property. The getter finds the
' object with that ID in a shared list (RiskCode.RiskCodes or the current Configuration) on first
' read and caches it in a private field. The setter stores both the object and its ID. An ID of 0
' means no link, and the getter then returns Nothing without searching.
Imports System.Runtime.Serialization

Namespace Lookup
<Serializable()> _
Public Class HealthCondition
    Inherits LookupBase

    Private m_RiskCode As RiskCode
    Private m_WICCategory As WICCategory
    Private m_HealthConditionType As HealthConditionType

    Public Sub New()
    End Sub

    <DataMember()> _
    Public Property RiskCodeID As Integer

    Public Property RiskCode As RiskCode
        Get
            ' A cached risk code whose ID no longer matches RiskCodeID is dropped first.
            If m_RiskCode IsNot Nothing AndAlso m_RiskCode.ID <> RiskCodeID Then m_RiskCode = Nothing
            ' For example, RiskCodeID 3 with exactly one matching entry caches that entry; no
            ' match, or two matches, makes Single throw InvalidOperationException.
            If m_RiskCode Is Nothing AndAlso RiskCodeID <> 0 Then
                m_RiskCode = (From _Item In RiskCode.RiskCodes
                              Where _Item.ID = RiskCodeID
                              Select _Item).Single

            End If
            Return m_RiskCode
        End Get
        Set(value As RiskCode)
            ' Nothing is rejected with ArgumentException. The ID is stored and the cache is replaced.
            If value IsNot Nothing Then
                RiskCodeID = value.ID
                m_RiskCode = value
            Else
                Throw New ArgumentException
            End If
        End Set
    End Property

    <DataMember()> _
    Public Property WICCategoryID As Integer

    Public Property WICCategory As WICCategory
        Get
            ' Nothing here re-checks the ID, so a category that is already cached stays in place
            ' after WICCategoryID changes until the setter replaces it.
            If m_WICCategory Is Nothing AndAlso WICCategoryID <> 0 Then
                m_WICCategory = (From _Item In Configuration.Current.WICCategories
                                 Where _Item.ID = WICCategoryID
                                 Select _Item).Single
            End If
            Return m_WICCategory
        End Get
        Set(value As WICCategory)
            If value IsNot Nothing Then
                WICCategoryID = value.ID
                m_WICCategory = value
            Else
                Throw New ArgumentException
            End If
        End Set
    End Property

    <DataMember()> _
    Public Property HealthConditionTypeID As Integer

    Public Property HealthConditionType As HealthConditionType
        Get
            ' Same lazy lookup against Configuration.Current.HealthConditionType, also without
            ' re-checking an ID that changes after caching.
            If m_HealthConditionType Is Nothing AndAlso HealthConditionTypeID <> 0 Then
                m_HealthConditionType = (From _Item In Configuration.Current.HealthConditionType
                                         Where _Item.ID = HealthConditionTypeID
                                         Select _Item).Single
            End If
            Return m_HealthConditionType
        End Get
        Set(value As HealthConditionType)
            If value IsNot Nothing Then
                HealthConditionTypeID = value.ID
                m_HealthConditionType = value
            Else
                Throw New ArgumentException
            End If
        End Set
    End Property

    <DataMember()> _
    Public Property IsSubsequent As Boolean

    Public Property CommentThreadID As Nullable(Of Integer)

    ''' <summary>
    ''' CommentTitle and ToString both return Name, so wherever the entry is turned into text it
    ''' shows its name.
    ''' </summary>
    Public ReadOnly Property CommentTitle As String
        Get
            Return Name
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return Name
    End Function

End Class
End Namespace
