' Provides an abstract base for lookup entries, adding a name, a display order and an active flag
' to ModelBase.
Imports System.Runtime.Serialization

Namespace Lookup
<DataContract()>
<Serializable()> _
Public MustInherit Class LookupBase
    Inherits ModelBase

    <DataMember()> _
    Public Property Name As String

    <DataMember()> _
    Public Property DisplayOrder As Integer

    <DataMember()> _
    Public Property IsActive As Boolean

    ''' <summary>
    ''' New entries start active, with DisplayOrder 0 and Name Nothing.
    ''' </summary>
    Public Sub New()
        IsActive = True
    End Sub

    ''' <summary>
    ''' The three fields are copied only when source is a LookupBase; any other ModelBase leaves
    ''' them unchanged.
    ''' </summary>
    Protected Overrides Sub CopyFieldsFrom(ByVal source As ModelBase)
        Dim lookupSource As LookupBase = TryCast(source, LookupBase)
        If lookupSource IsNot Nothing Then
            Name = lookupSource.Name
            DisplayOrder = lookupSource.DisplayOrder
            IsActive = lookupSource.IsActive
        End If
    End Sub

End Class
End Namespace
