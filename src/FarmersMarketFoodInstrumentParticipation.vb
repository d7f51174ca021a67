Imports Tormevo.Utilities
Imports Tormevo.Enumerations
Imports System.Data.Entity
Imports Tormevo.Utilities.Messaging
Imports System.Runtime.Serialization


''' <summary>
'''     Represents a food instrument for a given participation.
''' </summary>
''' <remarks></remarks>
''' 
<DataContract()> _
Public Class FarmersMarketFoodInstrumentParticipation
    Inherits ModelBase

    Private m_FarmersMarketParticipation As FarmersMarketParticipation
    Private m_FarmersMarketFoodInstrument As FarmersMarketFoodInstrument

#Region "Properties"
    ''' <summary>
    '''     Gets or sets the associated participation ID.
    ''' </summary>
    ''' <value>An integer representing the participation ID.</value>
    ''' <remarks></remarks>
    <DataMember()> _
    Public Overridable Property FarmersMarketParticipationID As Integer
    ''' <summary>
    '''     Gets or sets the associated food instrument ID.
    ''' </summary>
    ''' <value>An integer representing the food instrument ID.</value>
    ''' <remarks></remarks>
    <DataMember()> _
    Public Overridable Property FarmersMarketFoodInstrumentID As Integer

    ''' <summary>
    ''' This property carries DataMember and the instrument property below does not, so only
    ''' this navigation object travels with the data contract.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property FarmersMarketParticipation As FarmersMarketParticipation
        Get
            Return m_FarmersMarketParticipation
        End Get
        Set(ByVal Value As FarmersMarketParticipation)
            ' Setting the object also copies its ID into the foreign key, so the two stay in
            ' step when the object is assigned.
            m_FarmersMarketParticipation = Value
            ' Assigning Nothing clears the object but leaves the previous
            ' FarmersMarketParticipationID in place.
            If (Value IsNot Nothing) Then
                FarmersMarketParticipationID = Value.ID
            End If
        End Set
    End Property

    ''' <summary>
    '''     Gets the associated food instrument for the participation this food instrument is associated with.
    ''' </summary>
    ''' <value>A FarmersMarkeFoodInstrument object.</value>
    ''' <remarks></remarks>
    Public Overridable Property FarmersMarketFoodInstrument As FarmersMarketFoodInstrument
        Get
            Return m_FarmersMarketFoodInstrument
        End Get
        Set(ByVal Value As FarmersMarketFoodInstrument)
            m_FarmersMarketFoodInstrument = Value
            ' As above, Nothing clears the object but leaves the existing
            ' FarmersMarketFoodInstrumentID unchanged.
            If (Value IsNot Nothing) Then
                FarmersMarketFoodInstrumentID = Value.ID
            End If
        End Set
    End Property

#End Region


End Class
