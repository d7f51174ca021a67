''' <summary>
''' Abstract base for models with an optional start and end time. It implements
''' INullableTimespanBase by forwarding both properties to a serialized NullableTimespanBase holder
''' object.
''' </summary>
<Serializable()>
<Runtime.Serialization.DataContract()>
Public MustInherit Class NullableTimespanModelBase

    Inherits ModelBase
    Implements INullableTimespanBase

#Region " Properties "

    Private m_NullableTimespanBaseObject As NullableTimespanBase
    ''' <summary>
    ''' The holder is created on first read when unset, so StartTime and EndTime never meet a
    ''' Nothing holder; assigning Nothing only defers creation to the next read.
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Property NullableTimespanBaseObject As NullableTimespanBase
        Get
            If m_NullableTimespanBaseObject Is Nothing Then
                m_NullableTimespanBaseObject = New NullableTimespanBase
            End If
            Return m_NullableTimespanBaseObject
        End Get
        Set(ByVal value As NullableTimespanBase)
            m_NullableTimespanBaseObject = value
        End Set
    End Property

    ''' <summary>
    ''' Overridable. The values live only in the holder object, so replacing
    ''' NullableTimespanBaseObject swaps both times at once.
    ''' </summary>
    Public Overridable Property StartTime() As TimeSpan? Implements INullableTimespanBase.StartTime
        Get
            Return NullableTimespanBaseObject.StartTime
        End Get
        Set(ByVal value As TimeSpan?)
            NullableTimespanBaseObject.StartTime = value
        End Set
    End Property

    Public Overridable Property EndTime() As TimeSpan? Implements INullableTimespanBase.EndTime
        Get
            Return NullableTimespanBaseObject.EndTime
        End Get
        Set(ByVal value As TimeSpan?)
            NullableTimespanBaseObject.EndTime = value
        End Set
    End Property

#End Region

End Class
