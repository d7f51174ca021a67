' Describes one task within a monitoring functional area: the area's ID, a name, a description and
' an optional active flag. CopyValuesTo transfers these values and the ID onto an existing
' instance, so an edit copy can be written back without replacing the object.
Imports System
Imports System.Runtime.Serialization
<Serializable()>
<DataContract()>
Partial Public Class ClinicMonitoringTask
    Inherits ModelBase
    Public Sub New()
    End Sub

    Private _MonitoringFunctionalAreaID As Int32
    <DataMember()>
    Public Property MonitoringFunctionalAreaID As Int32
        Get
            Return _MonitoringFunctionalAreaID
        End Get
        Set(value As Int32)
            _MonitoringFunctionalAreaID = value
        End Set
    End Property

    Private _Name As String
    <DataMember()>
    Public Property Name As String
        Get
            Return _Name
        End Get
        Set(value As String)
            _Name = value
        End Set
    End Property

    Private _Description As String
    <DataMember()>
    Public Property Description As String
        Get
            Return _Description
        End Get
        Set(value As String)
            _Description = value
        End Set
    End Property

    ''' <summary>
    ''' The flag is nullable and has three states: True, False, and Nothing for unset. Callers that
    ''' test it must handle Nothing explicitly.
    ''' </summary>
    Private _IsActive As Nullable(Of Boolean)
    <DataMember()>
    Public Property IsActive As Nullable(Of Boolean)
        Get
            Return _IsActive
        End Get
        Set(value As Nullable(Of Boolean))
            _IsActive = value
        End Set
    End Property

    ''' <summary>
    ''' Target must be non-null; only its members are set. The strings are assigned by reference,
    ''' and IsActive keeps Nothing when it is unset.
    ''' </summary>
    Public Sub CopyValuesTo(ByRef Target As ClinicMonitoringTask)
        With Target
            .ID = Me.ID
            .MonitoringFunctionalAreaID = Me.MonitoringFunctionalAreaID
            .Name = Me.Name
            .Description = Me.Description
            .IsActive = Me.IsActive
        End With
    End Sub
End Class
