Imports System.Runtime.Serialization

<DataContract()> _
Partial Public MustInherit Class ForecastComponentBaseClass
    Inherits ModelBase

#Region " Properties "


    ''' <summary>
    ''' Name and the type ID are not data members of this class; they read and write through
    ''' ForecastComponent, so they are serialized inside that object.
    ''' </summary>
    Public Property Name As String
        Get
            Return ForecastComponent.Name
        End Get
        Set(ByVal value As String)
            ForecastComponent.Name = value
        End Set
    End Property


    Public Property ctForecastComponentTypeID As Integer
        Get
            Return ForecastComponent.ctForecastComponentTypeID
        End Get
        Set(ByVal value As Integer)
            ForecastComponent.ctForecastComponentTypeID = value
        End Set
    End Property


    Private m_ForecastComponent As ForecastComponent
    <DataMember()>
    Public Overridable Property ForecastComponent As ForecastComponent
        Get
            ' Creates an empty component on first read so the pass-through properties never meet
            ' Nothing. Setting Nothing gives a fresh empty one on the next read.
            If m_ForecastComponent Is Nothing Then m_ForecastComponent = New ForecastComponent()
            Return m_ForecastComponent
        End Get
        Set(ByVal value As ForecastComponent)
            m_ForecastComponent = value
        End Set
    End Property

#End Region

#Region " Adjustments "

    ''' <summary>
    ''' The factor by which this component changes the food cost of the given month (1 leaves it
    ''' unchanged). ForecastModel multiplies the factors of all its components.
    ''' </summary>
    Public MustOverride Function AdjustmentToFoodCost(ByVal stateAgencyID As Integer, ByVal ParticipationMonthID As Integer, ByVal StartParticipationMonthID As Integer, Optional ByVal WicCategory As Byte? = Nothing, Optional ByVal FoodCategory As FoodCategory = Nothing) As Decimal

    ''' <summary>
    ''' The factor by which this component changes participation in the given month (1 leaves it
    ''' unchanged).
    ''' </summary>
    Public MustOverride Function AdjustmentToParticipation(ByVal stateAgencyID As Integer, ByVal ParticipationMonthID As Integer, ByVal StartParticipationMonthID As Integer, Optional ByVal WicCategory As Byte? = Nothing) As Decimal

#End Region

End Class
