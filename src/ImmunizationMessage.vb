' Data contract holding one immunization message for an individual, with a control ID, a source
' and the message text. Shared lookups fetch stored messages through the common data service.
' Instances come either from the parameterless constructor, then filled by property, or from the
' four-argument constructor.
Imports System.Runtime.Serialization

<DataContract()> Public Class ImmunizationMessage
    Inherits ModelBase

    Private _IndividualID As Integer
    <DataMember()> Public Property IndividualID() As Integer
        Get
            Return _IndividualID
        End Get
        Set(ByVal value As Integer)
            _IndividualID = value
        End Set
    End Property

    Private _ControlID As String
    <DataMember()> Public Property ControlID() As String
        Get
            Return _ControlID
        End Get
        Set(ByVal value As String)
            _ControlID = value
        End Set
    End Property

    Private _Source As String
    <DataMember()> Public Property Source() As String
        Get
            Return _Source
        End Get
        Set(ByVal value As String)
            _Source = value
        End Set
    End Property

    Private _Text As String
    <DataMember()> Public Property Text() As String
        Get
            Return _Text
        End Get
        Set(ByVal value As String)
            _Text = value
        End Set
    End Property

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Writes the backing fields directly and checks no value, so Nothing strings are stored as
    ''' given.
    ''' </summary>
    Public Sub New(ByVal IndividualID As Integer, ByVal ControlID As String, ByVal Source As String, ByVal Text As String)
        _IndividualID = IndividualID
        _ControlID = ControlID
        _Source = Source
        _Text = Text
    End Sub

    ''' <summary>
    ''' Fetches a single message by its own ID. GetImmunizationMessages instead takes an individual
    ''' ID and returns all of that individual's messages.
    ''' </summary>
    Public Shared Function GetImmunizationMessage(ID As Integer) As ImmunizationMessage
        Return DataServicesFactory.GetCommonDataservice().GetImmunizationMessage(ID)
    End Function

    Public Shared Function GetImmunizationMessages(ByVal IndividualID As Integer) As List(Of ImmunizationMessage)
        Return DataServicesFactory.GetCommonDataservice().GetImmunizationMessages(IndividualID)
    End Function

End Class
