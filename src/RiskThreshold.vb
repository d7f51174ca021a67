Imports System.Runtime.Serialization
Imports Tormevo.Model.Lookup

''' <summary>
''' Represents the risk thresold for an answer to the given question.
''' </summary>
<DataContract()> Public Class RiskThreshold
    Inherits ModelBase
#Region " Private Members"
    Private m_Description As String
    Private m_Value As Decimal
    Private m_Operator As [Operator]
    Private m_IsPercentile As Boolean
    Private m_UnitOfMeasure As UnitOfMeasure
    ''' <summary>
    ''' Shared by every instance and filled once, on the first read of RiskThresholds, from the
    ''' certification data service. Later changes in the store are not seen for the life of the
    ''' application domain.
    ''' </summary>
    Private Shared m_RiskThresholds As IList(Of RiskThreshold)
#End Region

#Region " Public Properties"
    ''' <summary>
    ''' Gets/Sets the Operator for the threshold.
    ''' </summary>
    ''' <remarks>This is an added value and will be contains in the set.</remarks>
    <DataMember()> Public Property OperatorID As Integer
    ''' <summary>
    ''' Only OperatorID and UnitOfMeasureID are data members. The Operator and UnitOfMeasure
    ''' objects are not serialized and are looked up again from these IDs after a round trip.
    ''' </summary>
    <DataMember()> Public Property UnitOfMeasureID As Integer
    ''' <summary>
    ''' The span of the threshold in whole months, as stored with it; 0 when it spans no months.
    ''' </summary>
    <DataMember()> Public Property UnitTotalMonths As Integer
    ''' <summary>
    ''' Gets/Sets the Text description of the RiskThreshold
    ''' </summary>
    <DataMember()> Public Property Description() As String
        Get
            Return m_Description
        End Get
        Set(ByVal value As String)
            m_Description = value
        End Set
    End Property

    ''' <summary>
    ''' Gets/Sets the Value for this RiskThreshold.
    ''' </summary>
    <DataMember()> Public Property Value() As Decimal
        Get
            Return m_Value
        End Get
        Set(ByVal value As Decimal)
            m_Value = value
        End Set
    End Property

    Public Property [Operator]() As [Operator]
        Get
            ' An Integer compared with Nothing is compared with 0, so an ID of 0 skips the
            ' lookup and Nothing is returned. Single throws if the ID matches no operator or
            ' more than one. The result is cached, so a later change to OperatorID alone does
            ' not replace it.
            If m_Operator Is Nothing AndAlso OperatorID <> Nothing Then
                m_Operator = (From _Item In [Operator].Operators Where _Item.ID = OperatorID).Single
            End If
            Return m_Operator
        End Get
        Set(ByVal value As [Operator])
            ' Nothing is rejected, so the ID and the cached object are always set together
            ' here.
            If value IsNot Nothing Then
                Me.OperatorID = value.ID
                m_Operator = value
            Else
                Throw New ArgumentException()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets/Sets whether the Unit of measure for this RiskThreshold is a Percentile
    ''' </summary>
    <DataMember()> Public Property IsPercentile() As Boolean
        Get
            Return m_IsPercentile
        End Get
        Set(ByVal value As Boolean)
            m_IsPercentile = value
        End Set
    End Property


    Public Property UnitOfMeasure() As UnitOfMeasure
        Get
            If m_UnitOfMeasure Is Nothing AndAlso UnitOfMeasureID <> Nothing Then
                ' Same rules as Operator: ID 0 returns Nothing, and Single throws on no match
                ' or on duplicates. The cached object ignores later changes to
                ' UnitOfMeasureID.
                m_UnitOfMeasure = (From _Item In Configuration.Current.UnitOfMeasures Where _Item.ID = UnitOfMeasureID).Single
            End If
            Return m_UnitOfMeasure
        End Get
        Set(ByVal value As UnitOfMeasure)
            If value IsNot Nothing Then
                Me.UnitOfMeasureID = value.ID
                m_UnitOfMeasure = value
            Else
                Throw New ArgumentException()
            End If
        End Set
    End Property
#End Region

#Region " Shared Properties"
    ''' <summary>
    ''' Gets the list of RiskThresholds for the System
    ''' </summary>
    Public Shared ReadOnly Property RiskThresholds() As IList(Of RiskThreshold)
        Get
            ' After the first load, every caller gets the same list instance.
            If m_RiskThresholds Is Nothing Then
                Dim objCertDB As ICertificationDataService = DataServicesFactory.GetCertificationDataService()
                m_RiskThresholds = objCertDB.GetRiskThresholds()
            End If
            Return m_RiskThresholds
        End Get
    End Property
#End Region

End Class
