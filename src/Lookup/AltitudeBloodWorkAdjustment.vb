' Holds one row of altitude blood-work adjustment data: integer low and high bounds, a
' description, and Decimal hemoglobin and hematocrit thresholds. A shared read-only property loads
' the full set once from the certification data service obtained through DataServicesFactory. It
' keeps that set in a shared field, so later reads in the process return the same list without
' another service call.
Imports System.Runtime.Serialization

Namespace Lookup
    <Serializable(), DataContract()> Public Class AltitudeBloodWorkAdjustment
        Inherits LookupBase

        ''' <summary>
        ''' The bounds are plain integers; nothing here checks that LowValue is at most HighValue.
        ''' </summary>
        <DataMember()> Public Property LowValue() As Integer
            Get
                Return m_LowValue
            End Get
            Set(ByVal value As Integer)
                m_LowValue = value
            End Set
        End Property
        Private m_LowValue As Integer
        <DataMember()> Public Property HighValue() As Integer
            Get
                Return m_HighValue
            End Get
            Set(ByVal value As Integer)
                m_HighValue = value
            End Set
        End Property
        Private m_HighValue As Integer
        <DataMember()> Public Property Description() As String
            Get
                Return m_Description
            End Get
            Set(ByVal value As String)
                m_Description = value
            End Set
        End Property
        Private m_Description As String
        <DataMember()> Public Property HemoglobinThreshold() As Decimal
            Get
                Return m_HemoglobinThreshold
            End Get
            Set(ByVal value As Decimal)
                m_HemoglobinThreshold = value
            End Set
        End Property
        Private m_HemoglobinThreshold As Decimal
        <DataMember()> Public Property HematocritThreshold() As Decimal
            Get
                Return m_HematocritThreshold
            End Get
            Set(ByVal value As Decimal)
                m_HematocritThreshold = value
            End Set
        End Property
        Private m_HematocritThreshold As Decimal

        Public Shared ReadOnly Property AltitudeBloodWorkAdjustments() As System.Collections.Generic.IList(Of AltitudeBloodWorkAdjustment)
            Get
                ' Nothing is the only not-loaded marker, so if the service itself returns Nothing,
                ' the next read queries it again.
                If m_AltitudeBloodWorkAdjustments Is Nothing Then
                    Dim ds As ICertificationDataService = DataServicesFactory.GetCertificationDataService()
                    m_AltitudeBloodWorkAdjustments = ds.GetAltitudeBloodWorkAdjustments()
                End If
                ' Every caller gets the same list reference held in the shared field, not a copy.
                Return m_AltitudeBloodWorkAdjustments
            End Get
        End Property
        Private Shared m_AltitudeBloodWorkAdjustments As IList(Of AltitudeBloodWorkAdjustment)
    End Class
End Namespace
