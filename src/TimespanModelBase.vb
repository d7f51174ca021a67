' Abstract model base that keeps a start time and an end time in one TimespanBase object and
' exposes them through ITimespanBase. Both time properties read and write through
' TimespanBaseObject, which creates that object when it is first needed.
Imports System.Runtime.Serialization

<Serializable()> _
<DataContract()>
Public MustInherit Class TimespanModelBase
    Inherits ModelBase
    Implements ITimespanBase

    <DataMember()>
    Public Property TimespanBaseObject() As TimespanBase
        Get
            ' Lazy creation means StartTime and EndTime never see Nothing, even after the object
            ' is set to Nothing or is missing from deserialized data.
            If m_TimespanBaseObject Is Nothing Then
                m_TimespanBaseObject = New TimespanBase
            End If
            Return m_TimespanBaseObject
        End Get
        Set(ByVal value As TimespanBase)
            m_TimespanBaseObject = value
        End Set
    End Property
    Private m_TimespanBaseObject As TimespanBase

    Public Overridable Property StartTime As TimeSpan Implements ITimespanBase.StartTime
        Get
            Return TimespanBaseObject.StartTime
        End Get
        Set(value As TimeSpan)
            TimespanBaseObject.StartTime = value
        End Set
    End Property

    Public Overridable Property EndTime As TimeSpan Implements ITimespanBase.EndTime
        Get
            Return TimespanBaseObject.EndTime
        End Get
        Set(value As TimeSpan)
            TimespanBaseObject.EndTime = value
        End Set
    End Property

End Class
