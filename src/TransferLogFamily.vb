' Records an individual's move from one family to another. OldFamily and NewFamily load lazily: a
' getter fetches the family by ID from the family data service on first read and caches it, while
' a setter stores the object and copies its ID.
Imports Tormevo.Framework.Model
Imports System.Runtime.Serialization
Imports Tormevo.Framework.DataAccessInterfaces

Public Class TransferLogFamily
    Inherits ModelBase


#Region "Public Overrides Properties"
    Public Property IndividualID As Integer
    Public Property Individual As Individual
    Public Property OldFamilyID As Integer
    Public Property NewFamilyID As Integer
    Public Property NotificationDate As Date?
    <DataMember()>
    Public Property CommentThreadID As Integer?
#End Region

#Region "Public Overrides Methods"
    <DataMember()>
    Public Overridable Property OldFamily() As Family
        Get
            ' An ID of 0 skips the fetch and returns Nothing; if the service returns Nothing, the
            ' next read fetches again.
            If m_OldFamily Is Nothing AndAlso OldFamilyID <> 0 Then
                m_OldFamily = DataServicesFactory.GetFamilyDataservice().GetFamily(OldFamilyID)
            End If
            Return m_OldFamily
        End Get
        Set(ByVal value As Family)
            m_OldFamily = value
            ' Setting Nothing clears the cache but keeps OldFamilyID, so the next read reloads
            ' that family.
            If value IsNot Nothing Then
                OldFamilyID = value.ID
            End If
        End Set
    End Property
    Private m_OldFamily As Family
    <DataMember()>
    Public Overridable Property NewFamily() As Family
        Get
            If m_NewFamily Is Nothing AndAlso NewFamilyID <> 0 Then
                m_NewFamily = DataServicesFactory.GetFamilyDataservice().GetFamily(NewFamilyID)
            End If
            Return m_NewFamily
        End Get
        Set(ByVal value As Family)
            m_NewFamily = value
            If value IsNot Nothing Then
                NewFamilyID = value.ID
            End If
        End Set
    End Property
    Private m_NewFamily As Family

#End Region

End Class
