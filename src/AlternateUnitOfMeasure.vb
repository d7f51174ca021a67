''' <summary>
''' Holds one alternate unit of measure with its conversion factor and active flag, and passes reads
''' and saves to the vendor data service from DataServicesFactory. The two shared functions return
''' either every alternate unit or only the active ones. Save writes the current instance and takes
''' back the key the service hands out.
''' </summary>
Public Class AlternateUnitOfMeasure
    Inherits ModelBase

#Region "Properties"

    Public Property ctUnitOfMeasureID() As Integer
        Get
            Return m_ctUnitOfMeasureID
        End Get
        Set(value As Integer)
            m_ctUnitOfMeasureID = value
        End Set
    End Property
    Private m_ctUnitOfMeasureID As Integer

    Public Property AlternateUnitOfMeasureDesc() As String
        Get
            Return m_AlternateUnitOfMeasure
        End Get
        Set(value As String)
            m_AlternateUnitOfMeasure = value
        End Set
    End Property
    Private m_AlternateUnitOfMeasure As String

    Public Property ConversionFactor() As Decimal
        Get
            Return m_ConversionFactor
        End Get
        Set(value As Decimal)
            m_ConversionFactor = value
        End Set
    End Property
    Private m_ConversionFactor As Decimal

    Public Property IsActive() As Boolean
        Get
            Return _IsActive
        End Get
        Set(ByVal value As Boolean)
            _IsActive = value
        End Set
    End Property
    Private _IsActive As Boolean

    ''' <summary>
    ''' Trims the stored description on each read, so it raises NullReferenceException if
    ''' AlternateUnitOfMeasureDesc was never set or was set to Nothing.
    ''' </summary>
    Public ReadOnly Property Description() As String
        Get
            Return m_AlternateUnitOfMeasure.Trim
        End Get
    End Property

#End Region

#Region "Constructors"

    Public Sub New()
        MyBase.New()
    End Sub

#End Region

#Region "Shared Functions"

    Public Shared Function GetAllAlternateUOMs() As List(Of AlternateUnitOfMeasure)
        Return DataServicesFactory.GetVendorDataservice.GetAllAlternateUnitOfMeasures

    End Function

    Public Shared Function GetActiveAlternateUOMs() As List(Of AlternateUnitOfMeasure)
        Return DataServicesFactory.GetVendorDataservice.GetActiveAlternateUnitOfMeasures

    End Function

#End Region

#Region "CRUD functions"

    Public Sub Save()
        ' Overwrites ID with the value the service returns, so a new record carries its assigned
        ' key after the first save.
        ID = DataServicesFactory.GetVendorDataservice.SaveAlternateUnitOfMeasure(Me)

    End Sub

#End Region

End Class
