' Carries one response from a batch process: the raw XML, a separate failed-XML string and the
' batch process key. It can copy these values onto another instance.
Imports System.Runtime.Serialization
Imports System.Xml.Serialization

<Serializable(), DataContract()>
Public Class OnlineNutritionEducationResponse
    Inherits ModelBase

#Region "Properties"

    <DataMember()> _
    Public Property RawXML() As String
        Get
            Return _RawXML
        End Get
        Set(value As String)
            _RawXML = value
        End Set
    End Property
    <DataMember()> _
    Public Property FailedXML() As String
        Get
            Return _FailedXML
        End Get
        Set(value As String)
            _FailedXML = value
        End Set
    End Property
    Private _RawXML As String
    Private _FailedXML As String

    ''' <summary>
    ''' Foreign Key to the Batch Process that this item corresponds to
    ''' </summary>    
    ''' <remarks></remarks>
    <DataMember()> _
    Public Property ctBatchProcessID As Integer
        Get
            Return _ctBatchProcessID
        End Get
        Set(value As Integer)
            _ctBatchProcessID = value
        End Set
    End Property
    Private _ctBatchProcessID As Integer

#End Region ' Properties

    ''' <summary>
    ''' Copies ID, the batch key and both XML strings onto Target and touches no other member.
    ''' Target must already exist, because a Nothing target fails on the first assignment. ByRef
    ''' would let the caller's variable be replaced, but this method never replaces it.
    ''' </summary>
    Public Sub CopyValuesTo(ByRef Target As OnlineNutritionEducationResponse)
        With Target
            .ID = Me.ID
            .ctBatchProcessID = Me.ctBatchProcessID
            .RawXML = Me.RawXML
            .FailedXML = Me.FailedXML
        End With
    End Sub

End Class
