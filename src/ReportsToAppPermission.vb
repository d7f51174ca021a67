''' <summary>
''' Links a report ID to an app permission ID as a serializable data contract. It carries a list of
''' AppPermission objects and a routine that copies all of these onto another instance.
''' </summary>
<Serializable()> _
<Runtime.Serialization.DataContract()> _
Public Class ReportsToAppPermission
    Inherits ModelBase

#Region "Constructor"
    Public Sub New()
        MyBase.New()
    End Sub
#End Region

#Region "Properties"

    <Runtime.Serialization.DataMember()> _
    Public Property ReportsID() As Integer
        Get
            Return _ReportsID
        End Get
        Set(ByVal value As Integer)
            _ReportsID = value
        End Set
    End Property
    Private _ReportsID As Integer

    <Runtime.Serialization.DataMember()> _
    Public Property AppPermissionID() As Integer
        Get
            Return _AppPermissionID
        End Get
        Set(ByVal value As Integer)
            _AppPermissionID = value
        End Set
    End Property
    Private _AppPermissionID As Integer

#End Region

#Region "Navigation Properties"

    <Runtime.Serialization.DataMember()> _
    Public Property AppPermissions() As List(Of AppPermission)
        Get
            Return Me.m_AppPermissions
        End Get
        Set(ByVal value As List(Of AppPermission))
            Me.m_AppPermissions = value
        End Set
    End Property
    ''' <summary>
    ''' New instances start with an empty list, not Nothing. DataContractSerializer does not run
    ''' field initializers, so a deserialized instance has a list only if the payload supplies one.
    ''' </summary>
    Private m_AppPermissions As List(Of AppPermission) = New List(Of AppPermission)()
#End Region

#Region "Property copy functions"

    Public Sub CopyValuesTo(ByRef Target As ReportsToAppPermission)

        With Target
            .ID = Me.ID
            .ReportsID = Me.ReportsID
            .AppPermissionID = Me.AppPermissionID
            ' Assigns the same list reference, so afterwards both objects share one list and a
            ' change made through either shows in both.
            .AppPermissions = Me.AppPermissions
        End With

    End Sub

#End Region

End Class
