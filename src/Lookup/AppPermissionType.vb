' Lookup entry that adds a Description string; its DataMember attribute puts it in the data
' contract.
Imports System.Runtime.Serialization

Namespace Lookup
    <Serializable()> _
    <DataContract()>
    Public Class AppPermissionType
        Inherits LookupBase

#Region "Properties"

        <DataMember> _
        Public Property Description As String
            Get
                Return _Description
            End Get
            Set(ByVal value As String)
                _Description = value
            End Set
        End Property
        Private _Description As String

#End Region

    End Class
End Namespace
