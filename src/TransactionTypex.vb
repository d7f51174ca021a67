' Holds a transaction type's name and display order as data-contract model fields, each exposed
' through a plain get/set property marked as a serialized data member.
Imports System.Runtime.Serialization

<DataContract>
Public Class TransactionTypex
    Inherits ModelBase

    ''' <summary>
    ''' Neither setter validates its value, so DisplayOrder starts at 0 and Name at Nothing until
    ''' assigned.
    ''' </summary>
    Private m_DisplayOrder As Integer
    Private m_Name As String

#Region "Public Properties"
    <DataMember>
    Public Overridable Overloads Property DisplayOrder As Integer
        Get
            Return m_DisplayOrder
        End Get
        Set(value As Integer)
            m_DisplayOrder = value
        End Set
    End Property

    <DataMember>
    Public Property Name As String
        Get
            Return m_Name
        End Get
        Set(value As String)
            m_Name = value
        End Set
    End Property

#End Region

End Class
