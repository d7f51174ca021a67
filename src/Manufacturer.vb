' Represents a manufacturer with name, address parts, type and county. The type is held both as a
' lookup object and as a numeric ID. County is a derived, non-serialized name found by CountyID in
' the full county list and cached after the first match. The shared methods list, save, and check
' name availability through the inventory data service.
Imports System.Runtime.Serialization

<DataContract()>
Public Class Manufacturer
    Inherits ModelBase

#Region " Properties "

    <DataMember()> _
    Public Overridable Property Name As String
        Get
            Return m_Name
        End Get
        Set(ByVal Value As String)
            m_Name = Value
        End Set
    End Property
    Private m_Name As String
    <DataMember()> _
    Public Overridable Property Address1 As String
        Get
            Return m_Address1
        End Get
        Set(ByVal Value As String)
            m_Address1 = Value
        End Set
    End Property
    Private m_Address1 As String
    <DataMember()> _
    Public Overridable Property Address2 As String
        Get
            Return m_Address2
        End Get
        Set(ByVal Value As String)
            m_Address2 = Value
        End Set
    End Property
    Private m_Address2 As String

    <DataMember()> _
    Public Property State As String
        Get
            Return m_State
        End Get
        Set(ByVal Value As String)
            m_State = Value
        End Set
    End Property
    Private m_State As String

    <DataMember()> _
    Public Overridable Property City As String
        Get
            Return m_City
        End Get
        Set(ByVal Value As String)
            m_City = Value
        End Set
    End Property
    Private m_City As String
    <DataMember()> _
    Public Overridable Property Zip As String
        Get
            Return m_Zip
        End Get
        Set(ByVal Value As String)
            m_Zip = Value
        End Set
    End Property
    Private m_Zip As String
    ''' <summary>
    ''' The lookup object and ctManufacturerTypeID are separate values, so setting one does not
    ''' update the other.
    ''' </summary>
    <DataMember()>
    Public Property ManufacturerType As Lookup.ManufacturerType


        Get
            Return m_ManufacturerType
        End Get
        Set(ByVal Value As Lookup.ManufacturerType)
            m_ManufacturerType = Value
        End Set
    End Property
    Private m_ManufacturerType As Lookup.ManufacturerType


    <DataMember()> _
    Public Overridable Property ctManufacturerTypeID As Integer
        Get
            Return m_ctManufacturerTypeID
        End Get
        Set(ByVal Value As Integer)
            m_ctManufacturerTypeID = Value
        End Set
    End Property
    Private m_ctManufacturerTypeID As Integer

    <DataMember()> _
           Public Overridable Property CountyID As Integer
        Get
            Return m_CountyID
        End Get
        Set(ByVal Value As Integer)
            m_CountyID = Value
        End Set
    End Property
    Private m_CountyID As Integer

    ''' <summary>
    ''' Searches every county from Model.County.GetAllCounties for the first whose ID equals
    ''' CountyID and keeps it in m_County for later reads. With no match it returns an empty string
    ''' and keeps nothing, so the search runs again on the next read.
    ''' </summary>
    Public ReadOnly Property County As String
        Get
            If IsNothing(m_County) Then
                m_County = (From _C In Model.County.GetAllCounties() Where _C.ID = m_CountyID).FirstOrDefault()
            End If
            If IsNothing(m_County) Then Return String.Empty
            Return m_County.CountyName
        End Get
    End Property
    Private m_County As Model.County

#End Region

#Region " Constructors "
    Public Sub New()
        MyBase.new()
    End Sub
#End Region

#Region " Methods "
    Public Shared Function GetAllManufacturers() As List(Of Manufacturer)
        Return DataServicesFactory.GetInventoryDataservice().GetAllManufacturers()
    End Function

    ''' <summary>
    ''' Returns the service's Integer result unchanged; this method does no validation of its own.
    ''' </summary>
    Public Shared Function InsertOrUpdateManufacturer(Manufacturer As Manufacturer) As Integer
        Return DataServicesFactory.GetInventoryDataservice().InsertOrUpdateManufacturer(Manufacturer)
    End Function
    ''' <summary>
    ''' ID is nullable, so the check can also be made for a manufacturer that has no ID yet.
    ''' </summary>
    Public Shared Function IsManufacturerNameAvailable(ID As Nullable(Of Integer), Name As String) As Boolean
        Return DataServicesFactory.GetInventoryDataservice().IsManufacturerNameAvailable(ID, Name)
    End Function
#End Region

End Class
