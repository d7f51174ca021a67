' Links a forecast model to one external-factor forecast component and keeps the stored component
' ID in step with whichever component object is assigned.
Imports System.Runtime.Serialization

Public Class ForecastModelForecastComponentExternalFactor
    Inherits ModelBase

    <DataMember()>
    Public Property ForecastModelID As Integer

    <DataMember()>
    Public Property ForecastComponentExternalFactorID As Integer

    <DataMember()>
    Public Property ForecastComponentExternalFactor As ForecastComponentExternalFactor
        Set(ByVal value As ForecastComponentExternalFactor)
            m_ForecastComponentExternalFactor = value
            ' Assigning Nothing sets the ID to 0, so the ID never keeps pointing at a component
            ' that has been detached.
            Me.ForecastComponentExternalFactorID = If(value IsNot Nothing, value.ID, 0)
        End Set
        Get
            Return m_ForecastComponentExternalFactor
        End Get
    End Property
    Private m_ForecastComponentExternalFactor As ForecastComponentExternalFactor

End Class
