' Records the wholesale price of a UPC on a given date, with an active flag. Only PriceDate,
' WholesalePrice and IsActive are data members, so the UPC link, whether by object or by UpcID, is
' not part of the serialized contract.
Imports System.Runtime.Serialization

<DataContract()>
Public Class UpcWholesalePrice
    Inherits ModelBase

    Private m_Upc As UPC
    Public Property Upc As UPC
        Get
            Return m_Upc
        End Get
        Set(value As UPC)
            m_Upc = value
        End Set
    End Property

    Private m_PriceDate As Date
    <DataMember()>
    Public Property PriceDate As Date
        Get
            Return m_PriceDate
        End Get
        Set(value As Date)
            m_PriceDate = value
        End Set
    End Property

    Private m_WholesalePrice As Decimal
    <DataMember()>
    Public Property WholesalePrice As Decimal
        Get
            Return m_WholesalePrice
        End Get
        Set(value As Decimal)
            m_WholesalePrice = value
        End Set
    End Property

    ''' <summary>
    ''' Starts as True, so a newly constructed price is active until cleared. DataContractSerializer
    ''' does not run field initializers, so a deserialized instance gets this value only from the
    ''' serialized data.
    ''' </summary>
    Private m_IsActive As Boolean = True
    <DataMember()>
    Public Property IsActive As Boolean
        Get
            Return m_IsActive
        End Get
        Set(value As Boolean)
            m_IsActive = value
        End Set
    End Property

    Private m_UpcID As Integer
    Public Property UpcID As Integer
        Get
            Return m_UpcID
        End Get
        Set(value As Integer)
            m_UpcID = value
        End Set
    End Property


End Class
