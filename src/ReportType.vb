' Declares a serializable report type holding a name, with a routine that copies its values onto
' another instance.
Imports Tormevo


<Serializable()> _
<Runtime.Serialization.DataContract()> _
Public Class ReportType
    Inherits ModelBase

#Region "Constructor"
    Public Sub New()
        MyBase.New()
    End Sub
#End Region

#Region "Properties"

    <Runtime.Serialization.DataMember()> _
    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property
    Private _Name As String

#End Region

#Region "Property copy functions"
    ''' <summary>
    ''' Target must not be Nothing, because the With block writes to it; only ID and Name are
    ''' copied.
    ''' </summary>
    Public Sub CopyValuesTo(ByRef Target As ReportType)
        With Target
            .ID = Me.ID
            .Name = Me.Name
        End With
    End Sub
#End Region
End Class
