' Describes a named, ordered manual food template that lists its detail lines as
' ManualTemplateDetail objects. GetAllManualTemplateTypes loads every template from the food data
' service by passing the All value of ManualFoodInstrumentType. FoodClassification is kept both as
' an object and as a nullable ID, and the two are set independently.
Imports System.Runtime.Serialization

<DataContract()>
Public Class ManualTemplate
    Inherits ModelBase


#Region " Properties "

    ''' <summary>
    ''' Plain integer used for ordering; nothing here checks that values are unique.
    ''' </summary>
    <DataMember()> _
    Public Property DisplayOrder As Integer
        Get
            Return m_DisplayOrder
        End Get
        Set(ByVal Value As Integer)
            m_DisplayOrder = Value
        End Set
    End Property
    Private m_DisplayOrder As Integer

    <DataMember()> _
    Public Property Name As String
        Get
            Return m_Name
        End Get
        Set(ByVal Value As String)
            m_Name = Value
        End Set
    End Property
    Private m_Name As String


    <DataMember()>
    Public Property FoodClassification As FoodClassification
        Get
            Return m_FoodClassification
        End Get
        Set(ByVal Value As FoodClassification)
            m_FoodClassification = Value
        End Set
    End Property
    Private m_FoodClassification As FoodClassification


    <DataMember()> _
    Public Property IsActive As Boolean
        Get
            Return m_IsActive
        End Get
        Set(ByVal value As Boolean)
            m_IsActive = value
        End Set
    End Property
    Private m_IsActive As Boolean


    ''' <summary>
    ''' The getter creates an empty list the first time it finds none, so reads never return
    ''' Nothing; even after the setter is given Nothing, the next read puts a fresh empty list in
    ''' place.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property ManualTemplateDetails As List(Of ManualTemplateDetail)
        Get
            If m_ManualTemplateDetails Is Nothing Then
                m_ManualTemplateDetails = New List(Of ManualTemplateDetail)
            End If
            Return m_ManualTemplateDetails
        End Get
        Set(ByVal Value As List(Of ManualTemplateDetail))
            m_ManualTemplateDetails = Value
        End Set
    End Property
    Private m_ManualTemplateDetails As List(Of ManualTemplateDetail)

    ''' <summary>
    ''' Nullable, so a template can have no classification; this ID is not derived from the
    ''' FoodClassification object, nor the object from it.
    ''' </summary>
    <DataMember()> _
       Public Property FoodClassificationID As Nullable(Of Integer)
        Get
            Return m_FoodClassificationID
        End Get
        Set(ByVal value As Nullable(Of Integer))
            m_FoodClassificationID = value
        End Set
    End Property
    Private m_FoodClassificationID As Nullable(Of Integer)

#End Region

    Public Shared Function GetAllManualTemplateTypes() As List(Of ManualTemplate)
        ' Always requests the All type, so the result is not filtered by instrument type.
        Return DataServicesFactory.GetFoodDataService().GetManualTemplateTypes(ManualFoodInstrumentType.All)
    End Function
End Class
