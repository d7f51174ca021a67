' Links an appointment type to a WIC category and is serialized as the two IDs. The WICCategory
' object is resolved on demand from Configuration.Current.WICCategories and then cached.
Option Explicit On
Option Strict On
Option Infer Off

Imports System
Imports System.Runtime.Serialization


<DataContract()> _
Public Class AppointmentTypeWicCategory : Inherits ModelBase

#Region "Fields"

Private m_AppointmentTypeID As Integer
Private m_ctWICCategoryID As Integer
Private m_WICCategory As Lookup.WICCategory

#End Region

#Region "Properties"

    <DataMember()> _
    Public Property AppointmentTypeID() As Integer
        Get
            Return m_AppointmentTypeID
        End Get
        Set(ByVal value As Integer)
            m_AppointmentTypeID = value
        End Set
    End Property

    <DataMember()> _
    Public Property ctWICCategoryID() As Integer
        Get
            Return m_ctWICCategoryID
        End Get
        Set(ByVal value As Integer)
            m_ctWICCategoryID = value
        End Set
    End Property

    Public Property WICCategory() As Lookup.WICCategory
        Get
            If m_ctWICCategoryID <> 0 AndAlso _
                m_WICCategory Is Nothing Then
                ' Single throws when no configured category has this ID, or when more than one
                ' does. An ID of 0 skips the lookup, and once a category is cached, later changes
                ' to ctWICCategoryID do not refresh it.
                m_WICCategory = (From x In Configuration.Current.WICCategories Where x.ID = m_ctWICCategoryID).Single
            End If
            Return m_WICCategory
        End Get
        Set(ByVal Value As Lookup.WICCategory)
            m_WICCategory = Value
            If m_WICCategory IsNot Nothing Then m_ctWICCategoryID = m_WICCategory.ID
          End Set
    End Property

#End Region

End Class
