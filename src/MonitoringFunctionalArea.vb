' Describes a monitoring functional area by name, description and a nullable active flag. It can
' copy those values and its ID onto another instance.
Imports System.Runtime.Serialization


<Serializable(), DataContract()>
Public Class MonitoringFunctionalArea
    Inherits ModelBase


    <DataMember()>
    Public Property Name As String
    <DataMember()>
    Public Property Description As String
    <DataMember()>
    Public Property IsActive As Nullable(Of Boolean)

    Public Overloads Sub CopyValuesTo(ByRef Target As MonitoringFunctionalArea)
        With Target
            .ID = Me.ID
            .Name = Me.Name
            .Description = Me.Description
            .IsActive = Me.IsActive
        End With
    End Sub
End Class
