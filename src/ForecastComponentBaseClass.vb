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

End Class
