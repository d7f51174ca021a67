' Provides a lookup entry whose shared helper returns the configured user types except the one
' whose ID is 1.
Imports System.Collections.Generic
Imports System.Linq

Namespace Lookup
<Serializable()> _
Public Class AppUserType
    Inherits LookupBase

    Public Sub New()
    End Sub

    Public Overloads Shared Function GetAppUserTypeNoSystemUser() As List(Of AppUserType)

        Return Configuration.Current.AppUserTypes.Where(Function(x) Not x.ID = 1).ToList()

    End Function

End Class
End Namespace
