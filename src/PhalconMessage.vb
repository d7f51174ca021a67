Imports System.Runtime.Serialization

<DataContract()> _
Public Class PhalconMessage
    Inherits ModelBase

    ''' <summary>
    ''' Interface Control ID
    ''' </summary>
    ''' <remarks></remarks>
    <DataMember()> _
    Public Property ControlID As String
        Get
            Return _ControlID
        End Get
        Set(value As String)
            _ControlID = value
        End Set
    End Property
    Private _ControlID As String

    ''' <summary>
    ''' Name of the Method that was Called - Format "obj.method"
    ''' </summary>
    ''' <remarks></remarks>
    <DataMember()> _
    Public Property Source As String
        Get
            Return _Source
        End Get
        Set(value As String)
            _Source = value
        End Set
    End Property
    Private _Source As String

    ''' <summary>
    ''' Message text
    ''' </summary>
    ''' <remarks></remarks>
    <DataMember()> _
    Public Property Text As String
        Get
            Return _Text
        End Get
        Set(value As String)
            _Text = value
        End Set
    End Property
    Private _Text As String

    ''' <summary>
    ''' Declaring the three-argument constructor removes the implicit parameterless one, so this
    ''' empty constructor keeps New PhalconMessage() available, with all three values left Nothing.
    ''' </summary>
    Public Sub New()

    End Sub

    Public Sub New(ControlID As String, Source As String, Text As String)
        ' Writes the backing fields directly, which gives the same result as the setters because
        ' they only store the value.
        _ControlID = ControlID
        _Source = Source
        _Text = Text
    End Sub

End Class
